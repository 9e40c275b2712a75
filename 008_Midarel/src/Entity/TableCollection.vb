' Wraps the list of table definitions so XmlSerializer writes each one as a Table element. The
' list is created once and exposed read-only, so deserialisation adds to the existing list instead
' of replacing it.
Imports System.Xml.Serialization

Namespace Entity

	Public Class TableCollection

#Region "Constructor"

		Public Sub New()
		End Sub

#End Region

#Region "Items"

		Private _items As New List(Of TableEntity)
		''' <summary>
		''' 固定的表列表（Fix Table List）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		<XmlArrayItem("Table", GetType(TableEntity))> _
		Public ReadOnly Property Items() As List(Of TableEntity)
			Get
				Return _items
			End Get
		End Property

#End Region

	End Class

End Namespace
