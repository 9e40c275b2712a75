' Describes one sort instruction of a query definition, pairing a field name with an OrderTypes
' direction.
Imports VALRIVIA.Framework


Namespace Entity.Query

	Public Class OrderEntity
		Inherits AbstractEntity

#Region "Constructor"

		Sub New()

		End Sub

		''' <summary>
		''' Stores the field and direction as given, replacing the empty name and Asc defaults.
		''' </summary>
		Sub New(field As String, type As OrderTypes)
			_field = field
			_type = type
		End Sub

#End Region

#Region "Field"

		Private _field As String = String.Empty
		''' <summary>
		''' 排序指定的字段名（Order Field Name）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Field() As String
			Get
				Return _field
			End Get
			Set(value As String)
				_field = value
			End Set
		End Property

#End Region

#Region "Type"

		''' <summary>
		''' Ascending unless a constructor or the Type setter changes it.
		''' </summary>
		Private _type As OrderTypes = Midarel.OrderTypes.Asc
		''' <summary>
		''' 排序方式（Order Type）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Type() As OrderTypes
			Get
				Return _type
			End Get
			Set(value As OrderTypes)
				_type = value
			End Set
		End Property

#End Region

	End Class

End Namespace
