' Two-member enum, And = 0 and Or = 1; the brackets escape keywords.
Namespace SFC

	Public Enum OperatorType
		[And]
		[Or]
	End Enum

End Namespace
