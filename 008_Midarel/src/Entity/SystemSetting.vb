' Holds one project's system-wide configuration as a flat set of read/write properties, most of
' them given starting values by field or auto-property initializers, so a newly constructed
' instance is already a complete configuration. The XmlSerializer and DefaultValue attributes
' prepare it for XML persistence: DefaultValue only decides whether a matching value is written,
' and XmlArray names the meter reading list and its items. Address and Comments store line breaks
' as bare LF and return them as Environment.NewLine, and WattsConversion is computed from
' DivideType instead of being stored. Clone builds a new instance and sends each value through the
' setters, copying the contacts array element by element and passing the pipe length and meter
' reading objects through their own Clone methods.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Midarel.Entity

Namespace Entity
    ''' <summary>
    ''' セッティングクラス
    ''' </summary>
    Public Class SystemSetting
        Implements ICloneable
        ''' <summary>
        ''' ビル名
        ''' </summary>
        ''' <remarks></remarks>
        Private _buildingName As String = String.Empty
        ''' <summary>
        ''' Pass-through property over a field that starts as an empty string. The setter stores
        ''' whatever it receives, with no trimming, length limit or null check, so Nothing can be
        ''' stored and any code reading the value must allow for it.
        ''' </summary>
        Public Property BuildingName As String
            Get
                Return Me._buildingName
            End Get
            Set(ByVal value As String)
                Me._buildingName = value
            End Set
        End Property
        ''' <summary>
        ''' システム名称
        ''' </summary>
        ''' <remarks></remarks>
        Private _systemName As String = String.Empty
        ''' <summary>
        ''' Same pass-through pattern as BuildingName. Clone reads the backing field directly, which
        ''' gives the same value as the getter because nothing transforms it on the way in or out.
        ''' </summary>
        Public Property SystemName As String
            Get
                Return Me._systemName
            End Get
            Set(ByVal value As String)
                Me._systemName = value
            End Set
        End Property
        ''' <summary>
        ''' コントローラID
        ''' </summary>
        ''' <remarks></remarks>
        Private _controllerID As String = String.Empty
        ''' <summary>
        ''' Free-form string kept apart from the enum-typed ControllerNo below. Nothing in this
        ''' class checks the two against each other.
        ''' </summary>
        Public Property ControllerID As String
            Get
                Return Me._controllerID
            End Get
            Set(ByVal value As String)
                Me._controllerID = value
            End Set
        End Property
        ''' <summary>
        ''' コントローラ番号
        ''' </summary>
        ''' <remarks></remarks>
        Private _controllerNo As ControllerNoTypes = ControllerNoTypes.No1
        ''' <summary>
        ''' Starts at No1. The setter accepts any value of the enum type, including numbers that
        ''' match no named member, because assigning to a Visual Basic enum does not check
        ''' membership.
        ''' </summary>
        Public Property ControllerNo As ControllerNoTypes
            Get
                Return Me._controllerNo
            End Get
            Set(ByVal value As ControllerNoTypes)
                Me._controllerNo = value
            End Set
        End Property
        ''' <summary>
        ''' インテグレーションサーバ
        ''' </summary>
        ''' <remarks></remarks>
        Private _integrationServer As Permissions = Permissions.Allowed
        ''' <summary>
        ''' Starts as Allowed, while several other Permissions switches in this class start as
        ''' NotAllowed, so the initializer of each property has to be read to know its default.
        ''' </summary>
        Public Property IntegrationServer As Permissions
            Get
                Return Me._integrationServer
            End Get
            Set(ByVal value As Permissions)
                Me._integrationServer = value
            End Set
        End Property
        ''' <summary>
        ''' ゲートウェイ台数
        ''' </summary>
        ''' <remarks></remarks>
        Private _gatewayCount As Integer = 1I
        ''' <summary>
        ''' Defaults to one gateway. Like the other count properties it is a plain Integer with no
        ''' range check, so zero or negative values are stored exactly as given.
        ''' </summary>
        Public Property GatewayCount As Integer
            Get
                Return Me._gatewayCount
            End Get
            Set(ByVal value As Integer)
                Me._gatewayCount = value
            End Set
        End Property
        ''' <summary>
        ''' ローカルサーバ台数
        ''' </summary>
        ''' <remarks></remarks>
        Private _localServerCount As Integer = 0I
        ''' <summary>
        ''' Starts at zero, so a new configuration has no local servers until this is set.
        ''' </summary>
        Public Property LocalServerCount As Integer
            Get
                Return Me._localServerCount
            End Get
            Set(ByVal value As Integer)
                Me._localServerCount = value
            End Set
        End Property
        ''' <summary>
        ''' 遠隔監視サーバ台数
        ''' </summary>
        ''' <remarks></remarks>
        Private _remoteWatchServerCount As Integer = 1I
        ''' <summary>
        ''' Starts at one. Together with GatewayCount and LocalServerCount, a fresh instance
        ''' describes one gateway, one remote watch server and no local servers.
        ''' </summary>
        Public Property RemoteWatchServerCount As Integer
            Get
                Return Me._remoteWatchServerCount
            End Get
            Set(ByVal value As Integer)
                Me._remoteWatchServerCount = value
            End Set
        End Property
        ''' <summary>
        ''' コントローラ内蔵IO
        ''' </summary>
        ''' <remarks></remarks>
        Private _controllerBuiltInIO As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' NotAllowed by default. IOKitCount below is stored separately, so a nonzero kit count can
        ''' exist while this flag is off; this class does not reconcile the two.
        ''' </summary>
        Public Property ControllerBuiltInIO As Permissions
            Get
                Return Me._controllerBuiltInIO
            End Get
            Set(ByVal value As Permissions)
                Me._controllerBuiltInIO = value
            End Set
        End Property
        ''' <summary>
        ''' IOkit台数
        ''' </summary>
        ''' <remarks></remarks>
        Private _ioKitCount As Integer = 0I
        ''' <summary>
        ''' Starts at zero and, like the other counts, is not checked against any limit here.
        ''' </summary>
        Public Property IOKitCount As Integer
            Get
                Return Me._ioKitCount
            End Get
            Set(ByVal value As Integer)
                Me._ioKitCount = value
            End Set
        End Property
        ''' <summary>
        ''' 室内機台数
        ''' </summary>
        ''' <remarks></remarks>
        Private _indoorUnitCount As Integer = 0I
        ''' <summary>
        ''' Defaults to zero. No link to the display button counts or the schedule unit is enforced
        ''' in this class.
        ''' </summary>
        Public Property IndoorUnitCount As Integer
            Get
                Return Me._indoorUnitCount
            End Get
            Set(ByVal value As Integer)
                Me._indoorUnitCount = value
            End Set
        End Property
        ''' <summary>
        ''' 日計電力データ読込時刻
        ''' </summary>
        ''' <remarks></remarks>
        Private _dailyReport As DateTime = DateTime.Parse("23:59")
        ''' <summary>
        ''' The initializer calls DateTime.Parse on a time-only string each time an instance is
        ''' built. The time is therefore 23:59 and the date part is the day of construction, so two
        ''' instances built on different days differ in their date part. Parsing follows the current
        ''' culture's time format.
        ''' </summary>
        Public Property DailyReport As DateTime
            Get
                Return Me._dailyReport
            End Get
            Set(ByVal value As DateTime)
                Me._dailyReport = value
            End Set
        End Property
        ''' <summary>
        ''' レポート出力日
        ''' </summary>
        ''' <remarks></remarks>
        Private _monthlyReport As Integer = 31I
        ''' <summary>
        ''' Defaults to 31. The value is a bare day number that is not clamped to the length of any
        ''' month, so 0, 32 or negative numbers are stored just as readily; shorter months are not
        ''' handled by this class.
        ''' </summary>
        Public Property MonthlyReport As Integer
            Get
                Return Me._monthlyReport
            End Get
            Set(ByVal value As Integer)
                Me._monthlyReport = value
            End Set
        End Property
        ''' <summary>
        ''' 連動ロック時の集中
        ''' </summary>
        ''' <remarks></remarks>
        Private _linkageLockCentralizedControl As CentralizedControlTypes = CentralizedControlTypes.NotAllowed
        ''' <summary>
        ''' Starts NotAllowed, the same default as ScheduleOperationCentralizedControl, which uses
        ''' the same enum. The two are set and stored independently.
        ''' </summary>
        Public Property LinkageLockCentralizedControl As CentralizedControlTypes
            Get
                Return Me._linkageLockCentralizedControl
            End Get
            Set(ByVal value As CentralizedControlTypes)
                Me._linkageLockCentralizedControl = value
            End Set
        End Property
        ''' <summary>
        ''' 日時フォーマット
        ''' </summary>
        ''' <remarks></remarks>
        Private _dateTimeFormat As DateTimeFormats = DateTimeFormats.None
        ''' <summary>
        ''' Starts at the enum's None member, and no fallback format is applied here, so a reader
        ''' must treat None as "not chosen". FirstDayOfWeek below starts the same way.
        ''' </summary>
        Public Property DateTimeFormat As DateTimeFormats
            Get
                Return Me._dateTimeFormat
            End Get
            Set(ByVal value As DateTimeFormats)
                Me._dateTimeFormat = value
            End Set
        End Property
        ''' <summary>
        ''' 週始め日
        ''' </summary>
        ''' <remarks></remarks>
        Private _firstDayOfWeek As FirstDayOfWeeks = FirstDayOfWeeks.None
        Public Property FirstDayOfWeek As FirstDayOfWeeks
            Get
                Return Me._firstDayOfWeek
            End Get
            Set(ByVal value As FirstDayOfWeeks)
                Me._firstDayOfWeek = value
            End Set
        End Property
        ''' <summary>
        ''' スケジュール操作時の集中
        ''' </summary>
        ''' <remarks></remarks>
        Private _scheduleOperationCentralizedControl As CentralizedControlTypes = CentralizedControlTypes.NotAllowed
        Public Property ScheduleOperationCentralizedControl As CentralizedControlTypes
            Get
                Return Me._scheduleOperationCentralizedControl
            End Get
            Set(ByVal value As CentralizedControlTypes)
                Me._scheduleOperationCentralizedControl = value
            End Set
        End Property
        ''' <summary>
        ''' スケジュール設定時の単位
        ''' </summary>
        ''' <remarks></remarks>
        Private _scheduleSettingUnit As ScheduleSettingUnits = ScheduleSettingUnits.NumberOfRCGroupIndoor
        ''' <summary>
        ''' Defaults to NumberOfRCGroupIndoor. It is stored independently of
        ''' NumberOfRCGroupIndoorDisplayButtons, and changing one does not touch the other.
        ''' </summary>
        Public Property ScheduleSettingUnit As ScheduleSettingUnits
            Get
                Return Me._scheduleSettingUnit
            End Get
            Set(ByVal value As ScheduleSettingUnits)
                Me._scheduleSettingUnit = value
            End Set
        End Property

        ''' <summary>
        ''' A DefaultValue attribute does not assign anything; the initializer sets the starting
        ''' value. XmlSerializer uses the attribute only to decide whether to skip the element when
        ''' the current value matches. A skipped element leaves the initializer's value in place
        ''' when the XML is read back, not the attribute's value.
        ''' </summary>
        <DefaultValue(0)>
        Public Property SimpleSettingMode As Permissions = Permissions.NotAllowed  '通常設定:Permissions.NotAllowed, 簡易設定:Permissions.Allowed

        ''' <summary>
        ''' Same pattern: the initializer gives Header, and DefaultValue(0) only affects whether
        ''' XmlSerializer writes the element.
        ''' </summary>
        <DefaultValue(0)>
        Public Property TouchController128GroupSetting As GroupSettingType = GroupSettingType.Header

        ''' <summary>
        ''' エネルギーモニタリング
        ''' </summary>
        ''' <remarks></remarks>
        Private _energyMonitoring As EnergyMonitorings = EnergyMonitorings.Void
        ''' <summary>
        ''' Starts at Void. No other property reacts to a change here, so turning monitoring on does
        ''' not alter PulseConstants or DivideType.
        ''' </summary>
        Public Property EnergyMonitoring As EnergyMonitorings
            Get
                Return Me._energyMonitoring
            End Get
            Set(ByVal value As EnergyMonitorings)
                Me._energyMonitoring = value
            End Set
        End Property
        ''' <summary>
        ''' パルス定数
        ''' </summary>
        ''' <remarks></remarks>
        Private _pulseConstants As Permissions = Permissions.Allowed
        ''' <summary>
        ''' Allowed by default. Clone copies it late in its assignment block through the setter,
        ''' like the rest, and the order has no effect because no setter reads another property.
        ''' </summary>
        Public Property PulseConstants As Permissions
            Get
                Return Me._pulseConstants
            End Get
            Set(ByVal value As Permissions)
                Me._pulseConstants = value
            End Set
        End Property
        ''' <summary>
        ''' 消費電力の配分種類
        ''' </summary>
        ''' <remarks></remarks>
        Private _divideType As DivideTypes = DivideTypes.ProportionalPower
        ''' <summary>
        ''' The only input to WattsConversion. Changing this value changes that factor on the next
        ''' read, with no stored copy to update: NotIncludingHeater gives 1.0 and any other value
        ''' gives 0.75.
        ''' </summary>
        Public Property DivideType As DivideTypes
            Get
                Return Me._divideType
            End Get
            Set(ByVal value As DivideTypes)
                Me._divideType = value
            End Set
        End Property
        ''' <summary>
        ''' 請求書別レポート
        ''' </summary>
        ''' <remarks></remarks>
        Private _reportByBill As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' NotAllowed by default; stored as given with no dependency on EnergyMonitoring.
        ''' </summary>
        Public Property ReportByBill As Permissions
            Get
                Return Me._reportByBill
            End Get
            Set(ByVal value As Permissions)
                Me._reportByBill = value
            End Set
        End Property
        ''' <summary>
        ''' フィルターサインの目視確認
        ''' </summary>
        ''' <remarks></remarks>
        Private _filterSignView As Permissions = Permissions.Allowed
        ''' <summary>
        ''' Allowed by default; plain pass-through.
        ''' </summary>
        Public Property FilterSignView As Permissions
            Get
                Return Me._filterSignView
            End Get
            Set(ByVal value As Permissions)
                Me._filterSignView = value
            End Set
        End Property
        ''' <summary>
        ''' 全体表示の形式
        ''' </summary>
        ''' <remarks></remarks>
        Private _wholeBuildingDisplayMode As WholeBuildingDisplayModes = WholeBuildingDisplayModes.Block
        ''' <summary>
        ''' Starts at Block. The four display button counts that follow default to 2, 2, 2 and 4 and
        ''' are kept regardless of which mode is selected.
        ''' </summary>
        Public Property WholeBuildingDisplayMode As WholeBuildingDisplayModes
            Get
                Return Me._wholeBuildingDisplayMode
            End Get
            Set(ByVal value As WholeBuildingDisplayModes)
                Me._wholeBuildingDisplayMode = value
            End Set
        End Property
        ''' <summary>
        ''' 表示ボタン：ブロック
        ''' </summary>
        ''' <remarks></remarks>
        Private _numberOfBlockDisplayButtons As Integer = 2I
        ''' <summary>
        ''' Plain Integer defaulting to 2, with no upper or lower bound in this class.
        ''' </summary>
        Public Property NumberOfBlockDisplayButtons As Integer
            Get
                Return Me._numberOfBlockDisplayButtons
            End Get
            Set(ByVal value As Integer)
                Me._numberOfBlockDisplayButtons = value
            End Set
        End Property
        ''' <summary>
        ''' 表示ボタン：テナント
        ''' </summary>
        ''' <remarks></remarks>
        Private _numberOfTenantDisplayButtons As Integer = 2I
        Public Property NumberOfTenantDisplayButtons As Integer
            Get
                Return Me._numberOfTenantDisplayButtons
            End Get
            Set(ByVal value As Integer)
                Me._numberOfTenantDisplayButtons = value
            End Set
        End Property
        ''' <summary>
        ''' 表示ボタン：エリア
        ''' </summary>
        ''' <remarks></remarks>
        Private _numberOfAreaDisplayButtons As Integer = 2I
        Public Property NumberOfAreaDisplayButtons As Integer
            Get
                Return Me._numberOfAreaDisplayButtons
            End Get
            Set(ByVal value As Integer)
                Me._numberOfAreaDisplayButtons = value
            End Set
        End Property
        ''' <summary>
        ''' 表示ボタン：グループ・室内機
        ''' </summary>
        ''' <remarks></remarks>
        Private _numberOfRCGroupIndoorDisplayButtons As Integer = 4I
        ''' <summary>
        ''' Defaults to 4, twice the default of the block, tenant and area button counts.
        ''' </summary>
        Public Property NumberOfRCGroupIndoorDisplayButtons As Integer
            Get
                Return Me._numberOfRCGroupIndoorDisplayButtons
            End Get
            Set(ByVal value As Integer)
                Me._numberOfRCGroupIndoorDisplayButtons = value
            End Set
        End Property
        ''' <summary>
        ''' バックライト節電までの時間・回数
        ''' </summary>
        ''' <remarks></remarks>
        Private _backLightSaveCount As Integer = 10I
        ''' <summary>
        ''' Defaults to 10. A single Integer holds it, so the value carries no unit of its own.
        ''' </summary>
        Public Property BackLightSaveCount As Integer
            Get
                Return Me._backLightSaveCount
            End Get
            Set(ByVal value As Integer)
                Me._backLightSaveCount = value
            End Set
        End Property
        ''' <summary>
        ''' 表示言語(かな)
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DisplayLanguage As String = String.Empty
        ''' <summary>
        ''' コード表言語
        ''' </summary>
        ''' <remarks></remarks>
        Private _codeFileLanguage As String = "en"
        ''' <summary>
        ''' Defaults to the code en, while DisplayLanguage just above starts empty, so a new
        ''' instance has a code table language but no display language.
        ''' </summary>
        Public Property CodeFileLanguage As String
            Get
                Return Me._codeFileLanguage
            End Get
            Set(ByVal value As String)
                Me._codeFileLanguage = value
            End Set
        End Property
        ''' <summary>
        ''' 温度形式
        ''' </summary>
        ''' <remarks></remarks>
        Private _temperatureInterval As TemperatureIntervals = TemperatureIntervals.One
        ''' <summary>
        ''' Starts at One. It is stored next to TemperatureUnit, which starts at Celsius, and
        ''' neither value is converted when the other changes.
        ''' </summary>
        Public Property TemperatureInterval As TemperatureIntervals
            Get
                Return Me._temperatureInterval
            End Get
            Set(ByVal value As TemperatureIntervals)
                Me._temperatureInterval = value
            End Set
        End Property
        ''' <summary>
        ''' 単位
        ''' </summary>
        ''' <remarks></remarks>
        Private _temperatureUnit As TemperatureUnits = TemperatureUnits.Celsius
        ''' <summary>
        ''' Changing the unit does not rescale CoolingTemperature, HeatingTemperature or the graph
        ''' minimum and maximum; those values stay exactly as they were stored.
        ''' </summary>
        Public Property TemperatureUnit As TemperatureUnits
            Get
                Return Me._temperatureUnit
            End Get
            Set(ByVal value As TemperatureUnits)
                Me._temperatureUnit = value
            End Set
        End Property
        ''' <summary>
        ''' ｸﾞﾗﾌ表示最小値
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property TemperatureGraphDisplayMinimum As Integer
        ''' <summary>
        ''' ｸﾞﾗﾌ表示最大値
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property TemperatureGraphDisplayMaximum As Integer
        ''' <summary>
        ''' 信号論理
        ''' </summary>
        ''' <remarks></remarks>
        Private _signalLogic As Permissions = Permissions.Allowed
        ''' <summary>
        ''' Allowed by default. Clone copies it from the property rather than the field, which gives
        ''' the same value because the getter returns the field unchanged.
        ''' </summary>
        Public Property SignalLogic As Permissions
            Get
                Return Me._signalLogic
            End Get
            Set(ByVal value As Permissions)
                Me._signalLogic = value
            End Set
        End Property
        ''' <summary>
        ''' ファイアアラームの処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ProcessFireAlarm As ProcessFunction = ProcessFunction.NormalStop
        ''' <summary>
        ''' 停電の処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ProcessPowerOutage As ProcessFunction = ProcessFunction.NormalStop
        ''' <summary>
        ''' 節電の処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ProcessPrivatePowerGeneration As ProcessFunction = ProcessFunction.NormalStop
        ''' <summary>
        ''' セキュリティの処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ProcessSecurity As ProcessFunction = ProcessFunction.NormalStop
        ''' <summary>
        ''' 一般の処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ProcessGeneral As ProcessFunction = ProcessFunction.NormalStop
        ''' <summary>
        ''' デマンドの処理
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ProcessDemand As ProcessFunction = ProcessFunction.NormalStop
        ''' <summary>
        ''' ファイアアラーム復帰動作
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ReturnMethodFireAlarm As ReturnMethod = ReturnMethod.ReturnDirection
        ''' <summary>
        ''' 停電復帰動作
        ''' </summary>
        ''' <remarks></remarks>
        Public Property ReturnMethodPowerOutage As ReturnMethod = ReturnMethod.ReturnDirection
        ''' <summary>
        ''' プライオリティアレ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property PriorityArrayDetect As Integer = 8I
        ''' <summary>
        ''' イベントプライオリティ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property EventPriority As Integer = 7I
        ''' <summary>
        ''' スマートマネージャは共存する
        ''' </summary>
        ''' <remarks></remarks>
        Public Property TogetherSmartManager As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' タッチコントローラーは共存する
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property TogetherTouchController As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' 遠隔ウォッチサーバーは共存する
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property TogetherRemoteMonitoring As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' <para>遠隔ウォッチサーバーは共存する場合</para>
        ''' <para>一旦分岐させたいのでプロパティを追加</para>
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property TogetherRemoteMonitoringType As TogetherSystemType = TogetherSystemType.None
        ''' <summary>
        ''' スケジュールオブジェクトは使用できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AllowedSchedule As Permissions = Permissions.Allowed
        ''' <summary>
        ''' カレンダーオブジェクトは使用できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AllowedCalendar As Permissions = Permissions.Allowed
        ''' <summary>
        ''' トレンドログのリードレンジは使用できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AllowedTrendLogReadRange As Permissions = Permissions.Allowed
        ''' <summary>
        ''' アキュムレーターオブジェクトは使用できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AllowedAccumulator As Permissions = Permissions.Allowed
        ''' <summary>
        ''' COV購読は使用できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AllowedSubscribeCOV As Permissions = Permissions.Allowed
        ''' <summary>
        ''' コマンド失敗通知は使用できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AllowedCommandFailuerNotice As Permissions = Permissions.Allowed
        ''' <summary>
        ''' PresentValueの値は初期化する
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DefaultPresentValue As Boolean = True
        ''' <summary>
        ''' サマータイム補正値
        ''' </summary>
        ''' <remarks></remarks>
        Public Property CorrectSummerTime As Integer = 60I
        ''' <summary>
        ''' サマータイムは使用できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AllowedSummerTime As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' グループ内の全フラップは制御できる
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AssignAllFlapInGroup As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' VRF用メモリー分割
        ''' </summary>
        ''' <remarks></remarks>
        Public Property MemoryRefresh As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' 起動時刻
        ''' </summary>
        ''' <remarks></remarks>
        Public Property WebRebootTime As DateTime
        ''' <summary>
        ''' 起動時制御
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property SwitchStartMode As StartModeTypes = StartModeTypes.Cold
        ''' <summary>
        ''' F10を送った時にC:000で返す(YES:１, NO:0)
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(1)>
        Public Property SwitchCentralAddress As CentralAddressTypes = CentralAddressTypes.Central
        ''' <summary>
        ''' 遠隔-ON:82 OFF:90制御
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(1)>
        Public Property SwitchCommandIndoorConnection As IndoorConnectionCommandTypes = IndoorConnectionCommandTypes.Command82
        ''' <summary>
        ''' アラーム履歴接点出力(出力する:1, 出力しない:0)
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property AllowedOutputAlertHistory As AllowedOutputTypes = AllowedOutputTypes.Allowed
        ''' <summary>
        ''' ﾌｧﾝ5段設定を有効  Enabled
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(False)>
        Public Property EnabledWindVelocity5Speed As Boolean = False
        ''' <summary>
        ''' 詳細設定モード
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property DetailSettingMode As SettingModeType = SettingModeType.Simple
        ''' <summary>
        ''' 接続地域は欧州
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property ConnectionSiteRegion As SiteRegionType = SiteRegionType.Europe
        ''' <summary>
        ''' 利用方法
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property UsageCloud As UsageCloudType = UsageCloudType.ExistCloud
        ''' <summary>
        ''' 夏モード、冬モードスケジュール
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property AllowedDualSetPointSchedule As Permissions = Permissions.NotAllowed
        ''' <summary>
        ''' 小数点表示
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue(0)>
        Public Property DecimalSeparator As DecimalSeparator = Midarel.DecimalSeparator.Period
        ''' <summary>
        ''' Another enum switch where DefaultValue(0) only guides XmlSerializer's decision to write
        ''' the element; the initializer sets NotAllowed.
        ''' </summary>
        <DefaultValue(0)>
        Public Property AllowedMiddleEastESMA As Permissions = Permissions.NotAllowed

        ''' <summary>
        ''' ローカルID
        ''' </summary>
        ''' <remarks></remarks>
        <DefaultValue("")>
        Public Property LocalID As String = String.Empty

        ''' <summary>
        ''' 連絡先
        ''' </summary>
        ''' <remarks></remarks>
        Private _contacts(9I) As String
        ''' <summary>
        ''' The backing array is declared with an upper bound of 9, so a new instance has ten slots,
        ''' indexes 0 to 9, all Nothing. The setter keeps the caller's array reference rather than a
        ''' copy, and the getter hands out the live array, so element changes made through either
        ''' reference show up here. A replacement array may have any length.
        ''' </summary>
        Public Property Contacts As String()
            Get
                Return Me._contacts
            End Get
            Set(ByVal value As String())
                Me._contacts = value
            End Set
        End Property
        ''' <summary>
        ''' サービス会社ID
        ''' </summary>
        ''' <remarks></remarks>
        Private _serviceCompanyID As String = String.Empty
        ''' <summary>
        ''' Plain string, empty by default.
        ''' </summary>
        Public Property ServiceCompanyID As String
            Get
                Return Me._serviceCompanyID
            End Get
            Set(ByVal value As String)
                Me._serviceCompanyID = value
            End Set
        End Property
        ''' <summary>
        ''' センタサーバIPアドレス
        ''' </summary>
        ''' <remarks></remarks>
        Private _centerServerIpAddress As String = String.Empty
        ''' <summary>
        ''' Stored as text. Nothing here parses it or checks it as an IP address, so any string,
        ''' including an empty one, is accepted.
        ''' </summary>
        Public Property CenterServerIpAddress As String
            Get
                Return Me._centerServerIpAddress
            End Get
            Set(ByVal value As String)
                Me._centerServerIpAddress = value
            End Set
        End Property

        ''' <summary>
        ''' 電力配分用K値
        ''' </summary>
        ''' <remarks>電力配分の種類、機種によってK値が異なる。</remarks>
        Public ReadOnly Property WattsConversion As Double
            Get
                ' Computed on every read from DivideType and never stored, so it follows changes
                ' to DivideType at once. Because it is read-only, XmlSerializer does not write it
                ' and Clone has nothing to copy.
                Dim result As Double
                ' Only NotIncludingHeater gives 1.0. Every other DivideType value, including the
                ' default ProportionalPower, falls to the Else branch and gives 0.75. Example: a
                ' new instance returns 0.75, and after DivideType is set to NotIncludingHeater it
                ' returns 1.0.
                If DivideType = DivideTypes.NotIncludingHeater Then
                    result = 1.0
                Else
                    result = 0.75
                End If
                Return result
            End Get
        End Property

        ''' <summary>
        ''' 建造物種類
        ''' </summary>
        ''' <remarks></remarks>
        Private _building As BuildingTypes = BuildingTypes.NewConstruction
        ''' <summary>
        ''' Defaults to NewConstruction. The project information strings that follow are plain
        ''' pass-through properties that start empty.
        ''' </summary>
        Public Property Building As BuildingTypes
            Get
                Return Me._building
            End Get
            Set(ByVal value As BuildingTypes)
                Me._building = value
            End Set
        End Property
        ''' <summary>
        ''' 物件No
        ''' </summary>
        ''' <remarks></remarks>
        Private _propertyNo As String = String.Empty
        Public Property PropertyNo As String
            Get
                Return Me._propertyNo
            End Get
            Set(ByVal value As String)
                Me._propertyNo = value
            End Set
        End Property
        ''' <summary>
        ''' 物件名称
        ''' </summary>
        ''' <remarks></remarks>
        Private _propertyName As String = String.Empty
        Public Property PropertyName As String
            Get
                Return Me._propertyName
            End Get
            Set(ByVal value As String)
                Me._propertyName = value
            End Set
        End Property
        ''' <summary>
        ''' お客様名
        ''' </summary>
        ''' <remarks></remarks>
        Private _customerName As String = String.Empty
        Public Property CustomerName As String
            Get
                Return Me._customerName
            End Get
            Set(ByVal value As String)
                Me._customerName = value
            End Set
        End Property
        ''' <summary>
        ''' 所管担当
        ''' </summary>
        ''' <remarks></remarks>
        Private _contactName As String = String.Empty
        Public Property ContactName As String
            Get
                Return Me._contactName
            End Get
            Set(ByVal value As String)
                Me._contactName = value
            End Set
        End Property
        ''' <summary>
        ''' 所在地
        ''' </summary>
        ''' <remarks></remarks>
        Private _address As String = String.Empty
        ''' <summary>
        ''' Uses a two-way newline conversion. The field keeps LF-only line breaks and the getter
        ''' restores the platform newline, so the field and the value a caller sees can differ by CR
        ''' characters.
        ''' </summary>
        Public Property Address As String
            Get
                ' The getter expands each stored LF to Environment.NewLine. On Windows, where
                ' NewLine is CR LF, stored text of A, LF, B is returned as A, CR LF, B. On
                ' platforms where NewLine is LF, the Replace changes nothing.
                Dim val As String = Me._address
                ' The IsNullOrEmpty guard returns Nothing or an empty string unchanged instead of
                ' calling Replace on Nothing, which would throw a NullReferenceException.
                If Not String.IsNullOrEmpty(val) Then
                    val = val.Replace(ControlChars.Lf, Environment.NewLine)
                End If
                Return val
            End Get
            Set(ByVal value As String)
                ' The setter stores the raw value first and then rewrites the field in place, so
                ' Nothing or an empty string ends up in the field as given.
                Me._address = value
                ' This is the reverse of the getter: each Environment.NewLine pair is collapsed to
                ' a single LF before storing. A lone CR not followed by LF is not part of that
                ' sequence and is left in the text.
                If Not String.IsNullOrEmpty(Me._address) Then
                    Me._address = Me._address.Replace(Environment.NewLine, ControlChars.Lf)
                End If
            End Set
        End Property
        ''' <summary>
        ''' 施工店名
        ''' </summary>
        ''' <remarks></remarks>
        Private _installerName As String = String.Empty
        ''' <summary>
        ''' Plain string, empty by default.
        ''' </summary>
        Public Property InstallerName As String
            Get
                Return Me._installerName
            End Get
            Set(ByVal value As String)
                Me._installerName = value
            End Set
        End Property
        ''' <summary>
        ''' 施工日
        ''' </summary>
        ''' <remarks></remarks>
        Private _installDate As DateTime = DateTime.Now
        ''' <summary>
        ''' Initialized from DateTime.Now when the instance is constructed, so an install date that
        ''' was never set holds that moment in local time, including the time of day.
        ''' </summary>
        Public Property InstallDate As DateTime
            Get
                Return Me._installDate
            End Get
            Set(ByVal value As DateTime)
                Me._installDate = value
            End Set
        End Property
        ''' <summary>
        ''' 試運転日
        ''' </summary>
        ''' <remarks></remarks>
        Private _commissioningDate As DateTime = DateTime.Now
        ''' <summary>
        ''' Same construction-time default as InstallDate. Clone replaces both with the source's
        ''' values, so a clone does not take its own creation time.
        ''' </summary>
        Public Property CommissioningDate As DateTime
            Get
                Return Me._commissioningDate
            End Get
            Set(ByVal value As DateTime)
                Me._commissioningDate = value
            End Set
        End Property
        ''' <summary>
        ''' ご担当者様
        ''' </summary>
        ''' <remarks></remarks>
        Private _personInCharge As String = String.Empty
        ''' <summary>
        ''' Plain string, empty by default.
        ''' </summary>
        Public Property PersonInCharge As String
            Get
                Return Me._personInCharge
            End Get
            Set(ByVal value As String)
                Me._personInCharge = value
            End Set
        End Property
        ''' <summary>
        ''' 備考
        ''' </summary>
        ''' <remarks></remarks>
        Private _comments As String = String.Empty
        ''' <summary>
        ''' Uses the same LF storage and Environment.NewLine expansion as Address, with the same
        ''' guard so that Nothing and empty text pass through untouched.
        ''' </summary>
        Public Property Comments As String
            Get
                Dim val As String = Me._comments
                If Not String.IsNullOrEmpty(val) Then
                    val = val.Replace(ControlChars.Lf, Environment.NewLine)
                End If
                Return val
            End Get
            Set(ByVal value As String)
                Me._comments = value
                If Not String.IsNullOrEmpty(Me._comments) Then
                    Me._comments = Me._comments.Replace(Environment.NewLine, ControlChars.Lf)
                End If
            End Set
        End Property
        ''' <summary>
        ''' ＶＥＲＳＩＯＮ
        ''' </summary>
        ''' <remarks></remarks>
        Private _version As String = "1"
        ''' <summary>
        ''' Starts as the string 1 and is kept as text. This class never parses, compares or
        ''' increments it.
        ''' </summary>
        Public Property Version As String
            Get
                Return Me._version
            End Get
            Set(ByVal value As String)
                Me._version = value
            End Set
        End Property
        ''' <summary>
        ''' システム選択
        ''' </summary>
        ''' <remarks></remarks>
        Private _systemSelection As SystemSelection = Midarel.SystemSelection.None
        ''' <summary>
        ''' The initializer qualifies the enum with the Midarel namespace because, inside this
        ''' class, the bare name SystemSelection resolves to this property. DecimalSeparator is
        ''' qualified for the same reason.
        ''' </summary>
        Public Property SystemSelection As SystemSelection
            Get
                Return Me._systemSelection
            End Get
            Set(ByVal value As SystemSelection)
                Me._systemSelection = value
            End Set
        End Property
        ''' <summary>
        ''' 冷房設定温度
        ''' </summary>
        ''' <remarks></remarks>
        Private _coolingTemperature As Decimal?
        ''' <summary>
        ''' Nullable Decimal with no initializer, so a new instance has no cooling setpoint. Nothing
        ''' means unset and is distinct from 0.
        ''' </summary>
        Public Property CoolingTemperature As Decimal?
            Get
                Return Me._coolingTemperature
            End Get
            Set(ByVal value As Decimal?)
                Me._coolingTemperature = value
            End Set
        End Property

        ''' <summary>
        ''' 暖房設定温度
        ''' </summary>
        ''' <remarks></remarks>
        Private _heatingTemperature As Decimal?
        ''' <summary>
        ''' Same as CoolingTemperature: unset until assigned. No ordering between the cooling and
        ''' heating values is enforced here.
        ''' </summary>
        Public Property HeatingTemperature As Decimal?
            Get
                Return Me._heatingTemperature
            End Get
            Set(ByVal value As Decimal?)
                Me._heatingTemperature = value
            End Set
        End Property

        ''' <summary>
        ''' 共通長さ：流入口～分岐部
        ''' </summary>
        ''' <remarks></remarks>
        Private _commonPipeToBranch As New PipeLengthEntity
        ''' <summary>
        ''' EditorBrowsable Never hides this from IntelliSense only. The property stays public,
        ''' settable and visible to XmlSerializer. The field is built with New, so it is non-Nothing
        ''' unless a caller assigns Nothing, and Clone depends on that because it calls Clone on it.
        ''' </summary>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Property CommonPipeToBranch As PipeLengthEntity
            Get
                Return Me._commonPipeToBranch
            End Get
            Set(value As PipeLengthEntity)
                Me._commonPipeToBranch = value
            End Set
        End Property

        ''' <summary>
        ''' 流入口と各室内機間の高低差スペック値(m)
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private _commonHeightBetweenIndoor As Double
        ''' <summary>
        ''' A Double starting at 0.0 and, like CommonPipeToBranch, hidden from IntelliSense while
        ''' remaining public and serializable.
        ''' </summary>
        <DefaultValue(0)>
        <EditorBrowsable(EditorBrowsableState.Never)>
        Public Property CommonHeightBetweenIndoor As Double
            Get
                Return Me._commonHeightBetweenIndoor
            End Get
            Set(value As Double)
                Me._commonHeightBetweenIndoor = value
            End Set
        End Property

        ''' <summary>
        ''' 月次検針日
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <XmlArray("MonthlyMeterReadings")>
        <XmlArrayItem("MeterReading", GetType(MonthlyMeterReadingEntity))>
        Public Property MonthlyMeterReadings As MonthlyMeterReadingCollection = New MonthlyMeterReadingCollection

        ''' <summary>
        ''' NotAllowed by default; the DefaultValue attribute affects only whether XmlSerializer
        ''' writes the element.
        ''' </summary>
        <DefaultValue(0)>
        Public Property AllowedRefrigerantLeakage As Permissions = Permissions.NotAllowed

        ''' <summary>コントローラー識別番号</summary>
        Public Property CentralID As CentralIDType = CentralIDType.All

        ''' <summary>デバイスオブジェクト名設定</summary>
        <DefaultValue("")>
        Public Property DeviceObjectNameSetting As String = String.Empty

        ''' <summary>ピークカット条件</summary>
        Public Property PowerPeakcutCondition As PeakcutConditionType = PeakcutConditionType.Calendar

        ''' <summary>TR配線時ピーク値測定方法</summary>
        Public Property PowerPeakcutMeasurement As PowerMeasurementType = PowerMeasurementType.None

        ''' <summary>マルチテナントのユニット課金計算対象</summary>
        Public Property CalcTargetMultiTenantSetting As MultiTenantUnitChargeType = MultiTenantUnitChargeType.None

        ''' <summary>プロヒビットリクエスト</summary>
        Public Property ProhibitRequest As ProhibitRequestTypes = ProhibitRequestTypes.NotAllowed

        ''' <summary>Who-Has サービス</summary>
        Public Property WhohasService As WhohasService = WhohasService.NotAllowed

        ''' <summary>設定画面の系統連動デフロスト表示</summary>
        Public Property DisplayOfSettingGridConnectedDefrost As Visibility = Visibility.NotDisplay

        ''' <summary>デュアルセットポイント設定</summary>
        Public Property AllowedDualSetPointSetting As Permissions = Permissions.NotAllowed

        ''' <summary>Reliability プロパティ</summary>
        Public Property AllowedReliabilityProperty As Permissions = Permissions.NotAllowed

        ''' <summary>エネルギー使用料金表示</summary>
        Public Property EnergymonitorUnitgraphExtendDisplaySetting As ViewSetting = ViewSetting.NotDisplay

        ''' <summary>推定期間EER/推定期間COPの表示の有無</summary>
        Public Property EstimatedEerCopDisplayScopeSetting As DisplayScope = DisplayScope.NotDisplay

        ''' <summary>
        ''' Typed entry point for callers that hold a SystemSetting. The DirectCast cannot fail,
        ''' because CloneableClone always builds its result with New SystemSetting.
        ''' </summary>
        Public Function Clone() As SystemSetting
            Return DirectCast(Me.CloneableClone(), SystemSetting)
        End Function

        ''' <summary>
        ''' Protected, but it implements ICloneable.Clone, so it can still be reached through an
        ''' ICloneable reference. It builds a fresh instance and copies every property into it
        ''' through the public setters.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' New runs every field and auto-property initializer first, so the new instance
            ' briefly holds defaults, including DateTime.Now dates, a fresh ten-slot Contacts
            ' array, a new PipeLengthEntity and a new meter reading collection, until the
            ' assignments below overwrite them.
            Dim newSetting As New SystemSetting
            With newSetting
                ' Values are read from backing fields where they exist and from auto-properties
                ' otherwise, but always written through the public setters, so setter logic such
                ' as the newline handling of Address and Comments also runs on the copy.
                .BuildingName = Me._buildingName
                .SystemName = Me._systemName
                .ControllerID = Me._controllerID
                .IntegrationServer = Me._integrationServer
                .GatewayCount = Me._gatewayCount
                .LocalServerCount = Me._localServerCount
                .RemoteWatchServerCount = Me._remoteWatchServerCount
                .IndoorUnitCount = Me._indoorUnitCount
                ' Copies the source's full DateTime, so the clone keeps the source's date part
                ' rather than the date produced by its own initializer.
                .DailyReport = Me._dailyReport
                .MonthlyReport = Me._monthlyReport
                .LinkageLockCentralizedControl = Me._linkageLockCentralizedControl
                .DateTimeFormat = Me._dateTimeFormat
                .FirstDayOfWeek = Me._firstDayOfWeek
                ' Auto-properties with DefaultValue attributes are copied like the rest; the
                ' attributes play no part in cloning.
                .SimpleSettingMode = Me.SimpleSettingMode
                .TouchController128GroupSetting = Me.TouchController128GroupSetting
                .EnergyMonitoring = Me._energyMonitoring
                .DivideType = Me._divideType
                .ReportByBill = Me._reportByBill
                .FilterSignView = Me._filterSignView
                .DisplayLanguage = Me.DisplayLanguage
                .CodeFileLanguage = Me._codeFileLanguage
                .TemperatureInterval = Me._temperatureInterval
                .TemperatureUnit = Me._temperatureUnit
                ' The graph limits are copied as they are; nothing here checks that the minimum is
                ' below the maximum.
                .TemperatureGraphDisplayMinimum = Me.TemperatureGraphDisplayMinimum
                .TemperatureGraphDisplayMaximum = Me.TemperatureGraphDisplayMaximum
                .ProcessFireAlarm = Me.ProcessFireAlarm
                .ProcessPowerOutage = Me.ProcessPowerOutage
                .ProcessPrivatePowerGeneration = Me.ProcessPrivatePowerGeneration
                .ProcessSecurity = Me.ProcessSecurity
                .ProcessGeneral = Me.ProcessGeneral
                .ProcessDemand = Me.ProcessDemand
                .ReturnMethodFireAlarm = Me.ReturnMethodFireAlarm
                .ReturnMethodPowerOutage = Me.ReturnMethodPowerOutage
                .PriorityArrayDetect = Me.PriorityArrayDetect
                .EventPriority = Me.EventPriority
                .TogetherSmartManager = Me.TogetherSmartManager
                .TogetherTouchController = Me.TogetherTouchController
                .TogetherRemoteMonitoring = Me.TogetherRemoteMonitoring
                .TogetherRemoteMonitoringType = Me.TogetherRemoteMonitoringType
                .AllowedSchedule = Me.AllowedSchedule
                .AllowedCalendar = Me.AllowedCalendar
                .AllowedTrendLogReadRange = Me.AllowedTrendLogReadRange
                .AllowedAccumulator = Me.AllowedAccumulator
                .AllowedSubscribeCOV = Me.AllowedSubscribeCOV
                .AllowedCommandFailuerNotice = Me.AllowedCommandFailuerNotice
                .DefaultPresentValue = Me.DefaultPresentValue
                .CorrectSummerTime = Me.CorrectSummerTime
                .AllowedSummerTime = Me.AllowedSummerTime
                .AssignAllFlapInGroup = Me.AssignAllFlapInGroup
                .MemoryRefresh = Me.MemoryRefresh
                ' WebRebootTime has no initializer, so an instance where it was never set holds
                ' the DateTime default value, and that value is copied as is.
                .WebRebootTime = Me.WebRebootTime
                .SwitchStartMode = Me.SwitchStartMode
                .SwitchCentralAddress = Me.SwitchCentralAddress
                .SwitchCommandIndoorConnection = Me.SwitchCommandIndoorConnection
                .AllowedOutputAlertHistory = Me.AllowedOutputAlertHistory
                .EnabledWindVelocity5Speed = Me.EnabledWindVelocity5Speed
                .DetailSettingMode = Me.DetailSettingMode
                .ConnectionSiteRegion = Me.ConnectionSiteRegion
                .UsageCloud = Me.UsageCloud
                .AllowedDualSetPointSchedule = Me.AllowedDualSetPointSchedule
                .DecimalSeparator = Me.DecimalSeparator
                .AllowedMiddleEastESMA = Me.AllowedMiddleEastESMA
                .LocalID = Me.LocalID
                ' Allocates an array of the same length as the source, with upper bound Length
                ' minus 1, so a zero-length source gives a zero-length copy. Reading Length
                ' requires the source array not to be Nothing.
                Dim copiedContacts((Me._contacts.Length) - 1) As String
                ' The element-by-element copy gives the clone its own array, so replacing a slot
                ' in one instance's Contacts does not affect the other. The strings themselves are
                ' immutable, so sharing them lets no change pass between the two instances.
                For i As Integer = 0 To Me._contacts.Length - 1
                    copiedContacts(i) = Me._contacts(i)
                Next i
                ' Goes through the setter, which stores this new array reference as the clone's
                ' backing array.
                .Contacts = copiedContacts
                .ServiceCompanyID = Me._serviceCompanyID
                .CenterServerIpAddress = Me._centerServerIpAddress
                .Building = Me._building
                .PropertyNo = Me._propertyNo
                .PropertyName = Me._propertyName
                .CustomerName = Me._customerName
                .ContactName = Me._contactName
                ' Passes the stored LF form through the Address setter. Text the setter has
                ' already collapsed normally contains no NewLine pairs, so in the usual case it is
                ' stored unchanged.
                .Address = Me._address
                .InstallerName = Me._installerName
                .InstallDate = Me._installDate
                .CommissioningDate = Me._commissioningDate
                .PersonInCharge = Me._personInCharge
                ' Same round trip as Address: LF-only stored text goes in through the Comments
                ' setter and normally comes out unchanged.
                .Comments = Me._comments
                .Version = Me._version
                .SystemSelection = Me._systemSelection
                ' Assigning a Nullable Decimal keeps its state, so an unset cooling or heating
                ' setpoint stays unset in the clone.
                .CoolingTemperature = Me._coolingTemperature
                .HeatingTemperature = Me._heatingTemperature
                ' Passes the clone whatever PipeLengthEntity's own Clone returns instead of the
                ' source's reference. This needs the field to be non-Nothing, or the call throws.
                .CommonPipeToBranch = Me._commonPipeToBranch.Clone()
                .CommonHeightBetweenIndoor = Me._commonHeightBetweenIndoor
                ' Same approach for the meter reading collection: its own Clone supplies the value
                ' and the source reference is not assigned. The collection must not be Nothing
                ' here.
                .MonthlyMeterReadings = Me.MonthlyMeterReadings.Clone()
                .AllowedRefrigerantLeakage = Me.AllowedRefrigerantLeakage
                ' The properties from ControllerNo onward are copied after the project information
                ' fields. The order does not matter, because no setter in this class reads another
                ' property.
                .ControllerNo = Me.ControllerNo
                .ControllerBuiltInIO = Me.ControllerBuiltInIO
                .IOKitCount = Me.IOKitCount
                .ScheduleOperationCentralizedControl = Me.ScheduleOperationCentralizedControl
                .ScheduleSettingUnit = Me.ScheduleSettingUnit
                .PulseConstants = Me.PulseConstants
                .WholeBuildingDisplayMode = Me.WholeBuildingDisplayMode
                .NumberOfBlockDisplayButtons = Me.NumberOfBlockDisplayButtons
                .NumberOfTenantDisplayButtons = Me.NumberOfTenantDisplayButtons
                .NumberOfAreaDisplayButtons = Me.NumberOfAreaDisplayButtons
                .NumberOfRCGroupIndoorDisplayButtons = Me.NumberOfRCGroupIndoorDisplayButtons
                .BackLightSaveCount = Me.BackLightSaveCount
                .SignalLogic = Me.SignalLogic
                .CentralID = Me.CentralID
                .DeviceObjectNameSetting = Me.DeviceObjectNameSetting
                .PowerPeakcutCondition = Me.PowerPeakcutCondition
                .PowerPeakcutMeasurement = Me.PowerPeakcutMeasurement
                .CalcTargetMultiTenantSetting = Me.CalcTargetMultiTenantSetting
                .ProhibitRequest = Me.ProhibitRequest
                .WhohasService = Me.WhohasService
                .DisplayOfSettingGridConnectedDefrost = Me.DisplayOfSettingGridConnectedDefrost
                .AllowedDualSetPointSetting = Me.AllowedDualSetPointSetting
                .AllowedReliabilityProperty = Me.AllowedReliabilityProperty
                .EnergymonitorUnitgraphExtendDisplaySetting = Me.EnergymonitorUnitgraphExtendDisplaySetting
                .EstimatedEerCopDisplayScopeSetting = Me.EstimatedEerCopDisplayScopeSetting
            End With
            ' Returned as Object to match ICloneable.Clone. The public Clone casts it back to
            ' SystemSetting.
            Return newSetting
        End Function
    End Class
End Namespace
