' Holds one record of report output: the date it belongs to (year, month, optional day), a count,
' and the report type. A new instance starts at today's date with a zero count and
' ReportType.None. GetFileDate turns the date fields into a DateTime and treats a day of 0 as the
' first day of the month.
Namespace Entity
    ''' <summary>
    ''' 実績ファイル情報を格納するエンティティ。
    ''' </summary>
    Public Class ActualFileEntity
        Inherits VALRIVIA.Framework.AbstractEntity

        Private _year As Integer
        Private _month As Integer
        Private _day As Integer
        Private _count As Integer
        Private _reportType As ReportType

        Public Property Year() As Integer
            Get
                Return _year
            End Get
            Set(ByVal value As Integer)
                _year = value
            End Set
        End Property

        Public Property Month() As Integer
            Get
                Return _month
            End Get
            Set(ByVal value As Integer)
                _month = value
            End Set
        End Property

        Public Property Day() As Integer
            Get
                Return _day
            End Get
            Set(ByVal value As Integer)
                _day = value
            End Set
        End Property

        Public Property Count() As Integer
            Get
                Return _count
            End Get
            Set(ByVal value As Integer)
                _count = value
            End Set
        End Property

        Public Property ReportType() As ReportType
            Get
                Return _reportType
            End Get
            Set(ByVal value As ReportType)
                _reportType = value
            End Set
        End Property

        ''' <summary>
        ''' 実績ファイル情報を格納する新しいインスタンスを生成する。
        ''' </summary>
        Public Sub New()
            ' All three date fields come from one reading of Now, so they cannot straddle
            ' midnight.
            Dim now As DateTime = DateTime.Now

            _year = now.Year
            _month = now.Month
            _day = now.Day
            _count = 0
            _reportType = ReportType.None
        End Sub

        Public Function GetFileDate() As DateTime
            ' For an Integer field, Nothing means 0. A day of 0 therefore stands for a whole month
            ' and maps to day 1. A year, month or day outside the valid calendar range makes the
            ' DateTime constructor throw ArgumentOutOfRangeException.
            If (_day <> Nothing) Then
                Return New DateTime(_year, _month, _day)
            Else
                Return New DateTime(_year, _month, 1)
            End If
        End Function

    End Class
End Namespace
