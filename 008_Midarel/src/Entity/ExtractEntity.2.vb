' Holds one filter condition of a query definition as a field name, a comparison operator and a
' value, each a property over a private field. Names and values start as empty strings and the
' operator starts at Equal, so any constructor that omits them keeps those defaults.
Imports VALRIVIA.Framework


Namespace Entity.Query

	Public Class ExtractEntity
		Inherits AbstractEntity

#Region "Constructor"

		Sub New()

		End Sub

		''' <summary>
		''' Sets only the value; the name stays empty and the operator stays Equal.
		''' </summary>
		Sub New(value As String)
			_value = value
		End Sub

		Sub New(name As String, compareOperator As ExOperators, value As String)
			_name = name
			_operator = compareOperator
			_value = value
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

#Region "Operator"

		''' <summary>
		''' Default used whenever no operator is passed in or set.
		''' </summary>
		Private _operator As ExOperators = Midarel.ExOperators.Equal
		''' <summary>
		''' 比较符（Operator）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property [Operator]() As ExOperators
			Get
				Return _operator
			End Get
			Set(value As ExOperators)
				_operator = value
			End Set
		End Property

#End Region

#Region "Value"

		Private _value As String = String.Empty
		''' <summary>
		''' 条件值（Value）。
		''' </summary>
		''' <value></value>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Property Value() As String
			Get
				Return _value
			End Get
			Set(value As String)
				_value = value
			End Set
		End Property

#End Region

	End Class

End Namespace
