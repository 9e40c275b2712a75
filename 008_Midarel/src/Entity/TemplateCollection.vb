' Holds the template list loaded from XML and finds one template by its source type.
Imports System.Xml.Serialization

Namespace Entity

	Public Class TemplateCollection


#Region " Constructor "

		Public Sub New()

		End Sub

#End Region

#Region " Items "

		Private _items As New List(Of TemplateEntity)
		''' <summary>
		''' テンプレートリスト
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		<XmlArrayItem(GetType(TemplateEntity))> _
		Public ReadOnly Property Items() As List(Of TemplateEntity)
			Get
				Return _items
			End Get
		End Property

#End Region

#Region " Methods "

		''' <summary>
		''' Returns the first template whose SourceType equals the argument exactly, case included,
		''' and sorts that template's format items in place first. The sort changes the stored
		''' template, not a copy. Nothing is returned when no template matches.
		''' </summary>
		Public Function GetTemplate(ByVal sourceType As String) As TemplateEntity
			For Each item As TemplateEntity In Me.Items
				If String.Equals(item.SourceType, sourceType) Then
					Call item.Items.Sort()
					Return item
				End If
			Next
			Return Nothing
		End Function

#End Region

	End Class

End Namespace
