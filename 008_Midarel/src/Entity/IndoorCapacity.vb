' Holds one indoor-unit capacity entry: its number, product name, ratings, electrical data and
' shipping flags, mostly as plain XML-serialized properties. DevelopmentNo and SequenceNo are not
' stored. They are parsed lazily from Name with regular expressions and cached in nullable fields,
' and the Name setter clears both caches whenever the name changes. CapacityType, and the three
' Is*Model flags built on it, are derived from No through the base class. Clone copies every
' settable property this class declares. Equals and GetHashCode cover all of them except the TCC
' link kind and IsCapacityModel, and ordering uses No alone.
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Xml.Serialization


Namespace Entity
  ''' <summary>
  ''' 室内機馬力
  ''' </summary>
  ''' <remarks></remarks>
  Public Class IndoorCapacity
    Inherits AbstractCapacity
    Implements IProduct, ICloneable, IComparable, IComparable(Of IndoorCapacity), IEquatable(Of IndoorCapacity)
#Region " Constructors "
    ''' <summary>
    ''' Manufacturer starts as an empty string rather than Nothing, which matches its DefaultValue.
    ''' This lets GetHashCode call Manufacturer.GetHashCode on a fresh instance without a null
    ''' reference. The other two assignments repeat their field defaults.
    ''' </summary>
    Public Sub New()
      Me.OvercurrentProtection = 0.0
      Me.Priority = 0
      Me.Manufacturer = ""
    End Sub
#End Region

#Region " 機番 "
    ''' <summary>
    ''' Ordering, CapacityType and therefore IsStandardModel, IsUserModel and IsGeneralModel all
    ''' follow this value.
    ''' </summary>
    Dim _no As Integer = 0
    ''' <summary>
    ''' 機番
    ''' </summary>
    ''' <value>10進数の3桁</value>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Property No() As Integer
      Get
        Return _no
      End Get
      Set(ByVal value As Integer)
        _no = value
      End Set
    End Property

    ''' <summary>
    ''' Cache for DevelopmentNo. Nothing means it has not yet been parsed for the current Name. -1
    ''' is cached when the name does not match the pattern.
    ''' </summary>
    Dim _developmentNo As Integer?
    ''' <summary>
    ''' 開発順番
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property DevelopmentNo() As Integer
      Get
        ' A cached value is returned directly, so the regex runs at most once between changes of
        ' Name.
        If _developmentNo.HasValue Then
          Return _developmentNo.Value
        End If
        Dim expression As String
        ' FXZ101P(.---1)対策
        If Name.Contains("---") Then
          ' Matches any one character, then the literal three hyphens, then one digit, which is
          ' captured. For example, "AB1X---4" yields 4. A name that starts with the hyphens, or
          ' has no digit right after them, gives no match.
          expression = ".---(?<NO>\d)"
        Else
          ' The greedy .* pushes the match to the rightmost run of three digits and captures its
          ' last digit. For "AB1234C" it backtracks to .*="AB1" and "23", then captures 4. A name
          ' without three consecutive digits gives no match.
          expression = ".*\d{2}(?<NO>\d)"
        End If
        ' CultureInvariant makes the match behave the same under every thread culture.
        Dim regex As New Regex(expression, RegexOptions.Compiled Or RegexOptions.CultureInvariant)
        ' For the hyphen pattern this finds the first "---" that is followed by a digit. For the
        ' digit pattern, the greedy .* makes it the rightmost three-digit run.
        Dim match As Match = regex.Match(Name)
        If match.Success = True Then
          ' The capture is a single digit in both patterns, so NumberStyles.None, which allows no
          ' sign, spaces or separators, parses it directly.
          _developmentNo = Int32.Parse(match.Result("${NO}"), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture)
        Else
          ' -1 marks a name with no development number. It is cached like a real value, so the
          ' regex is not retried until Name changes.
          _developmentNo = -1
        End If
        Return _developmentNo.Value
      End Get
    End Property

    ''' <summary>
    ''' Cache for SequenceNo, cleared by the Name setter. -1 is cached both for names containing
    ''' three hyphens and for names that neither pattern matches.
    ''' </summary>
    Dim _sequenceNo As Integer?
    ''' <summary>
    ''' 順序番号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property SequenceNo() As Integer
      Get
        If _sequenceNo.HasValue Then
          Return _sequenceNo.Value
        ElseIf Name.Contains("---") Then
          ' Names with three hyphens never get a sequence number. The check runs before any regex,
          ' so the trailing hyphen-digit pattern below cannot pick up the digit that follows the
          ' hyphens.
          _sequenceNo = -1
          Return _sequenceNo.Value
        End If
        ' S-GSV0901-RR2(221) ※(221)はパラメータID
        ' 旧S-GSV4801-INU DTD332684-N003
        Dim expression As String = "-(?<NO>\d{1,})$"
        ' The first pattern needs a hyphen followed by one or more digits at the very end of the
        ' name. "AB-12" captures 12, while "AB-12X" fails because $ requires the digits to end the
        ' string.
        Dim regex As New Regex(expression, RegexOptions.Compiled Or RegexOptions.CultureInvariant)
        ' Reads the backing field directly; it holds the same value that Name returns.
        Dim match As Match = regex.Match(_name)
        ' ハイフン無しパターン
        If Not match.Success Then
          ' 例 CMB-P500FUYM-J
          expression = ".*\d{3}\w+(?<NO>\d{1,})"
          ' Fallback for names without a trailing hyphen-number: three digits, then word
          ' characters, then digits. The greedy \w+ leaves only one digit for the capture, so
          ' "AB500XY2" and "AB500XY12" both give 2. \w does not match a hyphen, so the match
          ' cannot span one.
          regex = New Regex(expression, RegexOptions.Compiled Or RegexOptions.CultureInvariant)
          match = regex.Match(_name)
        End If
        If match.Success = True Then
          ' NumberStyles.None accepts digits only. A captured run too long for Int32 makes Parse
          ' throw OverflowException.
          _sequenceNo = Int32.Parse(match.Result("${NO}"), Globalization.NumberStyles.None, Globalization.CultureInfo.InvariantCulture)
        Else
          ' Reached when both patterns fail; -1 is cached just like a parsed number.
          _sequenceNo = -1
        End If
        Return _sequenceNo.Value
      End Get
    End Property

    Dim _unitType As UnitTypes = UnitTypes.None
    ''' <summary>
    ''' 機種バイナリデータ
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Overloads Property UnitType() As UnitTypes
      Get
        Return _unitType
      End Get
      Set(ByVal value As UnitTypes)
        _unitType = value
      End Set
    End Property

    ''' <summary>
    ''' Recomputed on every read from No through the base class's GetCapacityType, so changing No
    ''' can change which Is*Model property is True.
    ''' </summary>
    ReadOnly Overrides Property CapacityType() As ModelCapacityType
      Get
        Return GetCapacityType(Me.No)
      End Get
    End Property

    ''' <summary>TCC link kind of the units of this capacity.</summary>
    <System.ComponentModel.DefaultValue(TccLinkDecisionType.Legacy)>
    Public Property TccLinkDecisionType() As TccLinkDecisionType = TccLinkDecisionType.Legacy

    ''' <summary>A capacity kept for capacity calculation only; model pickers leave it out.</summary>
    <System.ComponentModel.DefaultValue(False)>
    Public Property IsCapacityModel() As Boolean

#End Region

#Region " 製品名 "
    ''' <summary>
    ''' Assigning through Name, not to this field, is what clears the DevelopmentNo and SequenceNo
    ''' caches.
    ''' </summary>
    Private _name As String = String.Empty
    ''' <summary>
    ''' 製品名
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property Name() As String Implements IProduct.Name
      Get
        Return _name
      End Get
      Set(ByVal value As String)
        ' Only a real change clears the caches; assigning the same name again keeps the parsed
        ' numbers.
        If _name <> value Then
          _name = value
          ' Dirty Flag の設定
          _developmentNo = Nothing
          ' With both nullable caches reset to Nothing, the next read of DevelopmentNo or
          ' SequenceNo parses the new name.
          _sequenceNo = Nothing
        End If
      End Set
    End Property

#End Region

#Region " 室外機結合No "
    ''' <summary>
    ''' Links the entry to an outdoor unit number. 0, its DefaultValue, is omitted when serialized
    ''' to XML.
    ''' </summary>
    Dim _outdoorNo As Integer = 0
    ''' <summary>
    ''' 室外機結合No
    ''' </summary>
    ''' <value>室外機No</value>
    ''' <returns>機番が一致する室外機</returns>
    ''' <remarks>室内機の組合せに使用</remarks>
    <DefaultValue(0)>
    Public Property OutdoorNo() As Integer
      Get
        Return _outdoorNo
      End Get
      Set(value As Integer)
        _outdoorNo = value
      End Set
    End Property
#End Region

#Region " 組合せ型式 "
    ''' <summary>
    ''' Read-only list property: the XML serializer and callers fill this existing instance. Clone
    ''' copies its items into the clone's own list rather than sharing it.
    ''' </summary>
    Dim _combinedModel As New List(Of String)
    ''' <summary>
    ''' 組合せ型式
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <XmlArrayItem(GetType(String))> _
    Public ReadOnly Property CombinedModel() As List(Of String)
      Get
        Return _combinedModel
      End Get
    End Property
#End Region

#Region " 指定容量 "
    Dim _capacityRank As String = String.Empty
    ''' <summary>
    ''' 指定容量
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property CapacityRank() As String
      Get
        Return _capacityRank
      End Get
      Set(ByVal value As String)
        _capacityRank = value
      End Set
    End Property

    Private _horsePower As Double
    ''' <summary>
    ''' 容量(馬力)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property HorsePower() As Double
      Get
        Return _horsePower
      End Get
      Set(ByVal value As Double)
        _horsePower = value
      End Set
    End Property

    Dim _powerConsumption As Double
    ''' <summary>
    ''' 電力量(kw)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property PowerConsumption() As Double
      Get
        Return _powerConsumption
      End Get
      Set(ByVal value As Double)
        _powerConsumption = value
      End Set
    End Property

    Dim _fanMotorCapacity As Double
    ''' <summary>
    ''' ファンモータ容量(kw)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property FanMotorCapacity() As Double
      Get
        Return _fanMotorCapacity
      End Get
      Set(ByVal value As Double)
        _fanMotorCapacity = value
      End Set
    End Property

    Dim _heaterCapacity As Double
    ''' <summary>
    ''' ヒーター容量(kw)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property HeaterCapacity() As Double
      Get
        Return _heaterCapacity
      End Get
      Set(ByVal value As Double)
        _heaterCapacity = value
      End Set
    End Property

    Dim _heaterPowerConsumption As Double
    ''' <summary>
    ''' ヒーター電力量(kw)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property HeaterPowerConsumption() As Double
      Get
        Return _heaterPowerConsumption
      End Get
      Set(ByVal value As Double)
        _heaterPowerConsumption = value
      End Set
    End Property

    Dim _coolingCapacity As Double
    ''' <summary>
    ''' 冷房能力(kw)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property CoolingCapacity() As Double
      Get
        Return _coolingCapacity
      End Get
      Set(ByVal value As Double)
        _coolingCapacity = value
      End Set
    End Property

    Dim _sensibleCapacity As Double
    ''' <summary>
    ''' 冷房顕熱(kw)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property SensibleCapacity() As Double
      Get
        Return _sensibleCapacity
      End Get
      Set(ByVal value As Double)
        _sensibleCapacity = value
      End Set
    End Property

    Dim _heatingCapacity As Double
    ''' <summary>
    ''' 暖房能力(kw)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property HeatingCapacity() As Double
      Get
        Return _heatingCapacity
      End Get
      Set(ByVal value As Double)
        _heatingCapacity = value
      End Set
    End Property

    Dim _airFlowVolume As Integer
    ''' <summary>
    ''' 風量(m3/min)
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property AirFlowVolume() As Integer
      Get
        Return _airFlowVolume
      End Get
      Set(ByVal value As Integer)
        _airFlowVolume = value
      End Set
    End Property

    ''' <summary>
    ''' 管理対象機器台数(台)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ManagementNo() As Integer
      Get
        ' This initial value is always replaced, because Case Else covers every UnitType the first
        ' case does not.
        Dim returns As Integer = &HFFFF
        ' Masks UnitType down to the DI_SDI bits. The first case is taken only when all of those
        ' bits are set; any partial or empty overlap falls to Case Else.
        Select Case Me.UnitType And UnitTypes.DI_SDI
          Case UnitTypes.DI_SDI
            ' 複数 3976
            returns = &HF88
          Case Else
            ' 単数 3841
            returns = &HF01
        End Select
        Return returns
      End Get
    End Property

    Dim _image As String = String.Empty
    ''' <summary>
    ''' 機種写真
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property Image() As String
      Get
        Return _image
      End Get
      Set(ByVal value As String)
        _image = value
      End Set
    End Property

    Dim _metafile As String = String.Empty
    ''' <summary>
    ''' 図面
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property Metafile() As String
      Get
        Return _metafile
      End Get
      Set(ByVal value As String)
        _metafile = value
      End Set
    End Property
#End Region

#Region " 運転モード "
    ''' <summary>
    ''' Uses the same read-only list pattern as CombinedModel. Equals compares its items in order,
    ''' while GetHashCode uses only its count.
    ''' </summary>
    Dim _operationMode As New List(Of String)
    ''' <summary>
    ''' 運転モード
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <XmlArrayItem(GetType(String))> _
    Public ReadOnly Property OperationMode() As List(Of String)
      Get
        Return _operationMode
      End Get
    End Property

    Dim _maxTemperature As Double
    ''' <summary>
    ''' 最大BUS外気温度
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0.0)>
    Public Property MaxTemperature() As Double
      Get
        Return _maxTemperature
      End Get
      Set(ByVal value As Double)
        _maxTemperature = value
      End Set
    End Property

    Dim _minTemperature As Double
    ''' <summary>
    ''' 最小BUS外気温度
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0.0)>
    Public Property MinTemperature() As Double
      Get
        Return _minTemperature
      End Get
      Set(ByVal value As Double)
        _minTemperature = value
      End Set
    End Property
#End Region

#Region " カスタム区分 "
    Dim _customType As CustomTypes = CustomTypes.None
    ''' <summary>
    ''' カスタム区分
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0)>
    Public Property CustomType() As CustomTypes
      Get
        Return _customType
      End Get
      Set(ByVal value As CustomTypes)
        _customType = value
      End Set
    End Property

    Dim _customCombination As CustomCombinations = CustomCombinations.None
    ''' <summary>
    ''' カスタム組合せ
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0)>
    Public Property CustomCombination() As CustomCombinations
      Get
        Return _customCombination
      End Get
      Set(ByVal value As CustomCombinations)
        _customCombination = value
      End Set
    End Property
#End Region

#Region " 製造区分 "
    ''' <summary>
    ''' The field itself starts as Nothing, and the constructor sets it to an empty string. Equals
    ''' compares it with the shared String.Equals, which accepts Nothing on either side.
    ''' </summary>
    Dim _Manufacturer As String
    ''' <summary>
    ''' 製造区分
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue("")>
    Public Property Manufacturer() As String
      Get
        Return _Manufacturer
      End Get
      Set(value As String)
        _Manufacturer = value
      End Set
    End Property
#End Region

#Region " 電気設計用 "
    Dim _minimumCircuit As Double = 0.0
    ''' <summary>
    ''' 最小回路
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0.0)>
    Public Property MinimumCircuit() As Double
      Get
        Return _minimumCircuit
      End Get
      Set(ByVal value As Double)
        _minimumCircuit = value
      End Set
    End Property

    Dim _runningCurrent As Double = 0.0
    ''' <summary>
    ''' 運転電流
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0.0)>
    Public Property RunningCurrent() As Double
      Get
        Return _runningCurrent
      End Get
      Set(ByVal value As Double)
        _runningCurrent = value
      End Set
    End Property

    Dim _OvercurrentProtection As Double
    ''' <summary>
    ''' 過電流プロテクター
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0.0)>
    Public Property OvercurrentProtection() As Double
      Get
        Return _OvercurrentProtection
      End Get
      Set(value As Double)
        _OvercurrentProtection = value
      End Set
    End Property

    Dim _RefrigerantCompensation As Double
    ''' <summary>
    ''' 標準冷媒補給量
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0.0)>
    Public Property RefrigerantCompensation() As Double
      Get
        Return _RefrigerantCompensation
      End Get
      Set(value As Double)
        _RefrigerantCompensation = value
      End Set
    End Property

    ''' <summary>
    ''' Nullable, so Nothing is a third state besides True and False. Nullable equality counts two
    ''' Nothing values as equal.
    ''' </summary>
    Dim _IsConnectableToPmv As Nullable(Of Boolean)
    ''' <summary>
    ''' PMV対応区分
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property IsConnectableToPmv() As Nullable(Of Boolean)
      Get
        Return _IsConnectableToPmv
      End Get
      Set(value As Nullable(Of Boolean))
        _IsConnectableToPmv = value
      End Set
    End Property
#End Region

#Region " 出荷処理用 "
    ''' <summary>
    ''' 出荷リストにおけるソート
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(0)>
    Public Property Priority() As Integer
    ''' <summary>
    ''' 製造中止分別
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    <DefaultValue(False)>
    Public Property IsDiscontinued() As Boolean
#End Region

#Region " Location Functions "
    ''' <summary>
    ''' Each of the three Is*Model checks compares CapacityType, and so No, against one kind. At
    ''' most one of them is True for a given No.
    ''' </summary>
    ReadOnly Overrides Property IsStandardModel() As Boolean
      Get
        Return (Me.CapacityType = ModelCapacityType.Standard)
      End Get
    End Property

    ReadOnly Overrides Property IsUserModel() As Boolean
      Get
        Return (Me.CapacityType = ModelCapacityType.User)
      End Get
    End Property

    ReadOnly Overrides Property IsGeneralModel() As Boolean
      Get
        Return (Me.CapacityType = ModelCapacityType.General)
      End Get
    End Property

    ''' <summary>
    ''' Displaying or string-formatting an entry therefore shows its Name.
    ''' </summary>
    Public Overrides Function ToString() As String
      Return Me.Name
    End Function

    Public Overloads Function Clone() As IndoorCapacity
      ' DirectCast cannot fail here, since CloneableClone always returns a new IndoorCapacity.
      Return DirectCast(Me.CloneableClone, IndoorCapacity)
    End Function
    Private Overloads Function CloneableClone() As Object Implements ICloneable.Clone
      ' The new instance starts with empty DevelopmentNo and SequenceNo caches. They are parsed
      ' from the copied Name on first read.
      Dim clone As New IndoorCapacity()
      With clone
        .No = Me.No
        .TccLinkDecisionType = Me.TccLinkDecisionType
        .IsCapacityModel = Me.IsCapacityModel
        .UnitType = Me.UnitType
        .Name = Me.Name
        .OutdoorNo = Me.OutdoorNo
        ' Items go into the clone's own list, so later edits to either list do not affect the
        ' other. The strings themselves are immutable.
        For Each model As String In Me.CombinedModel
          .CombinedModel.Add(model)
        Next
        .CapacityRank = Me.CapacityRank
        .HorsePower = Me.HorsePower
        .PowerConsumption = Me.PowerConsumption
        .FanMotorCapacity = Me.FanMotorCapacity
        .HeaterCapacity = Me.HeaterCapacity
        .HeaterPowerConsumption = Me.HeaterPowerConsumption
        .CoolingCapacity = Me.CoolingCapacity
        .SensibleCapacity = Me.SensibleCapacity
        .HeatingCapacity = Me.HeatingCapacity
        .AirFlowVolume = Me.AirFlowVolume
        .Image = Me.Image
        .Metafile = Me.Metafile
        For Each mode As String In Me.OperationMode
          .OperationMode.Add(mode)
        Next
        .MaxTemperature = Me.MaxTemperature
        .MinTemperature = Me.MinTemperature
        .CustomType = Me.CustomType
        .CustomCombination = Me.CustomCombination
        .Manufacturer = Me.Manufacturer
        .MinimumCircuit = Me.MinimumCircuit
        .RunningCurrent = Me.RunningCurrent
        .OvercurrentProtection = Me.OvercurrentProtection
        .RefrigerantCompensation = Me.RefrigerantCompensation
        ' Copying the Nullable value keeps a Nothing state as Nothing in the clone.
        .IsConnectableToPmv = Me.IsConnectableToPmv
        .Priority = Me.Priority
        .IsDiscontinued = Me.IsDiscontinued
      End With
      Return clone
    End Function

    Public Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
      ' Nothing also fails the TypeOf test, so it raises ArgumentException rather than
      ' ArgumentNullException.
      If Not TypeOf obj Is IndoorCapacity Then
        Throw New ArgumentException("obj")
      End If
      Return Me.CompareTo(DirectCast(obj, IndoorCapacity))
    End Function
    Public Overloads Function CompareTo(ByVal other As IndoorCapacity) As Integer Implements IComparable(Of IndoorCapacity).CompareTo
      If other Is Nothing Then
        Throw New ArgumentNullException("other")
      End If
      ' Orders by No alone, so entries with equal No compare as 0 even when Equals is False.
      Return Me.No.CompareTo(other.No)
    End Function

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
      ' An argument of another type, or Nothing, returns False before the cast.
      If Not TypeOf obj Is IndoorCapacity Then
        Return False
      End If
      Return Equals(DirectCast(obj, IndoorCapacity))
    End Function
    ''' <summary>
    ''' Compares every property except TccLinkDecisionType and IsCapacityModel, so two entries
    ''' differing only in those count as equal.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As IndoorCapacity) As Boolean Implements System.IEquatable(Of IndoorCapacity).Equals
      If other Is Nothing Then
        Return False
      End If
      ' And, unlike AndAlso, evaluates every comparison. SequenceEqual makes the two list members
      ' equal only when they hold the same strings in the same order.
      Return ( _
        Me.No.Equals(other.No) And _
        Me.UnitType.Equals(other.UnitType) And _
        Me.Name.Equals(other.Name) And _
        Me.OutdoorNo.Equals(other.OutdoorNo) And _
        Me.CombinedModel.SequenceEqual(other.CombinedModel) And _
        Me.CapacityRank.Equals(other.CapacityRank) And _
        Me.HorsePower.Equals(other.HorsePower) And _
        Me.PowerConsumption.Equals(other.PowerConsumption) And _
        Me.FanMotorCapacity.Equals(other.FanMotorCapacity) And _
        Me.HeaterCapacity.Equals(other.HeaterCapacity) And _
        Me.HeaterPowerConsumption.Equals(other.HeaterPowerConsumption) And _
        Me.CoolingCapacity.Equals(other.CoolingCapacity) And _
        Me.SensibleCapacity.Equals(other.SensibleCapacity) And _
        Me.HeatingCapacity.Equals(other.HeatingCapacity) And _
        Me.AirFlowVolume.Equals(other.AirFlowVolume) And _
        Me.Image.Equals(other.Image) And _
        Me.Metafile.Equals(other.Metafile) And _
        Me.OperationMode.SequenceEqual(other.OperationMode) And _
        Me.MaxTemperature.Equals(other.MaxTemperature) And _
        Me.MinTemperature.Equals(other.MinTemperature) And _
        Me.CustomType.Equals(other.CustomType) And _
        Me.CustomCombination.Equals(other.CustomCombination) And _
        String.Equals(Me.Manufacturer, other.Manufacturer) And _
        Me.MinimumCircuit.Equals(other.MinimumCircuit) And _
        Me.RunningCurrent.Equals(other.RunningCurrent) And _
        Me.OvercurrentProtection.Equals(other.OvercurrentProtection) And _
        Me.RefrigerantCompensation.Equals(other.RefrigerantCompensation) And _
        Me.IsConnectableToPmv.Equals(other.IsConnectableToPmv) And _
        Me.Priority.Equals(other.Priority) And _
        Me.IsDiscontinued.Equals(other.IsDiscontinued) _
      )
    End Function

    ''' <summary>
    ''' XORs the hashes of the members that Equals compares, using only the Count of each list.
    ''' Equal entries therefore always hash alike, while lists of equal length but different
    ''' contents may collide.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
      Return ( _
        Me.No.GetHashCode Xor _
        Me.UnitType.GetHashCode Xor _
        Me.Name.GetHashCode Xor _
        Me.OutdoorNo.GetHashCode Xor _
        Me.CombinedModel.Count.GetHashCode Xor _
        Me.CapacityRank.GetHashCode Xor _
        Me.HorsePower.GetHashCode Xor _
        Me.PowerConsumption.GetHashCode Xor _
        Me.FanMotorCapacity.GetHashCode Xor _
        Me.HeaterCapacity.GetHashCode Xor _
        Me.HeaterPowerConsumption.GetHashCode Xor _
        Me.CoolingCapacity.GetHashCode Xor _
        Me.SensibleCapacity.GetHashCode Xor _
        Me.HeatingCapacity.GetHashCode Xor _
        Me.AirFlowVolume.GetHashCode Xor _
        Me.Image.GetHashCode Xor _
        Me.Metafile.GetHashCode Xor _
        Me.OperationMode.Count.GetHashCode Xor _
        Me.MaxTemperature.GetHashCode Xor _
        Me.MinTemperature.GetHashCode Xor _
        Me.CustomType.GetHashCode Xor _
        Me.CustomCombination.GetHashCode Xor _
        Me.Manufacturer.GetHashCode Xor _
        Me.MinimumCircuit.GetHashCode Xor _
        Me.RunningCurrent.GetHashCode Xor _
        Me.OvercurrentProtection.GetHashCode Xor _
        Me.RefrigerantCompensation.GetHashCode Xor _
        Me.IsConnectableToPmv.GetHashCode Xor _
        Me.Priority.GetHashCode Xor _
        Me.IsDiscontinued.GetHashCode _
      )
    End Function
    Public Overloads Shared Operator =(ByVal x As IndoorCapacity, ByVal y As IndoorCapacity) As Boolean
      ' ReferenceEquals checks for Nothing without re-entering this operator. Both Nothing is
      ' equal and one Nothing is not; otherwise Equals decides.
      If Object.ReferenceEquals(x, Nothing) Then Return Object.ReferenceEquals(y, Nothing)
      Return x.Equals(y)
    End Operator
    Public Overloads Shared Operator <>(ByVal x As IndoorCapacity, ByVal y As IndoorCapacity) As Boolean
      ' Defined as the negation of =, so the two operators always agree.
      Return Not (x = y)
    End Operator
#End Region

  End Class

End Namespace
