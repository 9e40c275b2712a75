' Two directions, Ascending = 0 and Descending = 1, in declaration order.
Namespace SFC

	Public Enum SortDirection
		Ascending
		Descending
	End Enum

End Namespace
