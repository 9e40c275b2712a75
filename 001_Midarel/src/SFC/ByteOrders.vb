' Enumeration of two byte-order options, numbered 0 and 1 in declaration order.
Namespace SFC

	Public Enum ByteOrders
		Intel
		Motorola
	End Enum

End Namespace
