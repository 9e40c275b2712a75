' Describes one output field of a query definition: a field name, a format string and a column
' name, all plain string properties over private fields. Each string starts empty rather than
' Nothing, so reading an unset property gives an empty string.
Imports VALRIVIA.Framework


Namespace Entity.Query

	Public Class FieldEntity
		Inherits AbstractEntity

#Region "Constructor"

		Sub New()

		End Sub

		''' <summary>
		''' Arguments are stored exactly as given, Nothing included; only the parameterless
		''' constructor keeps the empty-string defaults.
		''' </summary>
		Sub New(name As String, formatString As String, column As String)
			_name = name
			_formatString = formatString
			_column = column
		End Sub

#End Region

#Region "Name"

		Private _name As String = String.Empty
		''' <summary>
		''' 字段名（Field Name）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Name() As String
			Get
				Return _name
			End Get
			Set(value As String)
				_name = value
			End Set
		End Property

#End Region

#Region "Type"

		Private _formatString As String = String.Empty
		''' <summary>
		''' 格式化字符串（Format String）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property FormatString() As String
			Get
				Return _formatString
			End Get
			Set(value As String)
				_formatString = value
			End Set
		End Property

#End Region

#Region "Column"

		Private _column As String = String.Empty
		''' <summary>
		''' 列名（Column Name）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Column() As String
			Get
				Return _column
			End Get
			Set(value As String)
				_column = value
			End Set
		End Property

#End Region

	End Class

End Namespace
