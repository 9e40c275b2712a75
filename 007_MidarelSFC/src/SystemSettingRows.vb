Imports VALRIVIA.Framework.Attribute

''' <summary>
''' Each row number is the member's position counting from 0, so BuildingName is row 0 and
''' PulseConstants is row 13. Inserting a member moves every row below it down by one; a new
''' entry before DailyReport (7) would make DailyReport 8.
''' </summary>
Public Enum SystemSettingRows
    BuildingName
    ControllerNo
    IntegrationServer
    GatewayCount
    ControllerBuiltInIO
    IOKitCount

    '2021/08/05<s>
    IndoorUnitCount
    '2021/08/05<e>

    DailyReport
    MonthlyReport
    LinkageLockCentralizedControl
    DateTimeFormat
    FirstDayOfWeek
    ScheduleOperationCentralizedControl
    PulseConstants

    '2022/06/23<s>
    SimpleSettingMode

    '2022/07/21<s>
    TouchController128GroupSetting
    '2022/07/21<e>

    '2022/06/23<e>

    EnergyMonitoring

    '2023/06/08<s>
    DivideType
    '2023/06/08<e>

    '2023/11/22<s>
    ReportByBill
    '2023/11/22<e>

    WholeBuildingDisplayMode
    NumberOfBlockDisplayButtons
    NumberOfTenantDisplayButtons
    NumberOfAreaDisplayButtons
    NumberOfRCGroupIndoorDisplayButtons
    ScheduleSettingUnit
    FilterSignView
    BackLightSaveCount
    DisplayLanguage
    CodeFileLanguage
    CodeFileAndTreeLanguage
    TemperatureInterval
    TemperatureUnit
    TemperatureGraphDisplayMinimum
    TemperatureGraphDisplayMaximum
    SignalLogic
    ProcessFireAlarm
    ProcessPowerOutage
    ProcessPrivatePowerGeneration
    ProcessSecurity
    ProcessGeneral
    ProcessDemand
    ReturnMethodFireAlarm
    ReturnMethodPowerOutage
    PriorityArrayDetect
    EventPriority
    TogetherSmartManager
    TogetherTouchController
    TogetherRemoteMonitoring
    TogetherRemoteMonitoringType
    AllowedSchedule
    AllowedCalendar
    AllowedTrendLogReadRange
    AllowedAccumulator
    AllowedSubscribeCOV
    AllowedCommandFailuerNotice

    '2011/10/12‚±‚±‚©‚ç(1/2)
    DefaultPresentValue
    '2011/10/12‚±‚±‚Ü‚Å(1/2)

    '#AL 2023/06/21‚±‚±‚©‚ç
    AllowedDualSetPointScheduleTSC
    '#AL 2023/06/21‚±‚±‚Ü‚Å

    '#AL 2023/08/21<s>
    DecimalSeparator
    '#AL 2023/08/21<e>

    '#Time 2023/11/10‚±‚±‚©‚ç(1/2)
    CorrectSummerTime
    '#Time 2023/11/10‚±‚±‚Ü‚Å(1/2)

    '#####12/04‚±‚±‚©‚çGR2ŒöŠJ###
    '#UV 2022/01/14<s>
    AssignAllFlapInGroup
    '#UV 2022/01/14<e>
    '#####12/04‚±‚±‚Ü‚Å###

    '#####G3ŒöŠJ###
    '#UV M01FAN008 2022/09/02 ADD STR
    MemoryRefresh
    '#UV M01FAN008 2022/09/02 ADD END
    '#####G3ŒöŠJ###

    '2023/06/27<s>
    AllowedRefrigerantLeakage
    '2023/06/27<e>

    WebRebootTime

    ''' <summary>
    ''' Attributes do not change the numbering, so ListeningPort still takes the next value
    ''' after WebRebootTime.
    ''' </summary>
    <Value("Integer")>
    ListeningPort
    <Value("Integer")>
    BroadcastPort

    ''' <summary>
    ''' DeviceInstanceNumber carries Nothing, while the members around it carry "Integer".
    ''' </summary>
    <Value(Nothing)>
    DeviceInstanceNumber
    <Value("Integer")>
    InstanceNumberSetting

    '#####G7 K‡ŠJ###
    SwitchStartMode
    SwitchCentralAddress
    SwitchCommandIndoorConnection
    '#####G7 K‡ŠJ###

    '#####G8R‡ŠJ###
    AllowedOutputAlertHistory
    '#####G8R‡ŠJ###

    '#####G8UŒöŠJ###
    EnabledWindVelocity5Speed
    '#####G8UŒöŠJ###

    '2025/08/26‚±‚±‚©‚ç
    DetailSettingMode

    '#### 2025/05/09 SMA3 Added <s> ####  ## GR3
    AllowedDualSetPointSchedule
    '#### 2025/05/09 SMA3 Added <e> ####

    'middle east<s>
    AllowedMiddleEastESMA
    'middle east<e>


    '2025/05/29 GR3 TimeBroadcast <s>
    LocalID
    ''' <summary>
    ''' The ten contacts are consecutive, so Contact n equals Contact1 + n - 1 and Contact10 is
    ''' Contact1 + 9.
    ''' </summary>
    Contact1
    Contact2
    Contact3
    Contact4
    Contact5
    Contact6
    Contact7
    Contact8
    Contact9
    Contact10
    '2025/05/29 GR3 TimeBroadcast <e>

End Enum
