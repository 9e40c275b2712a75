' Holds the settings of one outdoor unit in memory: connection numbers, model and capacity
' numbers, drawing coordinates, pipe lengths, height differences, pipe dimension collections and
' several nested setting objects, laid out for XmlSerializer through the Xml and DefaultValue
' attributes. The default constructor, or field initializers, create every nested object and list,
' and the copy paths rely on that, since they call CopyFrom or Clone on those objects without
' checking for Nothing. The second constructor starts from the default one, then fills the
' connection and model fields from an indoor unit and its capacity data. CopyFrom overwrites an
' existing instance from another one, while Clone builds a separate instance. CompareTo orders
' units by No, and the shared comparer orders them by WiringSystem.
Imports System.Xml.Serialization

Namespace Entity
''' <summary>
''' 室外ユニット設定情報・メモリイメージ
''' </summary>
''' <remarks></remarks>
Public Class OutdoorSetting
    Implements ICloneable
    Implements IComparable

    '室外ユニット数
    Private _no As Integer = 1
    '接続サーバー
    Private _server As Integer = 0
    'インターフェースNo/回線(DI)
    Private _interfaceNo As Integer = 0
    '接続ライン(SDI)
    Private _lineAddress As Integer = 0
    'ユニット機種
    Private _unitType As UnitTypes = UnitTypes.None
    '外気処理室外No
    Private _capacityNo As Integer = 0
    '型式No
    Private _modelName As String = String.Empty
    '型式
    Private _combinedModel As String = String.Empty
    '区分No
    Private _modelNo As Integer = 0
    '名前
    Private _unitName As String = String.Empty
    '室外機チャンネル
    Private _powerMeterChannel As Integer = 0
    'ファイル書込み
    Private _fileWrite As Permissions = Permissions.Allowed
    'ローカル入力No
    Private _localSerialNo As Integer = 0
    '親機ID
    Private _parentID As Integer = 0
    '内機入力No
    Private _indoorSerialNo As Integer = 0
    '需要アラーム設定
    Private _demandAlarmSetting As DemandAlarmCollection
    'ユニット容量自動設定ON/OFF
    Private _capacityAuto As Boolean = True
    '優先指定
    Private _prioritySet As Boolean = False
    '描画用キー
    Private _drawKey As String = String.Empty
    '描画用親キー
    Private _drawParentKey As String = String.Empty
    '描画座標コラム
    Private _column As Integer = 0
    '描画座標行
    Private _row As Integer = 0
    '描画座標インデックス
    Private _childIndex As Integer = 0
    '描画室外機番号
    Private _drawOutdoorUnitNo As Integer = 0
    '配管系統No
    Private _branch As Integer = 1
    '冷媒種類
    Private _refrigerantNo As String = String.Empty
    'パイピングウィザード：吸込指定率
    Private _maxSelectionRate As Integer = 0
    '温水同時有り無し
    Dim _HotWaterSimultaneity As Boolean
    'パイピングウィザード：配線仕様
    Private _wiringSystem As String = String.Empty
    'パイピングウィザード：電源相
    Private _powerSupply As Integer = 0
    '主配管実長
    Private _actualPipeLength As Double = 0D
    '主配管相当長
    Private _equivalentPipeLength As Double = 0D
    'T字形式配管情報
    Private _tShapePipeLength As PipeLengthEntity() = {New PipeLengthEntity, New PipeLengthEntity}
    '室外間配管情報
    Private _outdoorPipeLength As PipeLengthEntity() = {New PipeLengthEntity, New PipeLengthEntity, New PipeLengthEntity, New PipeLengthEntity}
    '高低差
    Private _hightDifference As Double() = New Double(2) {}
    '接続内機情報
    Private _connectedIndoor As New List(Of Integer)
    'ガス管寸法
    Private _gasPipe As New DimensionCollection
    '液管寸法
    Private _liquidPipe As New DimensionCollection
    '主ガス管寸法
    Private _dischargePipe As New DimensionCollection
    '電流情報
    Private _electricCurrent As New ElectricCurrent
    '機器NoList
    Private _objectSerialNoList As New List(Of Integer)
    ''' <summary>
    ''' Has no initializer; the default constructor assigns a new instance. CopyFrom and
    ''' CloneableClone call CopyFrom or Clone on it, so it must not be set to Nothing.
    ''' </summary>
    Private _IndoorConnectingDefaults As IndoorConnectingDefaults
    ''' <summary>
    ''' The False start value matches the property's DefaultValue(False), so XmlSerializer writes
    ''' nothing while it is False, and a file without the value reads back as False.
    ''' </summary>
    Private _UseHighHeatingMode As Boolean = False
    ''' <summary>
    ''' The default constructor assigns Normal again through the property, so a new instance starts
    ''' in Normal mode.
    ''' </summary>
    Private _IndoorSelectionMode As IndoorSelectionMode = IndoorSelectionMode.Normal
    ''' <summary>
    ''' Starts without a value, as does the heating value below. Both copy paths pass the Nullable
    ''' on as it is, so an unset value stays unset in a copy.
    ''' </summary>
    Private _CoolingWetForFAIntake As Nullable(Of Double)
    Private _HeatingDryForFAIntake As Nullable(Of Double)
    ''' <summary>
    ''' Has no initializer. The default constructor creates it, and both copy paths call Clone on
    ''' the source's value, so it must not be Nothing when a copy is made.
    ''' </summary>
    Private _DemandControlOutdoor As DemandControlOutdoorSetting

#Region "コンストラクタ"
    ''' <summary>
    ''' 既定のコンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' These assignments give the same values the field initializers already gave, so a new
        ' instance starts in the same state either way.
        Me._unitType = UnitTypes.None
        Me._capacityNo = 0 '室外ユニット容量No
        Me._modelName = String.Empty ' 型式No
        Me._modelNo = 0 '区分No 
        Me._combinedModel = String.Empty '型式 
        Me._server = 0 '接続サーバー
        Me._interfaceNo = 0 'インターフェースNo/回線(DI)
        Me._lineAddress = 0 '接続ライン(SDI)
        ' This and the next line go through the properties, whose setters only store the value, so
        ' the effect is the same as writing the fields.
        Me.UseHighHeatingMode = False
        Me.IndoorSelectionMode = IndoorSelectionMode.Normal
        Me._powerMeterChannel = 0
        Me._fileWrite = Midarel.Permissions.Allowed
        ' The alarm collection is created here rather than at its declaration. Both CopyFrom and
        ' CloneableClone call Clone on it, so every instance needs one.
        Me._demandAlarmSetting = New DemandAlarmCollection
        ' The backing field starts as False, but this sets True, which matches the property's
        ' DefaultValue(True). XmlSerializer leaves out a value equal to its DefaultValue, so a
        ' file without this value reloads as True from this constructor.
        Me.HotWaterSimultaneity = True
        ' Created here so that CopyFrom can copy into it and CloneableClone can clone it without a
        ' Nothing check.
        Me.IndoorConnectingDefaults = New Entity.IndoorConnectingDefaults
        ' Created here for the same reason; both copy paths call Clone on this value.
        Me.DemandControlOutdoor = New DemandControlOutdoorSetting
    End Sub

    ''' <summary>
    ''' 内機暫定室外コンストラクタ
    ''' </summary>
    ''' <param name="indoor"></param>
    ''' <param name="indoorCapacity"></param>
    ''' <param name="outdoorCapacity"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal indoor As IndoorSetting, ByVal indoorCapacity As Entity.IndoorCapacity, ByVal outdoorCapacity As OutdoorCapacity)
        ' Runs the default constructor first, so the nested objects and lists exist and the fields
        ' not set below keep their defaults.
        Me.New()

        ' Server, interface number, line address, power meter channel, unit type and file-write
        ' permission are taken directly from the indoor unit.
        Me._server = indoor.Server
        Me._interfaceNo = indoor.InterfaceNo
        Me._lineAddress = indoor.LineAddress
        ' Setting 0 explicitly keeps this unit with no parent ID.
        Me._parentID = 0
        Me._powerMeterChannel = indoor.PowerMeterChannel
        ' ModelNo 1 makes IsParent return True, so a unit built by this constructor always counts
        ' as a parent.
        Me._modelNo = 1
        Me._unitType = indoor.UnitType
        ' The capacity number comes from the indoor capacity's OutdoorNo, not from the outdoor
        ' capacity object.
        Me._capacityNo = indoorCapacity.OutdoorNo
        Me._fileWrite = indoor.FileWrite
        ' Only the first entry of CombinedModel is used. For example, with two entries ModelName
        ' takes entry 0. With an empty list the guard skips the index, and ModelName stays the
        ' empty string set by the default constructor.
        If 0 < outdoorCapacity.CombinedModel.Count Then
            Me._modelName = outdoorCapacity.CombinedModel(0)
        End If
        ' The outdoor capacity's Name goes into the combined-model field, which the
        ' CombinatedModel property exposes.
        Me._combinedModel = outdoorCapacity.Name
    End Sub
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' 室外ユニット数
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    Public Property No() As Integer
        Get
            Return Me._no
        End Get
        Set(ByVal value As Integer)
            Me._no = value
        End Set
    End Property

    ''' <summary>
    ''' 接続サーバー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Server() As Integer
        Get
            Return Me._server
        End Get
        Set(ByVal value As Integer)
            Me._server = value
        End Set
    End Property

    ''' <summary>
    ''' インターフェースNo/回線(DI)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property InterfaceNo() As Integer
        Get
            Return Me._interfaceNo
        End Get
        Set(ByVal value As Integer)
            Me._interfaceNo = value
        End Set
    End Property

    ''' <summary>
    '''  接続ライン(SDI)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlAttribute()> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property LineAddress() As Integer
        Get
            Return Me._lineAddress
        End Get
        Set(ByVal value As Integer)
            Me._lineAddress = value
        End Set
    End Property
    ''' <summary>
    ''' ユニット機種
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UnitType() As UnitTypes
        Get
            Return Me._unitType
        End Get
        Set(ByVal value As UnitTypes)
            Me._unitType = value
        End Set
    End Property
    ''' <summary>
    ''' 外気処理室外No
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CapacityNo() As Integer
        Get
            Return Me._capacityNo
        End Get
        Set(ByVal value As Integer)
            Me._capacityNo = value
        End Set
    End Property
    ''' <summary>
    ''' 型式No
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property ModelName() As String
        Get
            Return Me._modelName
        End Get
        Set(ByVal value As String)
            Me._modelName = value
        End Set
    End Property
    ''' <summary>
    ''' 型式
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property CombinatedModel() As String
        Get
            Return Me._combinedModel
        End Get
        Set(ByVal value As String)
            Me._combinedModel = value
        End Set
    End Property
    ''' <summary>
    ''' 区分No
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ModelNo() As Integer
        Get
            Return Me._modelNo
        End Get
        Set(ByVal value As Integer)
            Me._modelNo = value
        End Set
    End Property
    ''' <summary>
    ''' 名前
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UnitName() As String
        Get
            Return Me._unitName
        End Get
        Set(ByVal value As String)
            Me._unitName = value
        End Set
    End Property
    ''' <summary>
    ''' 室外機チャンネル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property PowerMeterChannel() As Integer
        Get
            Return Me._powerMeterChannel
        End Get
        Set(ByVal value As Integer)
            Me._powerMeterChannel = value
        End Set
    End Property
    ''' <summary>
    ''' ローカル入力No
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LocalSerialNo() As Integer
        Get
            Return Me._localSerialNo
        End Get
        Set(ByVal value As Integer)
            Me._localSerialNo = value
        End Set
    End Property
    ''' <summary>
    ''' 親機ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property ParentID() As Integer
        Get
            Return Me._parentID
        End Get
        Set(ByVal value As Integer)
            Me._parentID = value
        End Set
    End Property
    ''' <summary>
    ''' アクティブ内機No
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore()> _
    Public Property IndoorSerialNo() As Integer
        Get
            Return Me._indoorSerialNo
        End Get
        Set(ByVal value As Integer)
            Me._indoorSerialNo = value
        End Set
    End Property
    ''' <summary>
    ''' 需要アラーム設定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArray("DemandAlarmSetting"), _
    XmlArrayItem("DemandAlarm", GetType(DemandAlarmEntity))> _
    Public Property DemandAlarmSetting() As DemandAlarmCollection
        Get
            Return Me._demandAlarmSetting
        End Get
        Set(ByVal value As DemandAlarmCollection)
            Me._demandAlarmSetting = value
        End Set
    End Property
    ''' <summary>
    ''' ユニット容量自動設定ON/OFF
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(True)> _
    Public Property CapacityAuto() As Boolean
        Get
            Return Me._capacityAuto
        End Get
        Set(ByVal value As Boolean)
            Me._capacityAuto = value
        End Set
    End Property
    ''' <summary>
    ''' 優先指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property PrioritySet() As Boolean
        Get
            Return Me._prioritySet
        End Get
        Set(ByVal value As Boolean)
            Me._prioritySet = value
        End Set
    End Property
    ''' <summary>
    ''' 優先指定キー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem(GetType(String))> _
    Public ReadOnly Property PriorityKeys() As System.Collections.Generic.List(Of String)
        Get
            ' This property has no setter. XmlSerializer can still fill it when reading, by adding
            ' items to the list this getter returns. Callers change the keys in place, through
            ' this same list.
            Return Me._priorityKeys
        End Get
    End Property
    ''' <summary>
    ''' Initialized at its declaration, so the list exists before any constructor body runs, even
    ''' though the field is declared below the property.
    ''' </summary>
    Private _priorityKeys As New System.Collections.Generic.List(Of String)
    ''' <summary>
    ''' 描画キー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property DrawKey() As String
        Get
            Return Me._drawKey
        End Get
        Set(ByVal value As String)
            Me._drawKey = value
        End Set
    End Property
    ''' <summary>
    ''' 親キー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property DrawParentKey() As String
        Get
            Return Me._drawParentKey
        End Get
        Set(ByVal value As String)
            Me._drawParentKey = value
        End Set
    End Property
    ''' <summary>
    ''' 描画座標列
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Column() As Integer
        Get
            Return Me._column
        End Get
        Set(ByVal value As Integer)
            Me._column = value
        End Set
    End Property
    ''' <summary>
    ''' 描画座標行
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Row() As Integer
        Get
            Return Me._row
        End Get
        Set(ByVal value As Integer)
            Me._row = value
        End Set
    End Property
    ''' <summary>
    ''' 描画座標インデックス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property ChildIndex() As Integer
        Get
            Return Me._childIndex
        End Get
        Set(ByVal value As Integer)
            Me._childIndex = value
        End Set
    End Property
    ''' <summary>
    ''' 描画室外機番号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DrawOutdoorUnitNo() As Integer
        Get
            Return Me._drawOutdoorUnitNo
        End Get
        Set(ByVal value As Integer)
            Me._drawOutdoorUnitNo = value
        End Set
    End Property
    ''' <summary>
    ''' 配管系統No
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(1)> _
    Public Property Branch() As Integer
        Get
            Return Me._branch
        End Get
        Set(ByVal value As Integer)
            Me._branch = value
        End Set
    End Property
    ''' <summary>
    ''' 冷媒種類
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property RefrigerantNo() As String
        Get
            Return Me._refrigerantNo
        End Get
        Set(ByVal value As String)
            Me._refrigerantNo = value
        End Set
    End Property
    ''' <summary>
    ''' パイピングウィザード：吸い込み指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property MaxSelectionRate() As Integer
        Get
            Return Me._maxSelectionRate
        End Get
        Set(ByVal value As Integer)
            Me._maxSelectionRate = value
        End Set
    End Property
    ''' <summary>
    ''' 朝パワフル（温水同時有り無し）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(True)> _
    Public Property HotWaterSimultaneity() As Boolean
        Get
            ' Returns the field that the default constructor sets to True. The field itself starts
            ' as False only in an instance created without that constructor.
            Return Me._HotWaterSimultaneity
        End Get
        Set(ByVal value As Boolean)
            Me._HotWaterSimultaneity = value
        End Set
    End Property
    ''' <summary>
    ''' パイピングウィザード：配線仕様
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property WiringSystem() As String
        Get
            Return Me._wiringSystem
        End Get
        Set(ByVal value As String)
            Me._wiringSystem = value
        End Set
    End Property
    ''' <summary>
    ''' パイピングウィザード：電源相
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property PowerSupply() As Integer
        Get
            Return Me._powerSupply
        End Get
        Set(ByVal value As Integer)
            Me._powerSupply = value
        End Set
    End Property
    ''' <summary>
    ''' 主配管実長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Overridable Property ActualMainPipeLength() As Double
        Get
            Return Me._actualPipeLength
        End Get
        Set(ByVal value As Double)
            Me._actualPipeLength = value
        End Set
    End Property
    ''' <summary>
    ''' 主配管相当長
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property EquivalentMainPipeLength() As Double
        Get
            Return Me._equivalentPipeLength
        End Get
        Set(ByVal value As Double)
            Me._equivalentPipeLength = value
        End Set
    End Property
    ''' <summary>
    ''' T字形式配管情報（LA）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(PipeLengthEntity), "Nothing")> _
    Public Property TShapeLA() As PipeLengthEntity
        Get
            ' TShapeLA uses index 0 and TShapeLB index 1 of the two-element array. The setter
            ' replaces the element itself, and CopyFrom and CloneableClone later call methods on
            ' it, so it must not be Nothing when they run.
            Return Me._tShapePipeLength(0)
        End Get
        Set(ByVal value As PipeLengthEntity)
            Me._tShapePipeLength(0) = value
        End Set
    End Property
    ''' <summary>
    ''' T字形式配管情報（LB）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(PipeLengthEntity), "Nothing")> _
    Public Property TShapeLB() As PipeLengthEntity
        Get
            Return Me._tShapePipeLength(1)
        End Get
        Set(ByVal value As PipeLengthEntity)
            Me._tShapePipeLength(1) = value
        End Set
    End Property
    ''' <summary>
    ''' 室外間配管情報（LA）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(PipeLengthEntity), "Nothing")> _
    Public Property OutdoorLa() As PipeLengthEntity
        Get
            ' The four inter-outdoor pipe entries OutdoorLa to OutdoorLd use indices 0 to 3 of the
            ' four-element array.
            Return Me._outdoorPipeLength(0)
        End Get
        Set(ByVal value As PipeLengthEntity)
            Me._outdoorPipeLength(0) = value
        End Set
    End Property
    ''' <summary>
    ''' 室外間配管情報（LB）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(PipeLengthEntity), "Nothing")> _
    Public Property OutdoorLb() As PipeLengthEntity
        Get
            Return Me._outdoorPipeLength(1)
        End Get
        Set(ByVal value As PipeLengthEntity)
            Me._outdoorPipeLength(1) = value
        End Set
    End Property
    ''' <summary>
    ''' 室外間配管情報（LC）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(PipeLengthEntity), "Nothing")> _
    Public Property OutdoorLc() As PipeLengthEntity
        Get
            Return Me._outdoorPipeLength(2)
        End Get
        Set(ByVal value As PipeLengthEntity)
            Me._outdoorPipeLength(2) = value
        End Set
    End Property
    ''' <summary>
    ''' 室外間配管情報（LD）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(PipeLengthEntity), "Nothing")> _
    Public Property OutdoorLd() As PipeLengthEntity
        Get
            Return Me._outdoorPipeLength(3)
        End Get
        Set(ByVal value As PipeLengthEntity)
            Me._outdoorPipeLength(3) = value
        End Set
    End Property
    ''' <summary>
    ''' 高低差（ＨＡＢ）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property HightAB() As Double
        Get
            ' New Double(2) gives three elements, indices 0 to 2, all starting at 0. HightAB,
            ' HightAC and HightAD use them in that order.
            Return Me._hightDifference(0)
        End Get
        Set(ByVal value As Double)
            Me._hightDifference(0) = value
        End Set
    End Property
    ''' <summary>
    ''' 高低差（ＨＡＣ）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property HightAC() As Double
        Get
            Return Me._hightDifference(1)
        End Get
        Set(ByVal value As Double)
            Me._hightDifference(1) = value
        End Set
    End Property
    ''' <summary>
    ''' 高低差（ＨＡＤ）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property HightAD() As Double
        Get
            Return Me._hightDifference(2)
        End Get
        Set(ByVal value As Double)
            Me._hightDifference(2) = value
        End Set
    End Property
    ''' <summary>
    ''' 接続内機情報
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore()> _
    Public ReadOnly Property ConnectedIndoor() As List(Of Integer)
        Get
            ' Marked XmlIgnore, so the list is not written to the file, and after loading it is
            ' empty until code fills it. It is read-only, so callers change this same list.
            Return Me._connectedIndoor
        End Get
    End Property
    ''' <summary>
    ''' ガス管寸法
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore()> _
    Public ReadOnly Property GasPipe() As DimensionCollection
        Get
            ' This collection and the liquid and discharge pipe collections below are XmlIgnore.
            ' They start empty after loading, and only CopyFrom or CloneableClone fill them from
            ' another instance.
            Return Me._gasPipe
        End Get
    End Property
    ''' <summary>
    ''' 液管寸法
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore()> _
    Public ReadOnly Property LiquidPipe() As DimensionCollection
        Get
            Return Me._liquidPipe
        End Get
    End Property
    ''' <summary>
    ''' 主ガス管寸法
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlIgnore()> _
    Public ReadOnly Property DischargePipe() As DimensionCollection
        Get
            Return Me._dischargePipe
        End Get
    End Property
    ''' <summary>
    ''' 電流情報
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(GetType(ElectricCurrent), "Nothing")> _
    Public Property ElectricCurrent() As ElectricCurrent
        Get
            Return Me._electricCurrent
        End Get
        Set(ByVal value As ElectricCurrent)
            Me._electricCurrent = value
        End Set
    End Property
    ''' <summary>
    ''' 親フラグ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsParent() As Boolean
        Get
            ' Derived, not stored. For example, ModelNo 1 gives True and ModelNo 2 gives False.
            ' The indoor-based constructor sets ModelNo to 1.
            Return Me.ModelNo = 1
        End Get
    End Property
    ''' <summary>
    ''' マルチ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsMulti() As Boolean
        Get
            ' Exactly the ten unit types listed return True. Every other value falls to Case Else
            ' and returns False, including None, DI_SDI and Other.
            Select Case Me.UnitType
                Case UnitTypes.SMMS, _
                    UnitTypes.MiniSMMS, _
                    UnitTypes.SHRM, _
                    UnitTypes.SMMSI, _
                    UnitTypes.SHRMI, _
                    UnitTypes.SMMSE, _
                    UnitTypes.SHRME, _
                    UnitTypes.MiniSMMSE, _
                    UnitTypes.SMMS7, _
                    UnitTypes.SMMSU

                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' カスタム
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsCustom() As Boolean
        Get
            ' True only for DI_SDI, so a custom unit is never also multi or generic.
            Return Me.UnitType = UnitTypes.DI_SDI
        End Get
    End Property
    ''' <summary>
    ''' Generic
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsGeneric() As Boolean
        Get
            ' True only for UnitTypes.Other.
            Return Me.UnitType = UnitTypes.Other
        End Get
    End Property
    ''' <summary>
    ''' ファイル書き込み指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(1)> _
    Public Property FileWrite() As Permissions
        Get
            Return Me._fileWrite
        End Get
        Set(ByVal value As Permissions)
            Me._fileWrite = value
        End Set
    End Property
    ''' <summary>
    ''' 室外接続設定情報（冷媒配管API）
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IndoorConnectingDefaults() As Entity.IndoorConnectingDefaults
        Get
            Return Me._IndoorConnectingDefaults
        End Get
        Set(ByVal value As Entity.IndoorConnectingDefaults)
            Me._IndoorConnectingDefaults = value
        End Set
    End Property
    ''' <summary>
    ''' 高温ヒーティング
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property UseHighHeatingMode() As Boolean
        Get
            Return Me._UseHighHeatingMode
        End Get
        Set(ByVal value As Boolean)
            Me._UseHighHeatingMode = value
        End Set
    End Property
    ''' <summary>
    ''' 内機選択モード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property IndoorSelectionMode() As IndoorSelectionMode
        Get
            Return Me._IndoorSelectionMode
        End Get
        Set(ByVal value As IndoorSelectionMode)
            Me._IndoorSelectionMode = value
        End Set
    End Property
    ''' <summary>
    ''' 外気処理内機の冷房吸込指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CoolingWetForFAIntake() As Nullable(Of Double)
        Get
            Return Me._CoolingWetForFAIntake
        End Get
        Set(ByVal value As Nullable(Of Double))
            Me._CoolingWetForFAIntake = value
        End Set
    End Property
    ''' <summary>
    ''' 外気処理内機の暖房吸込指定
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HeatingDryForFAIntake() As Nullable(Of Double)
        Get
            Return Me._HeatingDryForFAIntake
        End Get
        Set(ByVal value As Nullable(Of Double))
            Me._HeatingDryForFAIntake = value
        End Set
    End Property
    ''' <summary>
    ''' ObjectSerialNoList
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <XmlArrayItem("ObjectSerialNo", GetType(Integer))> _
    Public ReadOnly Property ObjectSerialNoList() As List(Of Integer)
        Get
            ' Written as ObjectSerialNo items. Like PriorityKeys it has no setter, so reading a
            ' file adds to the list created at the field's declaration.
            Return Me._objectSerialNoList
        End Get
    End Property

    Public Property DemandControlOutdoor() As DemandControlOutdoorSetting
        Get
            ' Has no Xml attributes, so XmlSerializer handles it with its defaults as a nested
            ' element.
            Return Me._DemandControlOutdoor
        End Get
        Set(ByVal value As DemandControlOutdoorSetting)
            Me._DemandControlOutdoor = value
        End Set
    End Property

    ''' <summary>
    ''' TCC link kind, taken from the capacity model when the unit's model is chosen.
    ''' </summary>
    <System.ComponentModel.DefaultValue(TccLinkDecisionType.Legacy)>
    Public Property TccLinkDecisionType() As TccLinkDecisionType = TccLinkDecisionType.Legacy

    ''' <summary>
    ''' Demand thresholds of this outdoor unit for peak-cut control.
    ''' </summary>
    Public Property PeakCutDemand() As PeakCutDemandSetting = New PeakCutDemandSetting()

    ''' <summary>
    ''' Address of the interface module the unit is connected to, in the newer model setting file
    ''' format (0 in the older format).
    ''' </summary>
    <System.ComponentModel.DefaultValue(0)>
    Public Property ModuleAddress() As Integer
#End Region

#Region "メソッド"
    ''' <summary>
    ''' 値をコピーします。ディープですよ。
    ''' </summary>
    ''' <param name="source"></param>
    ''' <remarks></remarks>
    Public Sub CopyFrom(ByVal source As OutdoorSetting)

        ' Overwrites this instance from source. The source must not be Nothing, and its nested
        ' objects must not be Nothing either, because their members are read without checks. The
        ' lists and pipe entries keep their own instances here and only their contents change. The
        ' alarm and demand-control objects are replaced by clones.
        Me._no = source.No '室外ユニット数
        Me._server = source.Server '接続サーバー
        Me._interfaceNo = source.InterfaceNo 'インターフェースNo
        Me._lineAddress = source.LineAddress '接続ライン(SDI)
        Me._combinedModel = source.CombinatedModel '型式
        Me._modelName = source.ModelName '型式No
        Me._modelNo = source.ModelNo '区分No
        Me._unitName = source.UnitName '名前
        Me._parentID = source.ParentID '親機ID
        Me._powerMeterChannel = source.PowerMeterChannel
        Me._fileWrite = source.FileWrite
        Me._unitType = source.UnitType 'ユニット機種
        Me._capacityNo = source.CapacityNo
        Me._localSerialNo = source.LocalSerialNo
        Me._indoorSerialNo = source.IndoorSerialNo
        ' Replaced by a clone, so later changes to the source's alarms do not show here. Code that
        ' held this object's previous collection no longer sees the current one.
        Me._demandAlarmSetting = source.DemandAlarmSetting.Clone
        Me._capacityAuto = source.CapacityAuto
        Me._prioritySet = source.PrioritySet
        Me._drawKey = source.DrawKey '描画キー
        Me._drawParentKey = source.DrawParentKey '親キー
        Me._column = source.Column '描画座標列
        Me._row = source.Row '描画座標行
        Me._childIndex = source.ChildIndex '描画座標インデックス
        Me._drawOutdoorUnitNo = source.DrawOutdoorUnitNo '描画室外機番号
        Me._branch = source.Branch '配管系統No
        Me._refrigerantNo = source.RefrigerantNo '冷媒種類
        Me._maxSelectionRate = source.MaxSelectionRate '吸込指定率
        ' Goes through the property, which only stores the value in the field.
        Me.HotWaterSimultaneity = source.HotWaterSimultaneity
        Me._wiringSystem = source.WiringSystem '配線仕様
        Me._powerSupply = source.PowerSupply '電源相
        Me._actualPipeLength = source.ActualMainPipeLength '主管実長
        Me._equivalentPipeLength = source.EquivalentMainPipeLength '主配管相当長
        ' Copies into this object's own PipeLengthEntity instances rather than taking the source's
        ' references. A reference obtained earlier from TShapeLA or OutdoorLa to OutdoorLd
        ' therefore still belongs to this object after the copy.
        Me.TShapeLA.CopyFrom(source.TShapeLA) 'T字形式配管情報（LA）
        Me.TShapeLB.CopyFrom(source.TShapeLB) 'T字形式配管情報（LB）
        Me.OutdoorLa.CopyFrom(source.OutdoorLa) '室外間配管情報（LA）
        Me.OutdoorLb.CopyFrom(source.OutdoorLb) '室外間配管情報（LB）
        Me.OutdoorLc.CopyFrom(source.OutdoorLc) '室外間配管情報（LC）
        Me.OutdoorLd.CopyFrom(source.OutdoorLd) '室外間配管情報（LD）
        ' The three height differences are plain Doubles, so the property setters store copies of
        ' the values.
        Me.HightAB = source.HightAB '高低差（HAB）
        Me.HightAC = source.HightAC '高低差（HAC）
        Me.HightAD = source.HightAD '高低差（HAD）

        ' Clearing and refilling keeps the same list instance, so code holding PriorityKeys sees
        ' the new keys. The source must be a different object from Me: if they are the same, Clear
        ' empties the list that AddRange then reads. That also holds for the lists below.
        Me._priorityKeys.Clear()
        Me._priorityKeys.AddRange(source.PriorityKeys)

        '接続内機情報
        Me._connectedIndoor.Clear()
        ' Both lists hold Integers, so this list ends up with the same values as the source but is
        ' its own list.
        Me._connectedIndoor.AddRange(source.ConnectedIndoor)
        'ガス管寸法
        Me._gasPipe.Clear()
        ' Adds the items of the collection returned by the source's Clone, not the source
        ' collection itself. Clone runs after Clear, so copying an object onto itself leaves this
        ' collection empty.
        Me._gasPipe.AddRange(source.GasPipe.Clone)
        '液管寸法
        Me._liquidPipe.Clear()
        Me._liquidPipe.AddRange(source.LiquidPipe.Clone)
        '主ガス管寸法
        Me._dischargePipe.Clear()
        ' Follows the same Clear-then-AddRange pattern as the gas and liquid pipe collections
        ' above.
        Me._dischargePipe.AddRange(source.DischargePipe.Clone)
        '電流情報
        Me.ElectricCurrent.CopyFrom(source.ElectricCurrent)
        '冷媒配管APIデフォルト値用
        Me.IndoorConnectingDefaults.CopyFrom(source.IndoorConnectingDefaults)
        '高温ヒーティング
        Me.UseHighHeatingMode = source.UseHighHeatingMode
        '内機選択モード
        Me.IndoorSelectionMode = source.IndoorSelectionMode
        '外気処理内機の冷房吸込指定
        Me.CoolingWetForFAIntake = source.CoolingWetForFAIntake
        '外気処理内機の暖房吸込指定
        Me.HeatingDryForFAIntake = source.HeatingDryForFAIntake

        ' The object serial numbers are Integers, so refilling gives this list the same values
        ' without sharing the source's list.
        Me._objectSerialNoList.Clear()
        Me._objectSerialNoList.AddRange(source.ObjectSerialNoList)

        ' Replaced by a clone rather than copied into. As with the alarms, a reference to the old
        ' instance no longer tracks this object.
        Me.DemandControlOutdoor = source.DemandControlOutdoor.Clone
    End Sub

    ''' <summary>
    ''' 値をコピーします
    ''' </summary>
    ''' <remarks></remarks>
    <Obsolete("CopyFrom を使用してください")> _
    Public Sub SetValues(ByVal source As OutdoorSetting)
        ' Forwards to CopyFrom, so both methods behave the same.
        Me.CopyFrom(source)
    End Sub

    ''' <summary>
    ''' クローンを作成します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As OutdoorSetting
        ' The cast cannot fail, because CloneableClone always returns a new OutdoorSetting.
        Return DirectCast(Me.CloneableClone, OutdoorSetting)
    End Function

    ''' <summary>
    ''' クローンを作成します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Function CloneableClone() As Object Implements System.ICloneable.Clone
        ' New runs the default constructor first, so the lists start empty and the nested objects
        ' exist before the initializer and the later lines assign values. Every setter used here
        ' only stores the value.
        Dim retObject As New OutdoorSetting With {.No = Me._no, _
              .Server = Me._server, _
              .InterfaceNo = Me._interfaceNo, _
              .LineAddress = Me._lineAddress, _
              .CombinatedModel = Me._combinedModel, _
              .ModelName = Me._modelName, _
              .ModelNo = Me._modelNo, _
              .UnitName = Me._unitName, _
              .ParentID = Me._parentID, _
              .PowerMeterChannel = Me._powerMeterChannel, _
              .FileWrite = Me._fileWrite, _
              .UnitType = Me._unitType, _
              .CapacityNo = Me._capacityNo, _
              .LocalSerialNo = Me._localSerialNo, _
              .IndoorSerialNo = Me._indoorSerialNo, _
              .DemandAlarmSetting = Me._demandAlarmSetting.Clone, _
              .CapacityAuto = Me._capacityAuto, _
              .PrioritySet = Me._prioritySet}

        ' The new object's lists start empty, so AddRange gives it its own list with the same
        ' keys. The connected-indoor and serial-number lists below get the same treatment.
        retObject.PriorityKeys.AddRange(Me._priorityKeys)
        retObject.DrawKey = Me._drawKey
        retObject.DrawParentKey = Me._drawParentKey
        retObject.Column = Me._column
        retObject.Row = Me._row
        retObject.ChildIndex = Me._childIndex
        retObject.DrawOutdoorUnitNo = Me._drawOutdoorUnitNo
        retObject.Branch = Me._branch
        retObject.RefrigerantNo = Me._refrigerantNo
        retObject.MaxSelectionRate = Me._maxSelectionRate
        retObject.HotWaterSimultaneity = Me.HotWaterSimultaneity
        retObject.WiringSystem = Me._wiringSystem
        retObject.PowerSupply = Me._powerSupply
        retObject.ActualMainPipeLength = Me._actualPipeLength
        retObject.EquivalentMainPipeLength = Me._equivalentPipeLength
        ' Replaces the fresh entities the constructor created with clones of this object's
        ' entries. The two objects then share no PipeLengthEntity.
        retObject.TShapeLA = Me.TShapeLA.Clone
        retObject.TShapeLB = Me.TShapeLB.Clone
        retObject.OutdoorLa = Me.OutdoorLa.Clone
        retObject.OutdoorLb = Me.OutdoorLb.Clone
        retObject.OutdoorLc = Me.OutdoorLc.Clone
        retObject.OutdoorLd = Me.OutdoorLd.Clone
        retObject.HightAB = Me.HightAB
        retObject.HightAC = Me.HightAC
        retObject.HightAD = Me.HightAD
        retObject.ConnectedIndoor.AddRange(Me._connectedIndoor)
        ' Adds the items of a cloned collection to the new object's empty collection, as CopyFrom
        ' does.
        retObject.GasPipe.AddRange(Me._gasPipe.Clone)
        retObject.LiquidPipe.AddRange(Me._liquidPipe.Clone)
        retObject.DischargePipe.AddRange(Me._dischargePipe.Clone)
        ' The electric current, connecting defaults, demand-control and peak-cut objects are
        ' cloned, not shared. Each must not be Nothing on this object.
        retObject.ElectricCurrent = Me.ElectricCurrent.Clone
        retObject.IndoorConnectingDefaults = Me.IndoorConnectingDefaults.Clone
        retObject.UseHighHeatingMode = Me.UseHighHeatingMode
        retObject.IndoorSelectionMode = Me.IndoorSelectionMode
        retObject.CoolingWetForFAIntake = Me.CoolingWetForFAIntake
        retObject.HeatingDryForFAIntake = Me.HeatingDryForFAIntake
        retObject.ObjectSerialNoList.AddRange(Me._objectSerialNoList)
        retObject.DemandControlOutdoor = Me.DemandControlOutdoor.Clone
        ' These three are auto-implemented properties with no backing field named in this class,
        ' so they are copied through the properties.
        retObject.TccLinkDecisionType = Me.TccLinkDecisionType
        retObject.PeakCutDemand = Me.PeakCutDemand.Clone
        retObject.ModuleAddress = Me.ModuleAddress
        ' The result shares no list or nested object with this instance, except through what the
        ' nested Clone methods themselves share.
        Return retObject
    End Function

    ''' <summary>
    ''' 二つのオブジェクトを比較します
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        ' TypeOf Nothing Is OutdoorSetting is False. Nothing, and any other type, therefore gets 0
        ' and is treated as equal rather than raising an error.
        If Not TypeOf obj Is OutdoorSetting Then
            Return 0
        Else
            Dim ret As OutdoorSetting = DirectCast(obj, OutdoorSetting)
            ' Gives the sign by subtraction. For example, No 3 against No 5 returns -2, which
            ' places this unit first. Visual Basic checks Integer overflow by default, so a
            ' difference outside the Integer range throws OverflowException unless those checks
            ' are turned off.
            Return Me.No - ret.No
        End If
    End Function

    ''' <summary>
    ''' Shared, and shaped like Comparison(Of OutdoorSetting), so it can be passed to List(Of
    ''' OutdoorSetting).Sort to order units by WiringSystem.
    ''' </summary>
    Public Shared Function ConpareWiringSystem(ByVal x As OutdoorSetting, ByVal y As OutdoorSetting) As Integer
        If x Is Nothing Then
            Throw New ArgumentNullException("x")
        End If
        If y Is Nothing Then
            Throw New ArgumentNullException("y")
        End If
        ' String.CompareTo compares with the current culture. For example, "A" against "B" returns
        ' a negative number. If x.WiringSystem is Nothing, the call itself fails with
        ' NullReferenceException. If only y.WiringSystem is Nothing, the result is positive.
        Return x.WiringSystem.CompareTo(y.WiringSystem)
    End Function
#End Region
End Class
End Namespace
