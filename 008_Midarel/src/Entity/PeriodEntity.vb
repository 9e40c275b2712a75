Namespace Entity

    ''' <summary>
    ''' Last pulse count of a report, plus SettingType, both held as Long.
    ''' </summary>
    Public Class LastPulseEntity
        Inherits ReportEntity
        ''' <summary>
        ''' Starts at 0; nothing in this class limits it to positive values.
        ''' </summary>
        Private _pulseCount As Long

        Public Property PulseCount() As Long
            Get
                Return Me._pulseCount
            End Get
            Set(ByVal value As Long)
                Me._pulseCount = value
            End Set
        End Property

        ''' <summary>
        ''' Also Long and also 0 until set; no set of allowed values is defined in this class.
        ''' </summary>
        Private _settingType As Long
        Public Property SettingType() As Long
            Get
                Return _settingType
            End Get
            Set(ByVal value As Long)
                _settingType = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves PulseCount and SettingType at 0 and ReportType as ReportEntity's constructor sets
        ''' it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal reportType As ReportType)
            MyBase.New()
            ' Runs after base construction, so this value replaces whatever the base constructor
            ' left in ReportType.
            Me.ReportType = reportType

        End Sub

    End Class

    ''' <summary>
    ''' 1.	机号信息集合
    ''' </summary>
    Public Class MeaterReaderCollection
        Inherits ReportCollection

        ''' <summary>
        ''' Integer = Nothing is 0, so an unset hour, minute or day reads as 0. The period fields
        ''' come from ReportCollection.
        ''' </summary>
        Private _hour As Integer = Nothing
        ''' <summary>
        ''' No range check: any Integer, such as 25 or -1, is stored and returned as given.
        ''' </summary>
        Public Property Hour() As Integer
            Get
                Return _hour
            End Get
            Set(ByVal value As Integer)
                _hour = value
            End Set
        End Property
        ''' <summary>
        ''' Minute and Day below follow the same pattern as Hour: plain storage, 0 until set, no
        ''' validation.
        ''' </summary>
        Private _minute As Integer = Nothing
        Public Property Minute() As Integer
            Get
                Return _minute
            End Get
            Set(ByVal value As Integer)
                _minute = value
            End Set
        End Property
        ''' <summary>
        ''' Separate from StartDay and FinalDay inherited from ReportCollection; this class keeps
        ''' all three values independently.
        ''' </summary>
        Private _day As Integer = Nothing
        Public Property Day() As Integer
            Get
                Return _day
            End Get
            Set(ByVal value As Integer)
                _day = value
            End Set
        End Property

        ''' <summary>
        ''' ReportCollection's constructor creates Items; it holds ReportEntity, so
        ''' MeaterReaderEntity and the other entities in this namespace can all be added to it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub


    End Class

    ''' <summary>
    ''' 2.	机号
    ''' </summary>
    Public Class MeaterReaderEntity
        Inherits ReportEntity

        ''' <summary>
        ''' Nothing on Integer is 0, so unset year and month read as 0.
        ''' </summary>
        Private _year As Integer = Nothing
        Private _month As Integer = Nothing
        ''' <summary>
        ''' The bound is 1, so the array has two elements, indexes 0 and 1, read by Day1 and Day2.
        ''' </summary>
        Private _day(1) As Integer

        ''' <summary>
        ''' Year and Month are stored as given with no range check; Day1 and Day2 format the days,
        ''' but nothing here formats these two.
        ''' </summary>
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
        ''' <summary>
        ''' Returns the array itself. Callers set the two days by writing Day(0) and Day(1); the
        ''' array cannot be swapped for another.
        ''' </summary>
        Public ReadOnly Property Day() As Integer()
            Get
                Return _day
            End Get
        End Property

        ''' <summary>
        ''' Reads through the Day property, so it sees whatever callers last wrote into index 0 of
        ''' the shared array.
        ''' </summary>
        Public ReadOnly Property Day1() As String
            Get
                Dim retValue As String = String.Empty

                ' 0 or below means "no day" and shows as empty. With Day = {15, 0}, Day1 is "15"
                ' and Day2 is "".
                If Day(0) > 0 Then
                    ' ToString of a positive Integer, so 7 gives "7" with no leading zero.
                    retValue = Day(0).ToString()
                End If

                Return retValue
            End Get
        End Property

        Public ReadOnly Property Day2() As String
            Get
                ' Starts empty, so a day of 0 or less falls through to the empty result.
                Dim retValue As String = String.Empty

                ' Same rule as Day1 for index 1: with Day = {0, -3}, both Day1 and Day2 are "".
                If Day(1) > 0 Then
                    retValue = Day(1).ToString()
                End If

                Return retValue
            End Get
        End Property

        ''' <summary>
        ''' _day is already a zeroed two-element array from its declaration, so a new entity shows
        ''' Day1 and Day2 as empty.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

    End Class

    ''' <summary>
    ''' Operating counts and hours for one group and tenant, as In and Out pairs. Long holds values
    ''' above 2,147,483,647, which Integer cannot.
    ''' </summary>
    Public Class OperationEntity
        Inherits ReportEntity

        ''' <summary>
        ''' Group and tenant numbers are Integer, while every counter below is Long.
        ''' </summary>
        Private _groupNo As Integer

        Public Property GroupNo() As Integer
            Get
                Return Me._groupNo
            End Get
            Set(ByVal value As Integer)
                Me._groupNo = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at 0 and is stored independently of GroupNo, with no range check.
        ''' </summary>
        Private _tenantNo As Integer
        Public Property TenantNo() As Integer
            Get
                Return _tenantNo
            End Get
            Set(ByVal value As Integer)
                _tenantNo = value
            End Set
        End Property


        ''' <summary>
        ''' OnOffCount and OperationTime have no In or Out counterpart, unlike the fields that
        ''' follow.
        ''' </summary>
        Private _onOffCount As Long
        Public Property OnOffCount() As Long
            Get
                Return _onOffCount
            End Get
            Set(ByVal value As Long)
                _onOffCount = value
            End Set
        End Property
        ''' <summary>
        ''' OperationTime is Long and starts at 0; this class does not relate it to the In or Out
        ''' hours.
        ''' </summary>
        Private _operationTime As Long
        Public Property OperationTime() As Long
            Get
                Return _operationTime
            End Get
            Set(ByVal value As Long)
                _operationTime = value
            End Set
        End Property
        ''' <summary>
        ''' The five In fields here pair with the five Out fields starting at OutOperationHours,
        ''' matched by the rest of the name.
        ''' </summary>
        Private _inOperationHours As Long
        Public Property InOperationHours() As Long
            Get
                Return _inOperationHours
            End Get
            Set(ByVal value As Long)
                _inOperationHours = value
            End Set
        End Property
        ''' <summary>
        ''' InCompressorEquivalent and InFanEquivalent sit beside the hour fields, but all are plain
        ''' Long values with no unit attached here.
        ''' </summary>
        Private _inCompressorEquivalent As Long
        Public Property InCompressorEquivalent() As Long
            Get
                Return _inCompressorEquivalent
            End Get
            Set(ByVal value As Long)
                _inCompressorEquivalent = value
            End Set
        End Property
        Private _inFanEquivalent As Long
        Public Property InFanEquivalent() As Long
            Get
                Return _inFanEquivalent
            End Get
            Set(ByVal value As Long)
                _inFanEquivalent = value
            End Set
        End Property
        Private _inIndoorHeaterHours As Long
        Public Property InIndoorHeaterHours() As Long
            Get
                Return _inIndoorHeaterHours
            End Get
            Set(ByVal value As Long)
                _inIndoorHeaterHours = value
            End Set
        End Property
        Private _inOutdoorHeaterHours As Long
        Public Property InOutdoorHeaterHours() As Long
            Get
                Return _inOutdoorHeaterHours
            End Get
            Set(ByVal value As Long)
                _inOutdoorHeaterHours = value
            End Set
        End Property
        ''' <summary>
        ''' First of the Out fields; each mirrors the In field with the same suffix, for example
        ''' OutFanEquivalent with InFanEquivalent.
        ''' </summary>
        Private _outOperationHours As Long
        Public Property OutOperationHours() As Long
            Get
                Return _outOperationHours
            End Get
            Set(ByVal value As Long)
                _outOperationHours = value
            End Set
        End Property
        Private _outCompressorEquivalent As Long
        Public Property OutCompressorEquivalent() As Long
            Get
                Return _outCompressorEquivalent
            End Get
            Set(ByVal value As Long)
                _outCompressorEquivalent = value
            End Set
        End Property
        Private _outFanEquivalent As Long
        Public Property OutFanEquivalent() As Long
            Get
                Return _outFanEquivalent
            End Get
            Set(ByVal value As Long)
                _outFanEquivalent = value
            End Set
        End Property
        Private _outIndoorHeaterHours As Long
        Public Property OutIndoorHeaterHours() As Long
            Get
                Return _outIndoorHeaterHours
            End Get
            Set(ByVal value As Long)
                _outIndoorHeaterHours = value
            End Set
        End Property
        Private _outOutdoorHeaterHours As Long
        Public Property OutOutdoorHeaterHours() As Long
            Get
                Return _outOutdoorHeaterHours
            End Get
            Set(ByVal value As Long)
                _outOutdoorHeaterHours = value
            End Set
        End Property

        ''' <summary>
        ''' Every counter, GroupNo and TenantNo stay 0; ReportType keeps what the base constructor
        ''' gives it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal reportType As ReportType)
            MyBase.New()
            ' Runs after base construction, so this value replaces whatever the base constructor
            ' left in ReportType.
            Me.ReportType = reportType

        End Sub

    End Class

    ''' <summary>
    ''' Three In and three Out electricity-hour values per group, all Long.
    ''' </summary>
    Public Class OutdoorHeaterEntity
        Inherits ReportEntity

        ''' <summary>
        ''' Integer, like GroupNo in OperationEntity, while the six hour values are Long.
        ''' </summary>
        Private _groupNo As Integer

        Public Property GroupNo() As Integer
            Get
                Return Me._groupNo
            End Get
            Set(ByVal value As Integer)
                Me._groupNo = value
            End Set
        End Property

        ''' <summary>
        ''' Numbered 1 to 3, with a matching Out field for each number, for example
        ''' InElectricityHours2 and OutElectricityHours2.
        ''' </summary>
        Private _inElectricityHours1 As Long
        Public Property InElectricityHours1() As Long
            Get
                Return _inElectricityHours1
            End Get
            Set(ByVal value As Long)
                _inElectricityHours1 = value
            End Set
        End Property

        Private _inElectricityHours2 As Long
        Public Property InElectricityHours2() As Long
            Get
                Return _inElectricityHours2
            End Get
            Set(ByVal value As Long)
                _inElectricityHours2 = value
            End Set
        End Property

        Private _inElectricityHours3 As Long
        Public Property InElectricityHours3() As Long
            Get
                Return _inElectricityHours3
            End Get
            Set(ByVal value As Long)
                _inElectricityHours3 = value
            End Set
        End Property

        ''' <summary>
        ''' Out values start at 0 and are stored independently of the In values; nothing checks one
        ''' against the other.
        ''' </summary>
        Private _outElectricityHours1 As Long
        Public Property OutElectricityHours1() As Long
            Get
                Return _outElectricityHours1
            End Get
            Set(ByVal value As Long)
                _outElectricityHours1 = value
            End Set
        End Property

        Private _outElectricityHours2 As Long
        Public Property OutElectricityHours2() As Long
            Get
                Return _outElectricityHours2
            End Get
            Set(ByVal value As Long)
                _outElectricityHours2 = value
            End Set
        End Property

        Private _outElectricityHours3 As Long
        Public Property OutElectricityHours3() As Long
            Get
                Return _outElectricityHours3
            End Get
            Set(ByVal value As Long)
                _outElectricityHours3 = value
            End Set
        End Property

        ''' <summary>
        ''' All six hour values and GroupNo stay 0 until set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Same two-step construction as the typed constructor in OperationEntity.
        ''' </summary>
        Public Sub New(ByVal reportType As ReportType)
            MyBase.New()
            ' Visual Basic names ignore case, so inside this constructor reportType names the
            ' parameter; Me. is what reaches the inherited ReportType member.
            Me.ReportType = reportType

        End Sub

    End Class

    ''' <summary>
    ''' Temperature and OperationMode are plain integers. No mode codes are defined here.
    ''' </summary>
    Public Class PastRecordEntity
        Inherits ReportEntity

        ''' <summary>
        ''' Group number as Integer; like the other fields in this class it starts at 0.
        ''' </summary>
        Private _groupNo As Integer

        Public Property GroupNo() As Integer
            Get
                Return Me._groupNo
            End Get
            Set(ByVal value As Integer)
                Me._groupNo = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, so a negative reading such as -5 is kept; no unit or scale is applied
        ''' here.
        ''' </summary>
        Private _temperature As Integer
        Public Property Temperature() As Integer
            Get
                Return _temperature
            End Get
            Set(ByVal value As Integer)
                _temperature = value
            End Set
        End Property

        ''' <summary>
        ''' 0 until set, which a reader cannot tell apart from an assigned 0.
        ''' </summary>
        Private _operationMode As Integer
        Public Property OperationMode() As Integer
            Get
                Return _operationMode
            End Get
            Set(ByVal value As Integer)
                _operationMode = value
            End Set
        End Property

        ''' <summary>
        ''' Leaves GroupNo, Temperature and OperationMode at 0.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal reportType As ReportType)
            MyBase.New()
            ' The ReportType passed in is stored directly, with no check against the kind of
            ' entity this is.
            Me.ReportType = reportType

        End Sub

    End Class

    ''' <summary>
    ''' Meter number and its pulse value. Pulse is Long, like the other counters.
    ''' </summary>
    Public Class PowerMeterEntity
        Inherits ReportEntity

        ''' <summary>
        ''' Meter number with no range check; 0 until set.
        ''' </summary>
        Private _no As Integer
        Public Property No() As Integer
            Get
                Return Me._no
            End Get
            Set(ByVal value As Integer)
                Me._no = value
            End Set
        End Property

        ''' <summary>
        ''' Pulse value for meter No; a negative value would be stored as given.
        ''' </summary>
        Private _pulse As Long
        Public Property Pulse() As Long
            Get
                Return Me._pulse
            End Get
            Set(ByVal value As Long)
                Me._pulse = value
            End Set
        End Property

        ''' <summary>
        ''' No and Pulse stay 0 until set.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal reportType As ReportType)
            MyBase.New()
            ' As in the other entities, Me. selects the inherited ReportType, while the bare name
            ' is the parameter.
            Me.ReportType = reportType

        End Sub

    End Class

    ''' <summary>
    ''' Report period stored as separate date parts, with 0 meaning unset. Nothing checks that the
    ''' parts form a real date or that start comes before final.
    ''' </summary>
    Public Class ReportCollection

        ''' <summary>
        ''' = Nothing on an Integer gives 0, the same zero an Integer field would have without the
        ''' initializer.
        ''' </summary>
        Private _startYear As Integer = Nothing
        Private _startMonth As Integer = Nothing
        Private _startDay As Integer = Nothing
        Private _finalYear As Integer = Nothing
        Private _finalMonth As Integer = Nothing
        Private _finalDay As Integer = Nothing

        ''' <summary>
        ''' No initializer; the constructor fills it, so the field is set before any caller can
        ''' reach Items.
        ''' </summary>
        Private _items As List(Of ReportEntity)

        ''' <summary>
        ''' StartYear, StartMonth and StartDay are stored separately; nothing here combines them
        ''' into a date.
        ''' </summary>
        Public Property StartYear() As Integer
            Get
                Return _startYear
            End Get
            Set(ByVal value As Integer)
                _startYear = value
            End Set
        End Property
        Public Property StartMonth() As Integer
            Get
                Return _startMonth
            End Get
            Set(ByVal value As Integer)
                _startMonth = value
            End Set
        End Property
        Public Property StartDay() As Integer
            Get
                Return _startDay
            End Get
            Set(ByVal value As Integer)
                _startDay = value
            End Set
        End Property

        ''' <summary>
        ''' Final parts pair with the Start parts above by name; each can be set alone, so a period
        ''' may have only some of its parts filled.
        ''' </summary>
        Public Property FinalYear() As Integer
            Get
                Return _finalYear
            End Get
            Set(ByVal value As Integer)
                _finalYear = value
            End Set
        End Property

        Public Property FinalMonth() As Integer
            Get
                Return _finalMonth
            End Get
            Set(ByVal value As Integer)
                _finalMonth = value
            End Set
        End Property

        Public Property FinalDay() As Integer
            Get
                Return _finalDay
            End Get
            Set(ByVal value As Integer)
                _finalDay = value
            End Set
        End Property

        ''' <summary>
        ''' Both meter reading numbers start at 0 until assigned.
        ''' </summary>
        Private _StartMeterReadingNo As Integer
        ''' <summary>
        ''' Meter reading numbers are Integer, unlike the Long counters in the entity classes.
        ''' </summary>
        Public Property StartMeterReadingNo() As Integer
            Get
                Return _StartMeterReadingNo
            End Get
            Set(ByVal value As Integer)
                _StartMeterReadingNo = value
            End Set
        End Property

        ''' <summary>
        ''' Stored independently of StartMeterReadingNo; nothing compares the two.
        ''' </summary>
        Private _FinalMeterReadingNo As Integer
        Public Property FinalMeterReadingNo() As Integer
            Get
                Return _FinalMeterReadingNo
            End Get
            Set(ByVal value As Integer)
                _FinalMeterReadingNo = value
            End Set
        End Property

        ''' <summary>
        ''' No setter. The list can be changed but not replaced, and it is never Nothing once
        ''' constructed.
        ''' </summary>
        Public ReadOnly Property Items() As List(Of ReportEntity)
            Get
                Return _items
            End Get

        End Property

        Public Sub New()
            MyBase.New()
            ' Created here so that Items is ready for subclasses such as MeaterReaderCollection,
            ' which chain to this constructor.
            _items = New List(Of ReportEntity)

        End Sub

    End Class
End Namespace
