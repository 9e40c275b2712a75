' Holds a report's key, numeric data type and report type, and adds helpers that read and write
' unsigned multi-byte integers in a byte buffer in either byte order. A factory maps a type name
' to a report object. For the same offset, count and order, SetValue and GetValue are inverses as
' long as the value fits in count bytes.
Namespace Entity

	Public Class ReportEntity
		Private _key As String
		Public Property Key() As String
			Get
				Return _key
			End Get
			Set(ByVal value As String)
				_key = value
			End Set
		End Property

		Private _dataType As Integer
		Public Property DataType() As Integer
			Get
				Return _dataType
			End Get
			Set(ByVal value As Integer)
				_dataType = value
			End Set
		End Property

		Private _reportType As ReportType
		Public Property ReportType() As ReportType
			Get
				Return _reportType
			End Get
			Set(ByVal value As ReportType)
				_reportType = value
			End Set
		End Property

		Public Sub New()
			' Chains to the typed constructor so the report type starts as None.
			Me.New(Midarel.ReportType.None)
		End Sub

		Public Sub New(ByVal reportType As ReportType)
			_reportType = reportType
		End Sub

		''' <summary>
		''' Builds the number one byte at a time, most significant first: Motorola walks forward
		''' from offset, any other order walks backward. For bytes 12h 34h and count 2, Motorola
		''' gives 1234h (4660) and the other order gives 3412h (13330). A count of 0 returns 0, and
		''' results stay non-negative until they exceed Long.
		''' </summary>
		Public Function GetValue(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer, ByVal order As ByteOrders) As Long
			Dim result As Long = 0
			Dim begin1 As Integer = CInt(IIf(order = ByteOrders.Motorola, 0, count - 1))
			Dim finish As Integer = CInt(IIf(order = ByteOrders.Motorola, count - 1, 0))
			Dim step1 As Integer = CInt(IIf(order = ByteOrders.Motorola, 1, -1))
			For i As Integer = begin1 To finish Step step1
				result = result * 256L + buffer(i + offset)
			Next
			Return result
		End Function

		''' <summary>
		''' Writes the least significant byte first, into the last slot for Motorola and the first
		''' slot otherwise, shifting right by 8 each time. With 4660 and count 2 under Motorola,
		''' slot 1 gets 34h and slot 0 gets 12h. Bits beyond count bytes are dropped.
		''' </summary>
		Public Sub SetValue(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer, ByVal order As ByteOrders, ByVal value As Long)
			Dim begin1 As Integer = CInt(IIf(order = ByteOrders.Motorola, count - 1, 0))
			Dim finish As Integer = CInt(IIf(order = ByteOrders.Motorola, 0, count - 1))
			Dim step1 As Integer = CInt(IIf(order = ByteOrders.Motorola, -1, 1))
			For i As Integer = begin1 To finish Step step1
				buffer(i + offset) = Convert.ToByte(value And &HFF)
				value = value >> 8
			Next
		End Sub
	End Class

	''' <summary>
	''' 報表クラスのファクトリ。
	''' </summary>
	''' <remarks></remarks>
	Public Class ReportFactory
		''' <summary>
		''' 指定型を格納する報表クラスを作成する。
		''' </summary>
		''' <param name="type"></param>
		''' <returns></returns>
		Public Function CreateReport(ByVal type As String, ByVal reportType As ReportType) As ReportEntity
			Dim result As ReportEntity = Nothing
			' The name is lowercased first, so case is ignored. An unknown name returns Nothing,
			' and a Nothing name throws.
			Select Case type.ToLower()
				Case "lastpulse"
					result = New LastPulseEntity(reportType)
				Case "meaterreader"
					' This type is built with its parameterless constructor and gets the report
					' type through the property instead.
					result = New MeaterReaderEntity() With {.ReportType = reportType}
				Case "operation"
					result = New OperationEntity(reportType)
				Case "outdoorheater"
					result = New OutdoorHeaterEntity(reportType)
				Case "pastrecord"
					result = New PastRecordEntity(reportType)
				Case "powermeter"
					result = New PowerMeterEntity(reportType)
			End Select

			Return result
		End Function
	End Class
End Namespace
