Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' 月次検針日。The two meter-reading days of one month (YearMonth holds the year and month).
    ''' </summary>
    Public Class MonthlyMeterReadingEntity
        Implements ICloneable

        ''' <summary>
        ''' DataType date makes XmlSerializer write only the date part, so any time of day in
        ''' YearMonth is lost on a round trip.
        ''' </summary>
        <XmlAttribute(DataType:="date")> _
        Public Property YearMonth() As Date

        ''' <summary>
        ''' No range check is made here, so FirstDay and SecondDay accept any integer, including
        ''' zero or days past the month's end.
        ''' </summary>
        <XmlAttribute()> _
        Public Property FirstDay() As Integer

        <XmlAttribute()> _
        Public Property SecondDay() As Integer

        Public Function Clone() As MonthlyMeterReadingEntity
            Return DirectCast(Me.CloneableClone(), MonthlyMeterReadingEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' All three members are value types, so copying them gives a fully independent copy.
            Return New MonthlyMeterReadingEntity() With {.YearMonth = Me.YearMonth, .FirstDay = Me.FirstDay, .SecondDay = Me.SecondDay}
        End Function

    End Class

    Public Class MonthlyMeterReadingCollection
        Inherits List(Of MonthlyMeterReadingEntity)
        Implements ICloneable

        Public Function Clone() As MonthlyMeterReadingCollection
            Return DirectCast(Me.CloneableClone(), MonthlyMeterReadingCollection)
        End Function

        ''' <summary>
        ''' Each entry is cloned in list order, so changing a day in the copy leaves the source list
        ''' untouched.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New MonthlyMeterReadingCollection()
            For Each item As MonthlyMeterReadingEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class
End Namespace
