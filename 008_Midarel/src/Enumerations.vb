''' <summary>仕向地を表します。</summary>
Public Enum AllowedOutputTypes
    ''' <summary>日本仕様、または北米仕様の場合に出力が許可されます。</summary>
    Allowed = 0
    ''' <summary>日本仕様、または北米仕様の場合に出力を許可しません。</summary>
    NotAllowed = 1
End Enum

''' <summary>SYS設置場所を表します。</summary>
Public Enum BuildingTypes
    ''' <summary>新築を表します。</summary>
    NewConstruction = 0
    ''' <summary>既築を表します。</summary>
    Established = 1
    ''' <summary>機器の入れ替え時に必要な旧データを再利用する場合に表します。</summary>
    Replacement = 3
    ''' <summary>増設を表します。</summary>
    Expansion = 5
End Enum

''' <summary>データのバイト順を表します。</summary>
Public Enum ByteOrders
    ''' <summary>リトルエンディアン形式を表します。</summary>
    Intel = 0
    ''' <summary>ビックエンディアン形式を表します。</summary>
    Motorola = 1
End Enum

''' <summary>エネルギー量の単位を表します。</summary>
Public Enum CaloricUnits
    ''' <summary>キロワットを表します。</summary>
    Kwh = 0
    ''' <summary>英国熱量単位を表します。[Btuh]</summary>
    Btuh = 1
End Enum

''' <summary>能力値の単位を表します。</summary>
Public Enum CapacityUnits
    ''' <summary>ワットを表します。</summary>
    Kw = 0
    ''' <summary>英国熱量単位を表します。[Btu]</summary>
    Btu = 1
End Enum

''' <summary>セントラルコントローラー（SCまたはVRV-SC）のアドレス方式を表します。</summary>
Public Enum CentralAddressTypes
    ''' <summary>ユニットアドレス方式を表します。</summary>
    Unit = 0
    ''' <summary>セントラルコントローラーアドレスを表します。</summary>
    Central = 1
End Enum

''' <summary>
''' コントローラー識別番号（セントラルID）の方式を表します。The settings grid narrows the choices to
''' All, UniqueId and Sequence where prohibit requests are allowed.
''' </summary>
Public Enum CentralIDType
    ''' <summary>なし（全コントローラー共通）を表します。</summary>
    All = 0
    ''' <summary>SDCI の識別番号を表します。</summary>
    SDCI = 1
    ''' <summary>ユニークIDを表します。</summary>
    UniqueId = 2
    ''' <summary>シーケンス番号を表します。</summary>
    Sequence = 3
End Enum

''' <summary>集中制御（個別コントローラーからの機器制御）を行うかどうかを表します。</summary>
Public Enum CentralizedControlTypes
    ''' <summary>ブロック操作を禁止します。</summary>
    NotAllowed = 0
    ''' <summary>ブロック操作を許可します。</summary>
    Allowed = 1
    ''' <summary>機器制御ユニットによる制御を行います。</summary>
    Pattern2 = 2
    ''' <summary>スケジュールタイマーによる制御を行います。</summary>
    Pattern3 = 3
End Enum

''' <summary>機器種別を表します。</summary>
Public Enum ConnectUnitType
    ''' <summary>指定なしを表します。</summary>
    None = 0
    ''' <summary>内外機を表します。</summary>
    Outdoor = 1
    ''' <summary>01ERV制御I/F(Central1)を表します。</summary>
    ErvControlIF = 2
End Enum

''' <summary>カスタム制御入力タイプを表します。</summary>
Public Enum ControlInputTypes
    ''' <summary>リモコンインターフェースを表します。</summary>
    [Interface] = 0
    ''' <summary>制御リンク（LINK1/2）を表します。</summary>
    ControlLink = 1
End Enum

''' <summary>アナログまたはデジタル値を表します。</summary>
Public Enum ControlObjectTypes
    None = -1
    AI = 0
    AO = 1
    AV = 2
    BI = 3
    BO = 4
    BV = 5
    MI = 6
    MO = 7
    MV = 8
    DI = 9
End Enum

''' <summary>制御を行うオブジェクトを表します。</summary>
Public Enum ControlObjects
    ''' <summary>自動制御/手動制御指令を表します。<para>[BO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BO)> Maneuvering = 0
    ''' <summary>自動制御/手動制御指令状態を表します。<para>[BI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BI)> ManeuveringState = 1
    ''' <summary>異常を表します。<para>[BI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BI)> Alarm = 2
    ''' <summary>運転モード設置指令を表します。<para>[MO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MO)> Mode = 3
    ''' <summary>運転モード参照を表します。<para>[MI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MI)> ModeRefer = 4
    ''' <summary>風量指令を表します。<para>[MO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MO)> AirCapacity = 5
    ''' <summary>風量参照を表します。<para>[MI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MI)> AirCapacityRefer = 6
    ''' <summary>吹出方向指令を表します。<para>[MO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MO)> AirDirection = 7
    ''' <summary>吹出方向参照を表します。<para>[MI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MI)> AirDirectionRefer = 8
    ''' <summary>操作禁止指令を表します。<para>[MO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MO)> ProhibitedOperation = 9
    ''' <summary>操作禁止状態を表します。<para>[MI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MI)> ProhibitedOperationRefer = 10
    ''' <summary>フィルターサインリセット指令を表します。<para>[BO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BO)> FilterSignReset = 11
    ''' <summary>フィルターサインを表します。<para>[BI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BI)> FilterSign = 12
    ''' <summary>温度設定指令を表します。<para>[AO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.AO)> TemperatureSetting = 13
    ''' <summary>温度設定参照を表します。<para>[AI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.AI)> TemperatureSettingRefer = 14
    ''' <summary>空気温度を表します。<para>[AI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.AI)> AirTemperature = 15
    ''' <summary>通信異常[IO]を表します。<para>[BI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BI)> CommunicationErrorDIO = 16
    ''' <summary>夜間低騒音運転※機器制御ユニットを表します。<para>[BI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BI)> NightLowNoiseRefer = 17
    ''' <summary>通信異常[Object]を表します。<para>[BI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BI)> CommunicationErrorObject = 18
    ''' <summary>換気モード参照を表します。<para>[MI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MI)> VentilationModeRefer = 19
    ''' <summary>換気モード設定指令を表します。<para>[MO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MO)> VentilationMode = 20
    ''' <summary>換気量参照を表します。<para>[MI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MI)> VentilationCapacityRefer = 21
    ''' <summary>換気量設定指令を表します。<para>[MO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.MO)> VentilationCapacity = 22
    ''' <summary>換気運転参照を表します。<para>[BI]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BI)> VentilationOperationRefer = 23
    ''' <summary>換気運転指令を表します。<para>[BO]</para></summary>
    <VALRIVIA.Framework.Attribute.Value(ControlObjectTypes.BO)> VentilationOperation = 24
End Enum

''' <summary>オブジェクト優先順位を表します。</summary>
Public Enum ControlPriorityObjects
    ''' <summary>集中管理専用コントローラーAG-150Aによる制御を表します。
    ''' </summary>
    ''' <remarks></remarks>
    Control = 0
    ''' <summary>スケジュールタイマーによる制御を表します。
    ''' 拡張ユニットマニュアル参照。</summary>
    ''' <remarks></remarks>
    Scheduler = 1
    ''' <summary>火災報知器の信号を検知した場合に運転停止を行うかどうか。</summary>
    ''' <remarks></remarks>
    FireAlarm = 2
    ''' <summary>停電が発生した場合に備え、停止信号による運転停止を行うかどうか。</summary>
    ''' <remarks></remarks>
    PowerOutage = 3
    ''' <summary>自家発電に備え、停止信号による運転停止を行うかどうか。</summary>
    ''' <remarks></remarks>
    PrivatePowerGeneration = 4
    ''' <summary>ホテル用制御の場合、セキュリティードアカードを抜いた、
    ''' 状態変化を検知時に運転停止を行うかどうか。</summary>
    ''' <remarks></remarks>
    Security = 5
    ''' <summary>ホテル用制御の場合、警報を検知時に運転停止を行うかどうか。</summary>
    ''' <remarks></remarks>
    General = 6
    ''' <summary>デマンドの使用設定ける場合に選択します。</summary>
    ''' <remarks></remarks>
    Demand = 7
End Enum

''' <summary>コントローラー番号を表します。</summary>
Public Enum ControllerNoTypes
    ''' <summary>
    ''' Numbering starts at 1, so 0, the value an unassigned variable holds, is not a member and
    ''' ToString gives "0" for it; each named value equals its controller number, e.g. No3 is 3.
    ''' </summary>
    No1 = 1
    No2 = 2
    No3 = 3
    No4 = 4
    No5 = 5
End Enum

''' <summary>仕向地を表します。</summary>
Public Enum CountryTypes
    ''' <summary>
    ''' Other is 0, so an unset value reads as Other rather than Japan or NorthAmerica.
    ''' </summary>
    Other = 0
    Japan = 1
    NorthAmerica = 2
End Enum

''' <summary>COV通信を行う際の送信先IPを表します。</summary>
Public Enum CovSendAddressTypes
    ''' <summary>
    ''' None = -1 keeps "no destination" apart from SameSegmentBroadcast, which is 0 and therefore
    ''' the default; the four real choices run from 0 to 3.
    ''' </summary>
    None = -1
    SameSegmentBroadcast = 0
    GlobalBroadcast = 1
    SameSegmentUnicast = 2
    OtherSegmentUnicast = 3
End Enum

''' <summary>COV通信の送信を行う場合に選択します。</summary>
Public Enum CovTransmissionMethodTypes
    ''' <summary>
    ''' Because None is -1, an unset value (0) means NotUse, so code that must tell "not yet chosen"
    ''' apart has to assign None explicitly.
    ''' </summary>
    None = -1
    NotUse = 0
    Use = 1
End Enum

''' <summary>ホテル用制御の場合エリア複数設定が可能なøA組み合わせタイプを表します。</summary>
Public Enum CustomCombinations
    ''' <summary>
    ''' The non-zero values are distinct powers of two, so combinations fit in one value with Or and
    ''' can be tested with And, e.g. Single Or Twin = 3 and (3 And Twin) = 2. There is no Flags
    ''' attribute, so ToString of 3 gives "3", not member names.
    ''' </summary>
    None = 0
    [Single] = 1
    Twin = 2
    Triple = 4
    DoubleTwin = 8
End Enum

''' <summary>ホテル用制御を選択できる方式を表します。</summary>
Public Enum CustomTypes
    ''' <summary>
    ''' None is 0, so an unset value means neither DI nor SDI.
    ''' </summary>
    None = 0
    DI = 1
    SDI = 2
End Enum

''' <summary>日付時刻形式を表します。</summary>
Public Enum DateTimeFormats
    ''' <summary>
    ''' None = 0 carries no pattern. Going by the trailing comments, the nine patterns cross three
    ''' date orders with three time forms: (n - 1) Mod 3 picks the order (year, month or day first)
    ''' and (n - 1) \ 3 picks the time (seconds, HH:mm, H:mm). For example, Pattern8 gives 7 Mod 3 =
    ''' 1, month first, and 7 \ 3 = 2, H:mm.
    ''' </summary>
    None = 0
    Pattern1 = 1    'yyyy/MM/dd HH:mm:ss
    Pattern2 = 2    'MM/dd/yyyy HH:mm:ss
    Pattern3 = 3    'dd/MM/yyyy HH:mm:ss
    Pattern4 = 4    'yyyy/MM/dd HH:mm
    Pattern5 = 5    'MM/dd/yyyy HH:mm
    Pattern6 = 6    'dd/MM/yyyy HH:mm
    ''' <summary>
    ''' In .NET format strings H drops the leading zero that HH keeps, so 9:05 prints as "9:05" for
    ''' Pattern7 to 9 and as "09:05" for Pattern4 to 6; an unescaped "/" becomes the current
    ''' culture's date separator.
    ''' </summary>
    Pattern7 = 7    'yyyy/MM/dd H:mm
    Pattern8 = 8    'MM/dd/yyyy H:mm
    Pattern9 = 9    'dd/MM/yyyy H:mm
End Enum

''' <summary>データの小数点形式を表します。</summary>
Public Enum DecimalSeparator
    ''' <summary>ピリオド形式を表します。</summary>
    Period = 0
    ''' <summary>カンマ形式を表します。</summary>
    Comma = 1
End Enum

''' <summary>最大デマンド制御時のコンフォートタイプを表します。</summary>
Public Enum DemandControlComfortType
    ''' <summary>デマンド制御基本使用でユニットの制御を行う際の制御基準を表します。</summary>
    Normal = 0
    ''' <summary>ユーザー設定用制御でユニットに可変制御を行う際の制御基準となります。</summary>
    Comfort = 1
End Enum

''' <summary>最大デマンド制御時のカット出力レベルを表します。</summary>
Public Enum DemandControlCutOffLevel
    ''' <summary>
    ''' None is 0 and is the default; each level's value equals its level number.
    ''' </summary>
    None = 0
    Level1 = 1
    Level2 = 2
End Enum

''' <summary>最大デマンド制御時の電源供給制御タイプを表します。</summary>
Public Enum DemandControlPowerControlType
    ''' <summary>
    ''' None is 0 and is the default; the three real types run from 1 to 3.
    ''' </summary>
    None = 0
    ValidTime = 1
    ValidPower = 2
    ValidAlways = 3
End Enum

''' <summary>デバイスインスタンス番号の方式を表します。</summary>
Public Enum DeviceInstanceNumberTypes
    ''' <summary>
    ''' None = -1 lies outside the 0 to 2 range of the real choices, so an unset variable (0) reads
    ''' as Low1byte, not None.
    ''' </summary>
    None = -1
    Low1byte = 0
    Low2byte = 1
    UserSetting = 2
End Enum

''' <summary>推定期間EER/推定期間COPの表示の有無を表します。</summary>
Public Enum DisplayScope
    ''' <summary>表示しないを表します。</summary>
    NotDisplay = 0
    ''' <summary>表示するを表します。</summary>
    Display = 1
End Enum

''' <summary>口径の単位を表します。</summary>
Public Enum DiameterUnits
    ''' <summary>ミリメートル単位を表します。</summary>
    Millimeter = 0
    ''' <summary>インチ単位を表します。</summary>
    Inch = 1
End Enum

''' <summary>能力値の割り振りタイプを表します。</summary>
Public Enum DivideTypes
    ''' <summary>ヒータを含むかを表します。</summary>
    IncludingHeater = 0
    ''' <summary>室内機の能力値に比例します。</summary>
    ProportionalPower = 1
    ''' <summary>各室内機に均等に配分されます。</summary>
    Equality = 2
    ''' <summary>ヒータを含まないことを表します。</summary>
    NotIncludingHeater = 3
End Enum

''' <summary>DXFファイルの出力バージョンを表します。</summary>
Public Enum DxfFormats
    ''' <summary>デフォルトバージョンのDxfEntity配列制限を表します。</summary>
    DefaultLimit = 512
    ''' <summary>Version14のDxfEntity配列制限を表します。</summary>
    Version14 = 1024
End Enum

''' <summary>エネルギー監視タイプを表します。</summary>
Public Enum EnergyMonitorings
    ''' <summary>
    ''' Void is 0, so an unset value of this type means Void.
    ''' </summary>
    Void = 0
    ''' <summary>集中管理専用コントローラAG-150Aから収集する際に選択し、
    ''' 拡張ユニットから収集する際に選択します。
    ''' </summary>
    ''' <remarks></remarks>
    VoidWithCapacityDemand = 1
    ''' <summary>集中管理専用コントローラAG-150Aでの（積算運転時間の取得）
    ''' に監視を行います。</summary>
    ''' <remarks></remarks>
    VoidWithOperationHours = 2
End Enum

''' <summary>子機名称補正種別を表します。</summary>
Public Enum EquationTypes
    ''' <summary>自動LoNO補正を行わないことを表します。</summary>
    None = 0
    ''' <summary>
    ''' A1 to D5 run in blocks of five: a letter at position k (A = 0 to D = 3) with digit d has the
    ''' value 5 * k + d, e.g. C3 = 5 * 2 + 3 = 13 and D5 = 20. E, X, Y and Z continue from 21 to 24
    ''' with no digit.
    ''' </summary>
    A1 = 1
    A2 = 2
    A3 = 3
    A4 = 4
    A5 = 5
    B1 = 6
    B2 = 7
    B3 = 8
    B4 = 9
    B5 = 10
    C1 = 11
    C2 = 12
    C3 = 13
    C4 = 14
    C5 = 15
    D1 = 16
    D2 = 17
    D3 = 18
    D4 = 19
    D5 = 20
    E = 21
    X = 22
    Y = 23
    Z = 24
End Enum

''' <summary>各種変換処理の定義します。</summary>
Public Enum ExOperators
    ''' <summary>
    ''' Equal is the only member and is 0, so every unset value of this type is Equal.
    ''' </summary>
    Equal = 0
End Enum

''' <summary>
''' Each non-zero member is a distinct power of two and Flags is set, so operations combine with Or
''' and are tested with And, e.g. Zip Or Delete = 9, (9 And Delete) &lt;&gt; 0 is True, and ToString
''' of 9 gives "Zip, Delete". None cannot be tested with And, because x And None is always 0;
''' compare against None directly.
''' </summary>
<Flags()> Public Enum FileOperation
    ''' <summary>無処理を表します。</summary>
    None = 0
    ''' <summary>圧縮処理を行います。</summary>
    Zip = 1
    ''' <summary>展開処理を行います。</summary>
    UnZip = 2
    ''' <summary>コンバート処理を行います。</summary>
    Convert = 4
    ''' <summary>削除処理を行います。</summary>
    Delete = 8
    ''' <summary>チェック処理を行います。</summary>
    Check = 16
    ''' <summary>移動処理を行います。</summary>
    Move = 32
    ''' <summary>名前変更処理を行います。</summary>
    Rename = 64
    ''' <summary>設定ファイルとして扱います。</summary>
    Settings = 128
    ''' <summary>フィルタ処理を行います。</summary>
    Filter = 256
    ''' <summary>シリアル番号を付与します。</summary>
    SerialNumber = 512
    ''' <summary>出力フォルダへ出力します。</summary>
    OutputFolder = 1024
    ''' <summary>出力フォルダを作成して出力します。</summary>
    OutputCreateFolder = 2048
    ''' <summary>アップロード先に存在する場合のみ処理します。</summary>
    UploadExists = 4096
    ''' <summary>ダウンロード処理を行います。</summary>
    Download = 8192
    ''' <summary>トレースデータをバックアップします。</summary>
    BackupTraceData = 16384
End Enum

''' <summary>アイスドロントレンドデータの週集計開始曜日を表します。</summary>
Public Enum FirstDayOfWeeks
    ''' <summary>
    ''' These values differ from System.DayOfWeek, where Sunday is 0 and Monday is 1, so a direct
    ''' cast moves the day by one: Sunday here, value 1, becomes DayOfWeek.Monday.
    ''' </summary>
    None = 0
    Sunday = 1
    Monday = 2
End Enum

''' <summary>書式エリアが定義されているエリアを表します。</summary>
Public Enum FormatAreas
    ''' <summary>該当領域がないことを表します。</summary>
    None = 0
    ''' <summary>帳票ヘッダー領域を表します。</summary>
    Header = 1
    ''' <summary>型定義領域を表します。</summary>
    [Type] = 2
    ''' <summary>データ領域を表します。</summary>
    Body = 3
    ''' <summary>データレコード内の構成要素を表します。</summary>
    Field = 4
    ''' <summary>元データの書式要素定義を行います。</summary>
    Source = 5
    ''' <summary>帳票フッダー領域でです。</summary>
    Footer = 6
    ''' <summary>定義ファイルの項目領域を表します。</summary>
    Item = 7
    ''' <summary>定義ファイルの行書式領域を表します。</summary>
    Line = 8
    ''' <summary>定義ファイルの行項目領域を表します。</summary>
    LineItem = 9
    ''' <summary>定義ファイルの値領域を表します。</summary>
    Value = 10
End Enum

''' <summary>質量の単位を表します。</summary>
Public Enum GravityUnits
    ''' <summary>キログラム単位を表します。</summary>
    Kg = 0
    ''' <summary>ポンド単位を表します。</summary>
    Lbs = 1
End Enum

''' <summary>マルチグループ制御の種別を表します。</summary>
Public Enum GroupSettingType
    ''' <summary>先頭親機のグループ接続方式を表します。</summary>
    Header = 0
    ''' <summary>2番目以降の親機のグループ接続方式を表します。</summary>
    Follower = 1
End Enum

''' <summary>入力機能を表します。</summary>
Public Enum IFFunctions
    ''' <summary>該当機能がないことを表します。</summary>
    None = 0
    ''' <summary>
    ''' The four real functions run from 1 to 4 after None = 0.
    ''' </summary>
    Pulse = 1
    ControllerIO = 2
    DigitalIO = 3
    IOKit = 4
End Enum

''' <summary>
''' The values run without gaps from 0 to 26, with None at 0. Several names also occur in
''' ControlPriorityObjects with other numbers, e.g. FireAlarm is 1 here but 2 there and Demand is 5
''' here but 7 there, so a cast between the two enums lands on a different name.
''' </summary>
Public Enum IOFunctions
    None = 0
    FireAlarm = 1
    DoorLock = 2
    FaultSignal = 3
    PowerMeter = 4
    Demand = 5
    ExternalDevice = 6
    PowerOutage = 7
    Security = 8
    PrivatePowerGeneration = 9
    General = 10
    DemandControlWarning = 11
    DemandControlCaution = 12
    DemandControlCutOff = 13
    DemandControlLimit = 14
    PowerMeterForTrade = 15
    SynchronizingPulse = 16
    Stoppage = 17
    Operation = 18
    DeviceOperationMonitoring = 19
    DeviceAlarmMonitoring = 20
    UnitAlarmOutput = 21
    OperationOutput = 22
    SystemAlarmOutput = 23
    RefrigerantLeakageOutput = 24
    DeviceOperationOutput = 25
    DeviceProhibitedHandOutput = 26
End Enum

''' <summary>
''' Each value equals the number in its name; 0, the default of the type, matches neither member.
''' </summary>
Public Enum IOKitChannelCountTypes
    IOKit1 = 1
    IOKit2 = 2
End Enum

''' <summary>子機コマンドタイプを表します。</summary>
Public Enum IndoorConnectionCommandTypes
    ''' <summary>移設が速い再生性能を有する制御コマンドを表します。</summary>
    Command81 = 0
    ''' <summary>
    ''' The values are 0 and 1, not 81 and 82, so a cast does not give the number in the name; an
    ''' unset value means Command81.
    ''' </summary>
    Command82 = 1
End Enum

''' <summary>子機台数入力タイプを表します。</summary>
Public Enum IndoorCountTypes
    ''' <summary>室内機の接続台数を入力してください。</summary>
    None = -1
    ''' <summary>室内機の接続台数を入力してください。</summary>
    Both = 0
    ''' <summary>（子機自動台数登録の）接続台数を入力してください。</summary>
    ParentOnly = 1
End Enum

''' <summary>室内機選択モードを表します。</summary>
Public Enum IndoorSelectionMode
    ''' <summary>通常の室内機選択モードです。</summary>
    Normal = 0
    ''' <summary>空調設定モード-FA取り込み換気設定モード変更「75kg/h」</summary>
    FAIntake = 1
    ''' <summary>0〜10Vの入力電圧を変標電の吹出口の目標露に置き換え設定します。</summary>
    DxIF0to10 = 2
End Enum

''' <summary>長さの単位を表します。</summary>
Public Enum LengthUnits
    ''' <summary>メートル単位を表します。</summary>
    Meter = 0
    ''' <summary>フィート単位を表します。</summary>
    Feet = 1
End Enum
