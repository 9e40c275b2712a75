''' <summary>
''' Each member has an explicit number, so reordering the members does not change any value.
''' </summary>
Public Enum ListDisplays
    ''' <summary>
    ''' NotDisplay is 0, which is the default of any unset ListDisplays field, so a value never
    ''' assigned means the list is not shown.
    ''' </summary>
    NotDisplay = 0
    Display = 1
End Enum

Public Enum MailServerConnectionSecurity
    ''' <summary>
    ''' None is 0, so a mail setting left at its default uses no connection security.
    ''' </summary>
    None = 0
    SslOrTls = 1
    StartTls = 2
End Enum

Public Enum ModelCapacityType
    ''' <summary>
    ''' Standard is 0, so a field that is never set reads as Standard rather than User or General.
    ''' </summary>
    Standard = 0
    User = 1
    General = 2
End Enum

''' <summary>
''' Options combine by bitwise Or. For example, Duct Or Heater is 5.
''' </summary>
<Flags()>
Public Enum ModelOptions
    ''' <summary>
    ''' None has no bits set, and Enum.HasFlag(None) is true for every value, so test one option
    ''' with And against its own bit instead.
    ''' </summary>
    None = 0
    Duct = 1
    Pmv = 2
    ''' <summary>
    ''' Each option is a distinct power of two, so an added option needs 8 or higher to stay
    ''' separable when combined.
    ''' </summary>
    Heater = 4
End Enum

''' <summary>
''' The Value attribute holds each member's display label. Members keep explicit numbers, so a
''' new member needs an unused number.
''' </summary>
Public Enum ModelTypes
    ''' <summary>
    ''' None carries no Value attribute, unlike every other member of this enum, so it has no
    ''' display label.
    ''' </summary>
    None = 0
    <VALRIVIA.Framework.Attribute.Value("4-way Air Discharge Cassette")>
    FourWay = 1
    <VALRIVIA.Framework.Attribute.Value("Compact 4-way Air Discharge Cassette Type")>
    FourWayCompact = 2
    <VALRIVIA.Framework.Attribute.Value("2-way Air discharge Cassette type")>
    TwoWay = 3
    <VALRIVIA.Framework.Attribute.Value("1-way Air discharge Cassette type")>
    OneWay = 4
    <VALRIVIA.Framework.Attribute.Value("Concealed Duct Standard Type")>
    ConcealedDuct = 5
    <VALRIVIA.Framework.Attribute.Value("Concealed Duct High Static Pressure Type")>
    ConcealedDuctHSP = 6
    <VALRIVIA.Framework.Attribute.Value("Slim Duct Type")>
    SlimDuct = 7
    <VALRIVIA.Framework.Attribute.Value("Under Ceiling Type")>
    UnderCeiling = 8
    <VALRIVIA.Framework.Attribute.Value("High Wall Type (1series)")>
    HighWall1 = 9
    <VALRIVIA.Framework.Attribute.Value("High Wall Type (2series)")>
    HighWall2 = 10
    <VALRIVIA.Framework.Attribute.Value("Floor Standing Cabinet Type")>
    FSCabinet = 11
    <VALRIVIA.Framework.Attribute.Value("Floor Standing Concealed Type")>
    FSConcealed = 12
    <VALRIVIA.Framework.Attribute.Value("Floor Standing Type")>
    FloorStanding = 13
    <VALRIVIA.Framework.Attribute.Value("Fresh Air Intake Indoor Unit")>
    FAIntake = 14
    ''' <summary>
    ''' From here some labels are Japanese text while others are English, so the label language
    ''' differs from member to member.
    ''' </summary>
    <VALRIVIA.Framework.Attribute.Value("天カセ1方向 小型")>
    OneWayCompact = 15
    <VALRIVIA.Framework.Attribute.Value("床置大容量直吹")>
    FSDirect = 16
    <VALRIVIA.Framework.Attribute.Value("床置大容量ダクト")>
    FSDuct = 17
    <VALRIVIA.Framework.Attribute.Value("厨房用天吊")>
    UCKitchen = 18
    <VALRIVIA.Framework.Attribute.Value("設備用パッケージ")>
    EquipmentPackage = 19
    <VALRIVIA.Framework.Attribute.Value("汎用機器")>
    GeneralPurpose = 20
    <VALRIVIA.Framework.Attribute.Value("全熱交換機")>
    HeatExchange = 21
    <VALRIVIA.Framework.Attribute.Value("ホテルカスタム")>
    HotelCustom = 22
    ''' <summary>
    ''' HighWall3 is 23, apart from HighWall1 and HighWall2 at 9 and 10, so the High Wall kinds do
    ''' not form a contiguous range.
    ''' </summary>
    <VALRIVIA.Framework.Attribute.Value("High Wall Type (3series)")>
    HighWall3 = 23
    <VALRIVIA.Framework.Attribute.Value("直膨コイル付全熱交換ユニット")>
    DirectExpansion = 24
    <VALRIVIA.Framework.Attribute.Value("コンソールタイプ")>
    ConsoleType = 25
    <VALRIVIA.Framework.Attribute.Value("デジタルIOインターフェース")>
    DigitalIO = 26
    <VALRIVIA.Framework.Attribute.Value("Hot Water Module")>
    HotWaterModule = 27
    <VALRIVIA.Framework.Attribute.Value("Vertical Duct")>
    VerticalDuct = 28
    <VALRIVIA.Framework.Attribute.Value("Dx-Interface RA control type")>
    DxIFRA = 29
    <VALRIVIA.Framework.Attribute.Value("Dx-Interface 0-10V type")>
    DxIF0to10 = 30
    <VALRIVIA.Framework.Attribute.Value("Vertical Air Handling Unit")>
    VerticalAHU = 31
    <VALRIVIA.Framework.Attribute.Value("ERV Control Interface")>
    ErvControlIF = 32
    <VALRIVIA.Framework.Attribute.Value("Super Slim Duct Type")>
    SuperSlimDuct = 33
    <VALRIVIA.Framework.Attribute.Value("Rooftop")>
    Rooftop = 34
    ''' <summary>
    ''' This is the highest member, and the values run from 0 to 35 with no gaps.
    ''' </summary>
    <VALRIVIA.Framework.Attribute.Value("Residential Room Air Conditioner")>
    ResidentialRAC = 35
End Enum

''' <summary>マルチテナントのユニット課金計算対象を表します。</summary>
Public Enum MultiTenantUnitChargeType
    ''' <summary>既定の計算対象を表します。</summary>
    None = 0
End Enum

Public Enum ObjectTypes
    ''' <summary>
    ''' File is 0, so an unset ObjectTypes field means File.
    ''' </summary>
    File = 0
    Table = 1
End Enum

Public Enum OperatorType
    ''' <summary>
    ''' And and Or are Visual Basic keywords, so the declaration needs the brackets to use them as
    ''' member names.
    ''' </summary>
    [And] = 0
    [Or] = 1
End Enum

Public Enum OrderTypes
    ''' <summary>
    ''' Asc is the only member, so any number other than 0 held in this type is outside the declared
    ''' set.
    ''' </summary>
    Asc = 0
End Enum

''' <summary>
''' All is Piping Or Wiring (1 + 2 = 3), so testing a bit against All matches either kind.
''' </summary>
<Flags()>
Public Enum OutputLineTypes
    ''' <summary>
    ''' None is 0, the value where neither the Piping bit nor the Wiring bit is set.
    ''' </summary>
    None = 0
    Piping = 1
    Wiring = 2
    All = 3
End Enum

''' <summary>ピークカットの条件を表します。</summary>
Public Enum PeakcutConditionType
    ''' <summary>カレンダーによるピークカットを表します。</summary>
    Calendar = 0
    ''' <summary>デマンドによるピークカットを表します。</summary>
    Demand = 1
End Enum

Public Enum Permissions
    ''' <summary>
    ''' NotAllowed is 0, so a permission that is never assigned denies.
    ''' </summary>
    NotAllowed = 0
    Allowed = 1
End Enum

''' <summary>
''' Each number equals the phase count, so there is no member with value 2.
''' </summary>
Public Enum PhaseSystem
    None = 0
    ''' <summary>
    ''' Single is a Visual Basic type keyword, so the member name is bracketed.
    ''' </summary>
    [Single] = 1
    Three = 3
End Enum

Public Enum PopAuthenticationMethod
    None = 0
    Apop = 1
End Enum

''' <summary>TR配線時ピーク値測定方法を表します。</summary>
Public Enum PowerMeasurementType
    ''' <summary>既定の測定方法を表します。</summary>
    None = 0
End Enum

Public Enum PowerUnits
    ''' <summary>
    ''' Horsepower is 0, so a field holds Horsepower until it is set to Ton.
    ''' </summary>
    Horsepower = 0
    Ton = 1
End Enum

Public Enum ProcessFunction
    NormalStop = 0
    ProhibitedOperation = 1
    DisasterStop = 2
End Enum

Public Enum Prohibited
    ''' <summary>
    ''' Fixed is 0 and is therefore the value of any Prohibited field that is never assigned.
    ''' </summary>
    Fixed = 0
    DailyReport = 1
    BackupDB = 2
    CFRam = 3
    CopyLogFile = 4
End Enum

''' <summary>プロヒビットリクエストを使用するかどうかを表します。</summary>
Public Enum ProhibitRequestTypes
    ''' <summary>使用しないを表します。</summary>
    NotAllowed = 0
    ''' <summary>使用するを表します。</summary>
    Allowed = 1
End Enum

''' <summary>室内機に接続するリモコンの種類を表します。</summary>
Public Enum RemoteControlType
    ''' <summary>指定なし（旧形式の設定ファイル）を表します。</summary>
    None = 0
    ''' <summary>リモコンを接続しないことを表します。</summary>
    NotConnected = 1
End Enum

Public Enum ReportType
    None = 0
    Daily = 1
    Monthly = 2
    ''' <summary>必須ファイルを表します。</summary>
    Required = 3
    ''' <summary>月別（搬送）帳票を表します。</summary>
    MonthlyConveyor = 4
End Enum

Public Enum ReturnMethod
    ReturnDirection = 0
    InstantReturn = 1
End Enum

Public Enum ScheduleSettingUnits
    ''' <summary>
    ''' Area and NumberOfRCGroupIndoor are 0 and 1 here but 2 and 3 in WholeBuildingDisplayModes, so
    ''' convert between the two enums by name, not by number.
    ''' </summary>
    Area = 0
    NumberOfRCGroupIndoor = 1
End Enum

Public Enum Scheduling
    ''' <summary>
    ''' None is -1, so the real schedule kinds start at 0.
    ''' </summary>
    None = -1
    ''' <summary>
    ''' Daily, Weekly and Monthly are 0, 1 and 2, the same as the indexes of the daily, weekly and
    ''' monthly schedules described for ScheduleEntity. Daily, not None, is also the default of an
    ''' unset field.
    ''' </summary>
    Daily = 0
    Weekly = 1
    Monthly = 2
End Enum

''' <summary>
''' SecurityLayer shares the numbers 1 and 2 with MailServerConnectionSecurity but gives them other
''' members (Ssl and Tls versus SslOrTls and StartTls), so a cast by number between them changes the
''' meaning.
''' </summary>
Public Enum SecurityLayer
    None = 0
    Ssl = 1
    Tls = 2
End Enum

Public Enum SendAuthenticationMethod
    None = 0
    PopBeforeSmtp = 1
    SmtpAuthentication = 2
End Enum

Public Enum ServerTypes
    None = 0
    WebServer = 1
    MasterServer = 2
    Gateway = 3
    ''' <summary>
    ''' Only these two members carry a Value label. The others have no attribute to read.
    ''' </summary>
    <VALRIVIA.Framework.Attribute.Value("BMS-LSV4E and BMS-STBN05E")>
    Lsv4e = 4
    <VALRIVIA.Framework.Attribute.Value("BMS-LSV6E and BMS-STBN06E")>
    Lsv6e = 5
    Stbn10 = 6
    Stbn08e = 7
    Stbn09ul = 8
    Stbn10e = 9
    TouchScreenTypeCT = 10
    Stbn10ul = 11
    Ifbn640tl = 12
    ProductGap = 13
    Lsv10bn11 = 14
    Lsv10rm12 = 15
    TouchScreenTypeCT128 = 16
    BACnet = 17
    CT = 18
    CTServer = 19
    CTDatabase = 20
    Chiller = 21
    CommonController = 22
    MonitorServer = 23
    TE5000 = 24
    ''' <summary>
    ''' The values run from 0 to 25 with no gaps.
    ''' </summary>
    BacnetWebview = 25
End Enum

Public Enum SettingMethodType
    Manual = 0
    Auto = 1
End Enum

Public Enum SettingModeType
    Simple = 0
    Detail = 1
End Enum

Public Enum SignalLogics
    ''' <summary>
    ''' Negative is 0, so an unset logic reads as Negative.
    ''' </summary>
    Negative = 0
    Positive = 1
End Enum

Public Enum SiteRegionType
    ''' <summary>
    ''' Europe is 0, so a region that is never set is Europe.
    ''' </summary>
    Europe = 0
    Asia = 1
End Enum

Public Enum SmtpAuthenticationMethod
    None = 0
    Auto = 1
    ''' <summary>
    ''' After None and Auto, the named mechanisms follow in alphabetical order from 2 to 6.
    ''' </summary>
    CramMD5 = 2
    GssApi = 3
    Login = 4
    Ntlm = 5
    Plain = 6
End Enum

Public Enum SortDirection
    ''' <summary>
    ''' Ascending is 0, the same number as OrderTypes.Asc.
    ''' </summary>
    Ascending = 0
    Descending = 1
End Enum

Public Enum StartModeTypes
    ''' <summary>
    ''' Cold is 0, so the default start mode is Cold.
    ''' </summary>
    Cold = 0
    Warm = 1
End Enum

''' <summary>
''' These numbers match System.DayOfWeek.Sunday and Monday.
''' </summary>
Public Enum StartOfDays
    Sunday = 0
    Monday = 1
End Enum

Public Enum SystemSelection
    None = 0
    Wizaed = 1
    Piping = 2
    Quick = 3
    Design = 4
End Enum

Public Enum SystemTypes
    ''' <summary>
    ''' None is -1 with an empty label. The other members are numbered in groups of ten, so the
    ''' values are not contiguous and cannot be walked as a simple range.
    ''' </summary>
    <VALRIVIA.Framework.Attribute.Value("")>
    None = -1
    <VALRIVIA.Framework.Attribute.Value("Touch Screen Controller")>
    TouchScreen = 0
    <VALRIVIA.Framework.Attribute.Value("Touch Screen Controller 0 Series")>
    TouchScreen0Series = 1
    <VALRIVIA.Framework.Attribute.Value("Touch Screen Controller 1 Series")>
    TouchScreen1Series = 2
    <VALRIVIA.Framework.Attribute.Value("Touch Screen Controller BMS-CT128x Series")>
    TouchScreen128 = 3
    <VALRIVIA.Framework.Attribute.Value("Compliant Manager")>
    Compliant = 10
    <VALRIVIA.Framework.Attribute.Value("Compliant Manager 0 Series")>
    Compliant0Series = 11
    <VALRIVIA.Framework.Attribute.Value("Compliant Manager 1 Series")>
    Compliant1Series = 12
    <VALRIVIA.Framework.Attribute.Value("Seemas")>
    Seemas = 13
    <VALRIVIA.Framework.Attribute.Value("Seemas II")>
    SeemasII = 14
    <VALRIVIA.Framework.Attribute.Value("Web Based Controller")>
    WebBased = 20
    <VALRIVIA.Framework.Attribute.Value("BACnet")>
    BACnet = 30
    <VALRIVIA.Framework.Attribute.Value("BACnet GW")>
    BACnetGW = 31
    <VALRIVIA.Framework.Attribute.Value("BACnet Icont")>
    BACnetIcont = 32
    <VALRIVIA.Framework.Attribute.Value("BACnet AAC")>
    BACnetAAC = 33
    <VALRIVIA.Framework.Attribute.Value("Chiller Remote")>
    ChillerRemote = 34
    <VALRIVIA.Framework.Attribute.Value("Multi Remote")>
    MultiRemote = 35
    <VALRIVIA.Framework.Attribute.Value("LonWorks")>
    LonWorks = 40
    <VALRIVIA.Framework.Attribute.Value("Modbus")>
    Modbus = 50
    <VALRIVIA.Framework.Attribute.Value("IVuInterface")>
    IVuInterface = 60
    <VALRIVIA.Framework.Attribute.Value("WiFi Control Interface")>
    WifiControl = 70
    <VALRIVIA.Framework.Attribute.Value("SOLVIMEX_BEMS")>
    SOLVIMEX_BEMS = 100
    <VALRIVIA.Framework.Attribute.Value("SOLVIMEX_BEMSCORE")>
    SOLVIMEX_BEMSCORE = 101
    <VALRIVIA.Framework.Attribute.Value("SOLVIMEX_TCSACTUS13")>
    SOLVIMEX_TCSACTUS13 = 102
    <VALRIVIA.Framework.Attribute.Value("SOLVIMEX_TSC_ACTUS10")>
    SOLVIMEX_TSC_ACTUS10 = 103
    <VALRIVIA.Framework.Attribute.Value("SOLVIMEX_TSC_ACTUS13")>
    SOLVIMEX_TSC_ACTUS13 = 104
    <VALRIVIA.Framework.Attribute.Value("Workstation")>
    Workstation = 105
    <VALRIVIA.Framework.Attribute.Value("Callcenter")>
    Callcenter = 106
    <VALRIVIA.Framework.Attribute.Value("ROM")>
    ROM = 107
    <VALRIVIA.Framework.Attribute.Value("TCS")>
    TCS = 108
    <VALRIVIA.Framework.Attribute.Value("TSC128_AFC")>
    TSC128_AFC = 109
    <VALRIVIA.Framework.Attribute.Value("TSC128_FACP")>
    TSC128_FACP = 110
    <VALRIVIA.Framework.Attribute.Value("TSC128_RTI")>
    TSC128_RTI = 111
    <VALRIVIA.Framework.Attribute.Value("TCC")>
    TCC = 112
    <VALRIVIA.Framework.Attribute.Value("TEW")>
    TEW = 113
    <VALRIVIA.Framework.Attribute.Value("Chiller")>
    Chiller = 114
    <VALRIVIA.Framework.Attribute.Value("Common")>
    Common = 115
    <VALRIVIA.Framework.Attribute.Value("Series")>
    Series = 116
    <VALRIVIA.Framework.Attribute.Value("BACReader")>
    BACReader = 117
    <VALRIVIA.Framework.Attribute.Value("BACResource")>
    BACResource = 118
    <VALRIVIA.Framework.Attribute.Value("TridiumNiagaraAXV311")>
    TridiumNiagaraAXV311 = 119
    <VALRIVIA.Framework.Attribute.Value("TridiumNiagaraAXV36")>
    TridiumNiagaraAXV36 = 120
    <VALRIVIA.Framework.Attribute.Value("TridiumNiagaraAXV37")>
    TridiumNiagaraAXV37 = 121
End Enum

Public Enum TallyClassifications
    NotApplicable = 0
    Union = 1
    Tenant = 2
End Enum

Public Enum TemperatureIntervals
    ''' <summary>
    ''' The step size comes from the Value attribute, not the member number. For example,
    ''' ZeroPointFive is 2 but stands for a 0.5-degree step.
    ''' </summary>
    <VALRIVIA.Framework.Attribute.Value(1.0R)>
    One = 1
    <VALRIVIA.Framework.Attribute.Value(0.5R)>
    ZeroPointFive = 2
End Enum

Public Enum TemperatureUnits
    ''' <summary>
    ''' Celsius is 1, not 0, so the default value 0 means ExcludingWbcCelsius.
    ''' </summary>
    ExcludingWbcCelsius = 0
    Celsius = 1
    Fahrenheit = 2
End Enum

''' <summary>
''' TCC link kind of a unit or a capacity model: the legacy link, or the standard (T2C) link that
''' the newer models speak.
''' </summary>
Public Enum TccLinkDecisionType
    ''' <summary>
    ''' Legacy is 0, so a unit or model with no value set is treated as the legacy link.
    ''' </summary>
    Legacy = 0
    Standard = 1
End Enum

Public Enum TimeSynchronizationMethod
    InternalClock = 0
    ExternalPulse = 1
End Enum

Public Enum TogetherSystemType
    None = 0
    AllowedOnlySeriesI = 1
    Allowed = 2
End Enum

''' <summary>
''' Without a Flags attribute, Demand Or Indoor gives 3, which is OutdoorDemand, so these members
''' must not be combined bitwise.
''' </summary>
Public Enum TransmissionProhibitTypes
    None = 0
    Demand = 1
    Indoor = 2
    OutdoorDemand = 3
    IndoorOutdoor = 4
End Enum

Public Enum TrimmingTypes
    None = 0
    Left = 1
    Right = 2
    ''' <summary>
    ''' Both is 3, which equals Left Or Right, so Both And Left yields Left even though the enum has
    ''' no Flags attribute.
    ''' </summary>
    Both = 3
End Enum

<Flags()>
Public Enum UnitTypes
    None = 0
    MiniSMMS = 1
    SMMS = 2
    SHRM = 4
    DI_SDI = 8
    SMMSI = 16
    SingleAce = 32
    Ice = 64
    Update = 128
    Other = 256
    SHRMI = 512
    SMMSE = 1024
    SHRME = 2048
    MiniSMMSE = 4096
    SMMS7 = 8192
    ''' <summary>The outdoor series that the settings editor's model lists add.</summary>
    SMMSU = 16384
    WaterCooledEngine = 32768
    ''' <summary>
    ''' ModelingMultiV is 2 to the 16th power, so the next free bit is 131072.
    ''' </summary>
    ModelingMultiV = 65536
End Enum

Public Enum UsageCloudType
    ''' <summary>
    ''' ExistCloud is 0, so an unset value means a cloud exists.
    ''' </summary>
    ExistCloud = 0
    OnlyLocal = 1
End Enum

''' <summary>エネルギー使用料金表示などの表示の有無を表します。</summary>
Public Enum ViewSetting
    ''' <summary>表示しないを表します。</summary>
    NotDisplay = 0
    ''' <summary>表示するを表します。</summary>
    Display = 1
End Enum

''' <summary>設定画面の表示の有無を表します。</summary>
Public Enum Visibility
    ''' <summary>表示しないを表します。</summary>
    NotDisplay = 0
    ''' <summary>表示するを表します。</summary>
    Display = 1
End Enum

''' <summary>Who-Has サービスを使用するかどうかを表します。</summary>
Public Enum WhohasService
    ''' <summary>使用しないを表します。</summary>
    NotAllowed = 0
    ''' <summary>使用するを表します。</summary>
    Allowed = 1
End Enum

Public Enum WholeBuildingDisplayModes
    ''' <summary>
    ''' Block is 0, so a display mode that is never set shows the whole building by block.
    ''' </summary>
    Block = 0
    Tenant = 1
    Area = 2
    NumberOfRCGroupIndoor = 3
End Enum
