' Holds the settings of one indoor air-conditioning unit as a leaf of the ZoneComponent tree.
' These cover addressing, tenant placement, I/O channel numbers, selection data such as
' capacities, pipe lengths and airflow, and drawing position. Nearly every member is a private
' field behind a plain property, and the XmlAttribute, XmlIgnore, XmlElement and DefaultValue
' attributes decide how XML serialization writes and reads it, so a field initializer and its
' DefaultValue have to agree for an omitted member to read back unchanged. CopyFrom overwrites an
' existing unit from another, while CloneableClone, reached through ZoneComponent.Clone, builds a
' new one; both take the Clone results of the nested settings and accessories, and neither carries
' UniqueID. CompareTo orders units by interface, line address, outdoor unit, model number and
' ModelID, and GetChannelValue maps an I/O function to its channel field.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml.Serialization


Namespace Entity

    ''' <summary>
    ''' 室内機オブジェクト
    ''' </summary>
    Public Class IndoorSetting
        Inherits ZoneComponent

        Implements IComparable

#Region "フィールド"

        ''' <summary>
        ''' 2.サーバNo
        ''' </summary>
        Dim _server As Integer = 0

        ''' <summary>
        ''' 3.インターフェイスNo
        ''' </summary>
        Dim _interfaceNo As Integer = 0

        ''' <summary>
        ''' 4.集中アドレス
        ''' </summary>
        Dim _centralAddress As Integer = 0

        ''' <summary>
        ''' 5.ラインアドレス
        ''' </summary>
        Dim _lineAddress As Integer = 0

        ''' <summary>
        ''' 6.個別アドレス
        ''' </summary>
        Dim _modelNo As Integer = 1

        ''' <summary>
        ''' 7.専用ID
        ''' </summary>
        Dim _modelID As Integer = 0

        ''' <summary>
        ''' 本体専用ID
        ''' </summary>
        Dim _parentID As Integer = 0

        ''' <summary>
        ''' 9.CMB編集モデル
        ''' </summary>
        ''' <remarks>フルカラー空調選定ソフトから転記(MODELNAMEで表示)</remarks>
        Dim _combinedModel As String = String.Empty

        ''' <summary>
        ''' 10.空調機モデル
        ''' </summary>
        Dim _modelName As String = String.Empty

        ''' <summary>
        ''' 11.空調機名称
        ''' </summary>
        Dim _unitName As String = String.Empty

        ''' <summary>
        ''' 12.テナント設定:階No
        ''' </summary>
        Dim _floorNo As Integer

        ''' <summary>
        ''' 12.テナント設定:テナントNo
        ''' </summary>
        Dim _tenantNo As Integer

        ''' <summary>
        ''' 12.テナント設定:エリアNo
        ''' </summary>
        Dim _areaNo As Integer

        ''' <summary>
        ''' 13.デマンドアラームNo
        ''' </summary>
        Dim _demandAlarmSetting As DemandAlarmCollection

        ''' <summary>
        ''' 14.空調リモコン兼警報入力 D入力チャンネル
        ''' </summary>
        Dim _doorLockChannel As Integer = 0

        ''' <summary>
        ''' 15.空調リモコン兼警報入力:H入力（停止）
        ''' </summary>
        Dim _InputStopChannel As Integer = 0

        ''' <summary>
        ''' 16.空調リモコン兼警報入力:H入力（運転）
        ''' </summary>
        Dim _InputOperationChannel As Integer = 0

        ''' <summary>
        ''' 17.俯瞰・操作:H出力（警報）
        ''' </summary>
        Dim _OutputAlarmChannel As Integer = 0

        ''' <summary>
        ''' 18.空調リモコン兼警報入力:H出力（運転）
        ''' </summary>
        Dim _OutputOperationChannel As Integer = 0

        ''' <summary>
        ''' 19.空調リモコン兼警報入力:H出力（冷媒漏洩）
        ''' </summary>
        Dim _OutputRefrigerantLeakChannel As Integer = 0

        ''' <summary>
        ''' 制御優先順位
        ''' </summary>
        Dim _ControlLink As ControlIndoorSetting

        ''' <summary>
        ''' デマンド制御詳細設定
        ''' </summary>
        Dim _DemandControlIndoor As DemandControlIndoorSetting

        ''' <summary>
        ''' 19.空調リモコン兼警報入力:B入力（電力）
        ''' </summary>
        Dim _fireAlarmChannel As Integer = 0

        ''' <summary>
        ''' 20.馬力データ
        ''' </summary>
        <XmlIgnore>
        Dim _horsepower As Double = 0.0R

        ''' <summary>
        ''' 21.グループ化タイプ
        ''' </summary>
        Dim _groupType As Integer = 0

        ''' <summary>
        ''' 22.返送選択
        ''' </summary>
        Dim _returnSetting As Integer = 1

        ''' <summary>
        ''' 備考
        ''' </summary>
        Dim _note As String = String.Empty

        ''' <summary>
        ''' 2別容量選定
        ''' </summary>
        Dim _capacityAuto As Boolean = False

        ''' <summary>
        ''' 使用した場合のキー
        ''' </summary>
        Dim _drawKey As String = String.Empty

        ''' <summary>
        ''' 親
        ''' </summary>
        Dim _drawParentKey As String = String.Empty

        ''' <summary>
        ''' 列インデックス
        ''' </summary>
        Dim _column As Integer = 0

        ''' <summary>
        ''' 行インデックス
        ''' </summary>
        Dim _row As Integer = 0

        ''' <summary>
        ''' 子コレクションインデックス
        ''' </summary>
        Dim _childIndex As Integer = 0

        ''' <summary>
        ''' 室外機No
        ''' </summary>
        Dim _drawOutdoorUnitNo As Integer = 0

        ''' <summary>
        ''' 分岐No
        ''' </summary>
        Dim _branch As Integer = 1

        ''' <summary>
        ''' 室
        ''' </summary>
        Dim _room As String = String.Empty

        ''' <summary>
        ''' 階
        ''' </summary>
        Dim _floor As String = String.Empty

        ''' <summary>
        ''' 冷房時室内乾球温度(℃)
        ''' </summary>
        Dim _coolingDry As Double = 0

        ''' <summary>
        ''' 冷房時室内湿球温度(℃)
        ''' </summary>
        Dim _coolingWet As Double = 0

        ''' <summary>
        ''' 暖房時室内湿球温度(℃)
        ''' </summary>
        Dim _heatingWet As Double = 0

        ''' <summary>
        ''' 室内相対湿度(%)
        ''' </summary>
        Dim _roomHumidity As Double = 0

        ''' <summary>
        ''' 冷却能力(Kw)
        ''' </summary>
        Dim _coolingCapacity As Double = 0

        ''' <summary>
        ''' 顕熱能力(Kw)
        ''' </summary>
        Dim _sensibleCapacity As Double = 0

        ''' <summary>
        ''' 加熱能力(Kw)
        ''' </summary>
        Dim _heatingCapacity As Double = 0

        ''' <summary>
        ''' 配管相当長(m)
        ''' </summary>
        Dim _equivalentToOutdoorLength As Double = 0

        ''' <summary>
        ''' 配管相当長(一番遠い分岐まで)(m)
        ''' </summary>
        Dim _equivalentToBranchLength As Double = 0

        ''' <summary>
        ''' 配管実長(m)
        ''' </summary>
        Dim _actualToOutdoorLength As Double = 0

        ''' <summary>
        ''' 配管実長(一番遠い分岐まで)(m)
        ''' </summary>
        Dim _actualToBranchLength As Double = 0

        ''' <summary>
        ''' 高低差(m)
        ''' </summary>
        Dim _heightDiff As Double = 0

        ''' <summary>
        ''' 風速(m/s)
        ''' </summary>
        Dim _airFlowSpeed As Double = 0

        ''' <summary>
        ''' 風量(m3/min)
        ''' </summary>
        Dim _airFlowVolume As Double = 0
        ''' <summary>
        ''' Nullable so that "no value" can be told apart from 0; the constructor sets it to Nothing
        ''' explicitly, and CopyFrom and CloneableClone carry Nothing over as it is.
        ''' </summary>
        Dim _ErvAirFlowVolume As Double?

        ''' <summary>
        ''' 風速変動率(%)
        ''' </summary>
        Dim _airFlowVariation As Double = 0

        ''' <summary>
        ''' リモコンNo1
        ''' </summary>
        Dim _remoteControl1No As Integer = 0

        ''' <summary>
        ''' リモコンNo2
        ''' </summary>
        Dim _remoteControl2No As Integer = 0

        ''' <summary>
        ''' 副次製品区分
        ''' </summary>
        ''' <remarks>
        ''' true:副次製品、false:メイン製品
        ''' </remarks>
        Dim _isPmv As Boolean = False

        ''' <summary>
        ''' 副次製品:位置区分
        ''' </summary>
        Dim _pmvPosition As Integer = 0

        ''' <summary>
        ''' 副次製品:長さ(mm)
        ''' </summary>
        Dim _pmvLength As Double = 0

        ''' <summary>
        ''' 副次製品:高さ(mm)
        ''' </summary>
        Dim _pmvHeight As Double = 0

        ''' <summary>
        ''' 暖房補完ヒータ
        ''' </summary>
        ''' <remarks>true:補完ヒータあり、false:なし</remarks>
        Dim _hasHeater As Boolean = False

        ''' <summary>
        ''' Backing field for HeaterVolume; it starts at 0, the same value as the property's
        ''' DefaultValue(0R), so a file without the element reads back as 0.
        ''' </summary>
        Dim _HeaterVolume As Double = 0

        ''' <summary>
        ''' 加湿器の有無
        ''' </summary>
        ''' <remarks>true:あり、false:なし</remarks>
        Dim _isHumidifier As Boolean = False

        ''' <summary>
        ''' 加湿器No
        ''' </summary>
        Dim _humidifierNo As Integer = 0

        ''' <summary>
        ''' 風量(原数)
        ''' </summary>
        Dim _fanSpeed As Integer = 4

        ''' <summary>
        ''' 付属品コレクション
        ''' </summary>
        Dim _accessories As New KeyValueCollection

        ''' <summary>
        ''' ファイル書き込み可否
        ''' </summary>
        Dim _fileWrite As Permissions = Permissions.Allowed

        ''' <summary>
        ''' Starts as UnitTypes.None; IsMulti, IsCustom and IsGeneric are all computed from this one
        ''' field, so assigning a unit type changes all three.
        ''' </summary>
        Dim _unitType As UnitTypes = UnitTypes.None

        ''' <summary>
        ''' Backing field for ModelType, starting at ModelTypes.None; CopyFrom and CloneableClone
        ''' copy it together with the unit type and capacity number.
        ''' </summary>
        Dim _modelType As ModelTypes = ModelTypes.None

        ''' <summary>
        ''' Backing field for CapacityNo, 0 until a capacity number is assigned.
        ''' </summary>
        Dim _capacityNo As Integer = 0

        ''' <summary>
        ''' Backing field for LocalSerialNo; it has no DefaultValue on its property, so it is
        ''' written to XML even when it is 0.
        ''' </summary>
        Dim _localSerialNo As Integer = 0

        ''' <summary>
        ''' Backing field for OutdoorLocalSerialNo; 0 matches the property's DefaultValue(0), so 0
        ''' is left out of the XML.
        ''' </summary>
        Dim _outdoorLocalSerialNo As Integer = 0

        ''' <summary>
        ''' Backing field for RCGroupIndoorNo, copied by both CopyFrom and CloneableClone.
        ''' </summary>
        Dim _rCGroupIndoorNo As Integer = 0

        ''' <summary>
        ''' Double backing field for GeneralPurposeInterfaceIndoor, starting at 0.0 like its outdoor
        ''' counterpart below.
        ''' </summary>
        Dim _generalPurposeInterfaceIndoor As Double = 0.0R

        Dim _generalPurposeInterfaceOutdoor As Double = 0.0R

#End Region

#Region "プロパティ"


        ''' <summary>
        ''' 1.デマンドNo
        ''' </summary>
        Public Property No() As Integer
            Get
                ' No has no field of its own: it reads and writes ModelID, so setting No changes
                ' ModelID and the other way round, and CompareTo and AcNo see the same value.
                Return ModelID
            End Get
            Set(value As Integer)
                ModelID = value
            End Set
        End Property

        ''' <summary>
        ''' 2.サーバNo
        ''' </summary>
        <XmlAttribute>
        Public Property Server() As Integer
            Get
                ' Written as an XML attribute of the unit element rather than as a child element,
                ' as are InterfaceNo, CentralAddress and LineAddress.
                Return _server
            End Get
            Set(value As Integer)
                _server = value
            End Set
        End Property

        ''' <summary>
        ''' 3.インターフェイスNo
        ''' </summary>
        <XmlAttribute>
        Public Property InterfaceNo() As Integer
            Get
                ' InterfaceNo is the first key CompareTo checks, so it decides the order before
                ' any address does.
                Return _interfaceNo
            End Get
            Set(value As Integer)
                _interfaceNo = value
            End Set
        End Property

        ''' <summary>
        ''' 4.集中アドレス
        ''' </summary>
        <XmlAttribute>
        Public Property CentralAddress() As Integer
            Get
                Return _centralAddress
            End Get
            Set(value As Integer)
                _centralAddress = value
            End Set
        End Property

        ''' <summary>
        ''' 5.ラインアドレス
        ''' </summary>
        <XmlAttribute>
        Public Property LineAddress() As Integer
            Get
                ' LineAddress is the second key in CompareTo, used only when InterfaceNo is equal.
                Return _lineAddress
            End Get
            Set(value As Integer)
                _lineAddress = value
            End Set
        End Property

        ''' <summary>
        ''' 6.個別アドレス
        ''' </summary>
        Public Property ModelNo() As Integer
            Get
                ' ModelNo starts at 1 but has no DefaultValue, so it is written to XML whatever
                ' its value; it is the fourth key in CompareTo.
                Return _modelNo
            End Get
            Set(value As Integer)
                _modelNo = value
            End Set
        End Property

        ''' <summary>
        ''' 7.専用ID
        ''' </summary>
        Public Property ModelID() As Integer
            Get
                ' ModelID is the last key in CompareTo and is what AcNo returns for a top-level
                ' unit, one whose ParentID is 0.
                Return _modelID
            End Get
            Set(value As Integer)
                _modelID = value
            End Set
        End Property

        ''' <summary>
        ''' 本体専用ID
        ''' </summary>
        <DefaultValue(0)>
        Public Property ParentID() As Integer
            Get
                ' A ParentID of 0 makes IsParent True; for any other value AcNo returns this
                ' number where a parent unit would return its own ModelID.
                Return _parentID
            End Get
            Set(value As Integer)
                _parentID = value
            End Set
        End Property

        Public Property UnitType() As UnitTypes
            Get
                ' Read by IsMulti, IsCustom and IsGeneric; none of them caches a result, so each
                ' read reflects the current unit type.
                Return _unitType
            End Get
            Set(value As UnitTypes)
                _unitType = value
            End Set
        End Property

        Public Property CapacityNo() As Integer
            Get
                ' Has no DefaultValue, so XML serialization writes it even when it is 0; CopyFrom
                ' and CloneableClone copy it.
                Return _capacityNo
            End Get
            Set(value As Integer)
                _capacityNo = value
            End Set
        End Property

        Public Property ModelType() As ModelTypes
            Get
                ' Like UnitType and CapacityNo it carries no XML attribute, so it is always
                ' written as an element.
                Return _modelType
            End Get
            Set(value As ModelTypes)
                _modelType = value
            End Set
        End Property

        ''' <summary>
        ''' リモコン種類
        ''' </summary>
        <DefaultValue(RemoteControlType.None)>
        Public Property ConnectRemoteControl() As RemoteControlType = RemoteControlType.None

        ''' <summary>
        ''' TCC link kind, taken from the capacity model when the unit's model is chosen.
        ''' </summary>
        <DefaultValue(TccLinkDecisionType.Legacy)>
        Public Property TccLinkDecisionType() As TccLinkDecisionType = TccLinkDecisionType.Legacy

        ''' <summary>
        ''' Address of the interface module the unit is connected to, in the newer model setting file
        ''' format (0 in the older format).
        ''' </summary>
        <DefaultValue(0)>
        Public Property ModuleAddress() As Integer

        ''' <summary>
        ''' 9.CMB編集モデル
        ''' </summary>
        Public Property CombinedModel() As String
            Get
                Return _combinedModel
            End Get
            Set(value As String)
                _combinedModel = value
            End Set
        End Property

        ''' <summary>
        ''' 10.空調機モデル
        ''' </summary>
        Public Property ModelName() As String
            Get
                Return _modelName
            End Get
            Set(value As String)
                _modelName = value
            End Set
        End Property

        ''' <summary>
        ''' 11.空調機名称
        ''' </summary>
        Public Property UnitName() As String
            Get
                Return _unitName
            End Get
            Set(value As String)
                _unitName = value
            End Set
        End Property

        ''' <summary>
        ''' 12.テナント設定:階No
        ''' </summary>
        <DefaultValue(0)>
        Public Property FloorNo() As Integer
            Get
                ' FloorNo, TenantNo and AreaNo have no field initializer and start at the language
                ' default 0, which matches their DefaultValue(0), so 0 is omitted and read back as
                ' 0.
                Return _floorNo
            End Get
            Set(value As Integer)
                _floorNo = value
            End Set
        End Property

        ''' <summary>
        ''' 12.テナント設定:テナントNo
        ''' </summary>
        <DefaultValue(0)>
        Public Property TenantNo() As Integer
            Get
                Return _tenantNo
            End Get
            Set(value As Integer)
                _tenantNo = value
            End Set
        End Property

        ''' <summary>
        ''' 12.テナント設定:エリアNo
        ''' </summary>
        <DefaultValue(0)>
        Public Property AreaNo() As Integer
            Get
                Return _areaNo
            End Get
            Set(value As Integer)
                _areaNo = value
            End Set
        End Property

        ''' <summary>
        ''' 14.空調リモコン兼警報入力 D入力チャンネル
        ''' </summary>
        <DefaultValue(0)>
        Public Property DoorLockChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.DoorLock; 0 is both the initial
                ' value and what GetChannelValue returns for a function it does not map.
                Return _doorLockChannel
            End Get
            Set(value As Integer)
                _doorLockChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 空調リモコン兼警報入力:B入力（電力）
        ''' </summary>
        <DefaultValue(0)>
        Public Property FireAlarmChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.FireAlarm.
                Return _fireAlarmChannel
            End Get
            Set(value As Integer)
                _fireAlarmChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 空調リモコン兼警報入力:B入力（電力量）
        ''' </summary>
        <DefaultValue(0)>
        Public Property PowerMeterChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.PowerMeter.
                Return _powerMeterChannel
            End Get
            Set(value As Integer)
                _powerMeterChannel = value
            End Set
        End Property
        ''' <summary>
        ''' Private backing field declared after its property; XML serialization reads only the
        ''' public property, so the field's position does not affect the file.
        ''' </summary>
        Dim _powerMeterChannel As Integer = 0

        ''' <summary>
        ''' 15.空調リモコン兼警報入力:H入力（停止）
        ''' </summary>
        <DefaultValue(0)>
        Public Property InputStopChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.Stoppage.
                Return _InputStopChannel
            End Get
            Set(value As Integer)
                _InputStopChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 16.空調リモコン兼警報入力:H入力（運転）
        ''' </summary>
        <DefaultValue(0)>
        Public Property InputOperationChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.Operation.
                Return _InputOperationChannel
            End Get
            Set(value As Integer)
                _InputOperationChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 17.俯瞰・操作:H出力（警報）
        ''' </summary>
        <DefaultValue(0)>
        Public Property OutputAlarmChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.UnitAlarmOutput.
                Return _OutputAlarmChannel
            End Get
            Set(value As Integer)
                _OutputAlarmChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 18.空調リモコン兼警報入力:H出力（運転）
        ''' </summary>
        <DefaultValue(0)>
        Public Property OutputOperationChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.OperationOutput.
                Return _OutputOperationChannel
            End Get
            Set(value As Integer)
                _OutputOperationChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 19.空調リモコン兼警報入力:H出力（冷媒漏洩）
        ''' </summary>
        <DefaultValue(0)>
        Public Property OutputRefrigerantLeakChannel() As Integer
            Get
                ' GetChannelValue returns this for IOFunctions.RefrigerantLeakageOutput.
                Return _OutputRefrigerantLeakChannel
            End Get
            Set(value As Integer)
                _OutputRefrigerantLeakChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 20.その他用の電力用積算計量入力
        ''' </summary>
        <DefaultValue(0)>
        Public Property OtherPowerMeterChannel() As Integer
            Get
                ' GetChannelValue has no case that returns this channel, so it is reached only
                ' through this property.
                Return _otherPowerMeterChannel
            End Get
            Set(value As Integer)
                _otherPowerMeterChannel = value
            End Set
        End Property

        ''' <summary>
        ''' 20.その他用の電力用積算計量入力
        ''' </summary>
        Dim _otherPowerMeterChannel As Integer = 0

        ''' <summary>
        ''' 21.室外機No
        ''' </summary>
        Public Property OutdoorUnitNo() As Integer
            Get
                ' Third key in CompareTo, used when InterfaceNo and LineAddress are both equal.
                Return _outdoorUnitNo
            End Get
            Set(value As Integer)
                _outdoorUnitNo = value
            End Set
        End Property

        ''' <summary>
        ''' 21.室外機No
        ''' </summary>
        Dim _outdoorUnitNo As Integer = 0

        ''' <summary>
        ''' No DefaultValue, so it is written to XML even at 0; copied by CopyFrom and
        ''' CloneableClone.
        ''' </summary>
        Public Property LocalSerialNo() As Integer
            Get
                Return _localSerialNo
            End Get
            Set(value As Integer)
                _localSerialNo = value
            End Set
        End Property

        ''' <summary>
        ''' 室外機連番
        ''' </summary>
        <DefaultValue(0)>
        Public Property OutdoorLocalSerialNo() As Integer
            Get
                Return _outdoorLocalSerialNo
            End Get
            Set(value As Integer)
                _outdoorLocalSerialNo = value
            End Set
        End Property

        ''' <summary>
        ''' No DefaultValue, so it is always written to XML; CopyFrom and CloneableClone both copy
        ''' it.
        ''' </summary>
        Public Property RCGroupIndoorNo() As Integer
            Get
                Return _rCGroupIndoorNo
            End Get
            Set(value As Integer)
                _rCGroupIndoorNo = value
            End Set
        End Property

        <DefaultValue(0)>
        Public Property GeneralPurposeInterfaceIndoor() As Double
            Get
                ' Stored and returned as is; CopyFrom and CloneableClone copy it together with
                ' GeneralPurposeInterfaceOutdoor.
                Return _generalPurposeInterfaceIndoor
            End Get
            Set(value As Double)
                _generalPurposeInterfaceIndoor = value
            End Set
        End Property

        <DefaultValue(0)>
        Public Property GeneralPurposeInterfaceOutdoor() As Double
            Get
                Return _generalPurposeInterfaceOutdoor
            End Get
            Set(value As Double)
                _generalPurposeInterfaceOutdoor = value
            End Set
        End Property


        ''' <summary>
        ''' 13.デマンドアラームNo
        ''' </summary>
        <XmlArray("DemandAlarmSetting")>
        <XmlArrayItem("DemandAlarm", GetType(DemandAlarmEntity))>
        Public Property DemandAlarmSetting() As DemandAlarmCollection
            Get
                ' The XmlArray and XmlArrayItem attributes write this collection as a
                ' DemandAlarmSetting element whose items are DemandAlarm elements of type
                ' DemandAlarmEntity.
                Return _demandAlarmSetting
            End Get
            Set(value As DemandAlarmCollection)
                ' Accepts Nothing, but CopyFrom and CloneableClone call Clone on the source's
                ' collection, so copying a unit whose collection was set to Nothing raises
                ' NullReferenceException.
                _demandAlarmSetting = value
            End Set
        End Property

        Public Property ControlLink() As ControlIndoorSetting
            Get
                ' The constructor creates this object, and copying calls Clone on it, so it must
                ' not be set to Nothing on a unit that will be copied.
                Return _ControlLink
            End Get
            Set(value As ControlIndoorSetting)
                _ControlLink = value
            End Set
        End Property

        Public Property DemandControlIndoor() As DemandControlIndoorSetting
            Get
                ' Created in the constructor like ControlLink and copied through its Clone in the
                ' same way.
                Return _DemandControlIndoor
            End Get
            Set(value As DemandControlIndoorSetting)
                _DemandControlIndoor = value
            End Set
        End Property

        ''' <summary>
        ''' 20.馬力データ
        ''' </summary>
        <XmlIgnore>
        Public Property Horsepower() As Double
            Get
                ' XmlIgnore keeps this out of the XML, so after loading from a file it stays 0.0
                ' until code sets it; CopyFrom and CloneableClone still copy it in memory.
                Return _horsepower
            End Get
            Set(value As Double)
                _horsepower = value
            End Set
        End Property

        Public Property GroupType() As Integer
            Get
                ' No DefaultValue, so it is always written to XML even though the field starts at
                ' 0.
                Return _groupType
            End Get
            Set(value As Integer)
                _groupType = value
            End Set
        End Property

        ''' <summary>
        ''' 22.返送選択
        ''' </summary>
        <DefaultValue(1)>
        Public Property ReturnSetting() As Integer
            Get
                ' The field starts at 1 to match DefaultValue(1): a value of 1 is left out of the
                ' XML and restored by the initializer on load, so the two must be changed
                ' together.
                Return _returnSetting
            End Get
            Set(value As Integer)
                _returnSetting = value
            End Set
        End Property

        <DefaultValue("")>
        Public Property Note() As String
            Get
                ' The initializer String.Empty matches DefaultValue(""), so an empty note is
                ' omitted from the XML and read back as empty.
                Return _note
            End Get
            Set(value As String)
                _note = value
            End Set
        End Property

        ''' <summary>
        ''' 容量自動選定
        ''' </summary>
        ''' <remarks>
        ''' true : 自動検索（既存データ）
        ''' false : 手動検索（+++オーダーの設定)
        ''' </remarks>
        <DefaultValue(False)>
        Public Property CapacityAuto() As Boolean
            Get
                ' False is both the initializer and the DefaultValue, so only True is written to
                ' the XML.
                Return _capacityAuto
            End Get
            Set(value As Boolean)
                _capacityAuto = value
            End Set
        End Property

        ''' <summary>
        ''' 使用した場合のキー
        ''' </summary>
        <DefaultValue("")>
        Public Property DrawKey() As String
            Get
                ' An empty key matches DefaultValue("") and is omitted from the XML; DrawParentKey
                ' below works the same way.
                Return _drawKey
            End Get
            Set(value As String)
                _drawKey = value
            End Set
        End Property

        ''' <summary>
        ''' 親
        ''' </summary>
        <DefaultValue("")>
        Public Property DrawParentKey() As String
            Get
                Return _drawParentKey
            End Get
            Set(value As String)
                _drawParentKey = value
            End Set
        End Property

        ''' <summary>
        ''' 列インデックス
        ''' </summary>
        <DefaultValue(0)>
        Public Property Column() As Integer
            Get
                ' Column, Row and ChildIndex start at 0, their DefaultValue, and are copied by
                ' CopyFrom and CloneableClone with the two keys.
                Return _column
            End Get
            Set(value As Integer)
                _column = value
            End Set
        End Property

        ''' <summary>
        ''' 行インデックス
        ''' </summary>
        <DefaultValue(0)>
        Public Property Row() As Integer
            Get
                Return _row
            End Get
            Set(value As Integer)
                _row = value
            End Set
        End Property

        ''' <summary>
        ''' 子コレクションインデックス
        ''' </summary>
        <DefaultValue(0)>
        Public Property ChildIndex() As Integer
            Get
                Return _childIndex
            End Get
            Set(value As Integer)
                _childIndex = value
            End Set
        End Property

        ''' <summary>
        ''' 室外機No
        ''' </summary>
        <DefaultValue(0)>
        Public Property DrawOutdoorUnitNo() As Integer
            Get
                Return _drawOutdoorUnitNo
            End Get
            Set(value As Integer)
                _drawOutdoorUnitNo = value
            End Set
        End Property

        ''' <summary>
        ''' 分岐No
        ''' </summary>
        <DefaultValue(1)>
        Public Property Branch() As Integer
            Get
                ' Starts at 1 to match DefaultValue(1); as with ReturnSetting, the initializer and
                ' the attribute must stay equal.
                Return _branch
            End Get
            Set(value As Integer)
                _branch = value
            End Set
        End Property

        ''' <summary>
        ''' 室
        ''' </summary>
        <DefaultValue("")>
        Public Property Room() As String
            Get
                Return _room
            End Get
            Set(value As String)
                _room = value
            End Set
        End Property

        ''' <summary>
        ''' 階
        ''' </summary>
        <DefaultValue("")>
        Public Property Floor() As String
            Get
                Return _floor
            End Get
            Set(value As String)
                _floor = value
            End Set
        End Property

        ''' <summary>
        ''' 冷房時室内乾球温度(℃)
        ''' </summary>
        <DefaultValue(0)>
        Public Property CoolingDry() As Double
            Get
                ' CoolingDry through AirFlowVariation are plain Double values with
                ' DefaultValue(0); a 0 is omitted from the XML and comes back as 0 from the field
                ' initializer.
                Return _coolingDry
            End Get
            Set(value As Double)
                _coolingDry = value
            End Set
        End Property

        ''' <summary>
        ''' 冷房時室内湿球温度(℃)
        ''' </summary>
        <DefaultValue(0)>
        Public Property CoolingWet() As Double
            Get
                Return _coolingWet
            End Get
            Set(value As Double)
                _coolingWet = value
            End Set
        End Property

        ''' <summary>
        ''' 暖房時室内湿球温度(℃)
        ''' </summary>
        <DefaultValue(0)>
        Public Property HeatingWet() As Double
            Get
                Return _heatingWet
            End Get
            Set(value As Double)
                _heatingWet = value
            End Set
        End Property

        ''' <summary>
        ''' 室内相対湿度(%)
        ''' </summary>
        <DefaultValue(0)>
        Public Property RoomHumidity() As Double
            Get
                Return _roomHumidity
            End Get
            Set(value As Double)
                _roomHumidity = value
            End Set
        End Property

        ''' <summary>
        ''' 冷却能力(Kw)
        ''' </summary>
        <DefaultValue(0)>
        Public Property CoolingCapacity() As Double
            Get
                Return _coolingCapacity
            End Get
            Set(value As Double)
                _coolingCapacity = value
            End Set
        End Property

        ''' <summary>
        ''' 顕熱能力(Kw)
        ''' </summary>
        <DefaultValue(0)>
        Public Property SensibleCapacity() As Double
            Get
                Return _sensibleCapacity
            End Get
            Set(value As Double)
                _sensibleCapacity = value
            End Set
        End Property

        ''' <summary>
        ''' 加熱能力(Kw)
        ''' </summary>
        <DefaultValue(0)>
        Public Property HeatingCapacity() As Double
            Get
                Return _heatingCapacity
            End Get
            Set(value As Double)
                _heatingCapacity = value
            End Set
        End Property

        ''' <summary>
        ''' 配管相当長(m)
        ''' </summary>
        <DefaultValue(0)>
        Public Property EquivalentToOutdoorLength() As Double
            Get
                Return _equivalentToOutdoorLength
            End Get
            Set(value As Double)
                _equivalentToOutdoorLength = value
            End Set
        End Property

        ''' <summary>
        ''' 配管相当長(一番遠い分岐まで)(m)
        ''' </summary>
        <DefaultValue(0)>
        Public Property EquivalentToBranchLength() As Double
            Get
                Return _equivalentToBranchLength
            End Get
            Set(value As Double)
                _equivalentToBranchLength = value
            End Set
        End Property

        ''' <summary>
        ''' 配管実長(m)
        ''' </summary>
        <DefaultValue(0)>
        Public Property ActualToOutdoorLength() As Double
            Get
                Return _actualToOutdoorLength
            End Get
            Set(value As Double)
                _actualToOutdoorLength = value
            End Set
        End Property

        ''' <summary>
        ''' 配管実長(一番遠い分岐まで)(m)
        ''' </summary>
        <DefaultValue(0)>
        Public Property ActualToBranchLength() As Double
            Get
                Return _actualToBranchLength
            End Get
            Set(value As Double)
                _actualToBranchLength = value
            End Set
        End Property

        ''' <summary>
        ''' 高低差(m)
        ''' </summary>
        <DefaultValue(0)>
        Public Property HeightDiff() As Double
            Get
                Return _heightDiff
            End Get
            Set(value As Double)
                _heightDiff = value
            End Set
        End Property

        ''' <summary>
        ''' 風速(m/s)
        ''' </summary>
        <DefaultValue(0)>
        Public Property AirFlowSpeed() As Double
            Get
                Return _airFlowSpeed
            End Get
            Set(value As Double)
                _airFlowSpeed = value
            End Set
        End Property

        ''' <summary>
        ''' 風量(m3/min)
        ''' </summary>
        <DefaultValue(0)>
        Public Property AirFlowVolume() As Double
            Get
                Return _airFlowVolume
            End Get
            Set(value As Double)
                _airFlowVolume = value
            End Set
        End Property

        Public Property ErvAirFlowVolume() As Double?
            Get
                ' No DefaultValue is given, and Nothing stands for an absent value; the
                ' constructor, CopyFrom and CloneableClone keep Nothing as Nothing.
                Return _ErvAirFlowVolume
            End Get
            Set(value As Double?)
                _ErvAirFlowVolume = value
            End Set
        End Property

        ''' <summary>
        ''' 風速変動率(%)
        ''' </summary>
        <DefaultValue(0)>
        Public Property AirFlowVariation() As Double
            Get
                Return _airFlowVariation
            End Get
            Set(value As Double)
                _airFlowVariation = value
            End Set
        End Property

        ''' <summary>
        ''' リモコンNo1
        ''' </summary>
        <DefaultValue(0)>
        Public Property RemoteControl1No() As Integer
            Get
                Return _remoteControl1No
            End Get
            Set(value As Integer)
                _remoteControl1No = value
            End Set
        End Property

        ''' <summary>
        ''' リモコンNo2
        ''' </summary>
        <DefaultValue(0)>
        Public Property RemoteControl2No() As Integer
            Get
                Return _remoteControl2No
            End Get
            Set(value As Integer)
                _remoteControl2No = value
            End Set
        End Property

        ''' <summary>
        ''' 副次製品区分
        ''' </summary>
        ''' <remarks>
        ''' true : 副次製品
        ''' false : メイン製品
        ''' </remarks>
        <DefaultValue(False)>
        Public Property IsPmv() As Boolean
            Get
                ' Starts False to match its DefaultValue; PmvPosition, PmvLength and PmvHeight
                ' below likewise start at their DefaultValue of 0.
                Return _isPmv
            End Get
            Set(value As Boolean)
                _isPmv = value
            End Set
        End Property

        ''' <summary>
        ''' 副次製品:位置区分
        ''' </summary>
        <DefaultValue(0)>
        Public Property PmvPosition() As Integer
            Get
                Return _pmvPosition
            End Get
            Set(value As Integer)
                _pmvPosition = value
            End Set
        End Property

        ''' <summary>
        ''' 副次製品:長さ(mm)
        ''' </summary>
        <DefaultValue(0)>
        Public Property PmvLength() As Double
            Get
                Return _pmvLength
            End Get
            Set(value As Double)
                _pmvLength = value
            End Set
        End Property

        ''' <summary>
        ''' 副次製品:高さ(mm)
        ''' </summary>
        <DefaultValue(0)>
        Public Property PmvHeight() As Double
            Get
                Return _pmvHeight
            End Get
            Set(value As Double)
                _pmvHeight = value
            End Set
        End Property

        ''' <summary>
        ''' 暖房補完ヒータ
        ''' </summary>
        ''' <remarks>true : 補完ヒータあり false : なし</remarks>
        <DefaultValue(False)>
        <XmlElement("IsHeater")>
        Public Property HasHeater() As Boolean
            Get
                ' Saved under the element name IsHeater through the XmlElement attribute, so
                ' renaming this property does not change the XML name.
                Return _hasHeater
            End Get
            Set(value As Boolean)
                _hasHeater = value
            End Set
        End Property

        <DefaultValue(0R)>
        Public Property HeaterVolume() As Double
            Get
                ' DefaultValue(0R) is given as a Double to match the property type, so a volume of
                ' 0.0 is omitted from the XML.
                Return _HeaterVolume
            End Get
            Set(value As Double)
                _HeaterVolume = value
            End Set
        End Property

        ''' <summary>
        ''' 加湿器
        ''' </summary>
        ''' <remarks>true:あり false:なし</remarks>
        <DefaultValue(False)>
        Public Property IsHumidifier() As Boolean
            Get
                Return _isHumidifier
            End Get
            Set(value As Boolean)
                _isHumidifier = value
            End Set
        End Property

        ''' <summary>
        ''' 加湿器No
        ''' </summary>
        <DefaultValue(0)>
        Public Property HumidifierNo() As Integer
            Get
                Return _humidifierNo
            End Get
            Set(value As Integer)
                _humidifierNo = value
            End Set
        End Property

        ''' <summary>
        ''' 風量(原数)
        ''' </summary>
        <DefaultValue(4)>
        Public Property FanSpeed() As Integer
            Get
                ' Starts at 4 to match DefaultValue(4); changing one without the other changes
                ' what an omitted element reads back as.
                Return _fanSpeed
            End Get
            Set(value As Integer)
                _fanSpeed = value
            End Set
        End Property

        ''' <summary>
        ''' オプション付属品
        ''' </summary>
        <XmlArrayItem("Accessory", GetType(KeyValueEntity))>
        <DefaultValue(GetType(KeyValueCollection), "Nothing")>
        Public ReadOnly Property Accessories() As KeyValueCollection
            Get
                ' Having no setter, the collection can only be changed through the object returned
                ' here; CopyFrom replaces the field itself, so a reference taken before a CopyFrom
                ' no longer follows this unit.
                Return _accessories
            End Get
        End Property

        ''' <summary>
        ''' 全空調機番号(連番)
        ''' </summary>
        Public ReadOnly Property AcNo() As Integer
            Get
                ' A child unit reports its parent's number and a parent reports its own ModelID;
                ' for example, ParentID 5 gives AcNo 5, while ParentID 0 with ModelID 12 gives 12.
                If Not IsParent Then
                    Return ParentID
                Else
                    Return ModelID
                End If
            End Get
        End Property

        Public ReadOnly Property IsParent() As Boolean
            Get
                ' Parenthood is read from ParentID alone: any nonzero ParentID, whether or not
                ' another unit has that ModelID, makes this unit a child.
                Return (ParentID = 0)
            End Get
        End Property

        Public ReadOnly Property IsMulti() As Boolean
            Get
                ' Starts False and becomes True only in the listed case; Exit Select leaves the
                ' Select without checking further.
                Dim flag As Boolean = False
                Select Case (UnitType)
                    ' These ten unit types yield True; a unit type not listed here yields False.
                    Case UnitTypes.MiniSMMS, UnitTypes.SMMS, UnitTypes.SHRM, UnitTypes.SMMSI, UnitTypes.SHRMI, UnitTypes.SMMSE, UnitTypes.SHRME, UnitTypes.MiniSMMSE, UnitTypes.SMMS7, UnitTypes.SMMSU
                        flag = True
                        Exit Select
                    Case Else

                        Exit Select
                End Select
                Return flag
            End Get
        End Property

        ''' <summary>
        ''' 個別手入力モデル
        ''' </summary>
        ''' <remarks>フルカラー空調選定ソフトにおいて、スポット選定の空調機種コード「その他・・・・」</remarks>
        Public ReadOnly Property IsCustom As Boolean
            Get
                ' Depends only on UnitType being DI_SDI; no other field is consulted.
                Return UnitType = UnitTypes.DI_SDI
            End Get
        End Property

        ''' <summary>
        ''' 個別汎用機
        ''' </summary>
        ''' <remarks>フルカラー空調選定ソフトにおいて、スポット選定の空調機種コード「汎用・・・・」</remarks>
        Public ReadOnly Property IsGeneric As Boolean
            Get
                ' True only when UnitType equals UnitTypes.Other; no other field is consulted.
                Return UnitType = UnitTypes.Other
            End Get
        End Property

        ''' <summary>
        ''' ファイル書き込み可否
        ''' </summary>
        <DefaultValue(1)>
        Public Property FileWrite() As Permissions
            Get
                ' Copied by CopyFrom and CloneableClone, so a copy keeps the source's write
                ' permission; its DefaultValue is given as the number 1.
                Return _fileWrite
            End Get
            Set(value As Permissions)
                _fileWrite = value
            End Set
        End Property

        <DefaultValue(0)>
        Public Property ObjectSerialNo() As Integer
            Get
                ' Copied by both CopyFrom and CloneableClone, unlike UniqueID, so a copy shares
                ' the source's ObjectSerialNo.
                Return _ObjectSerialNo
            End Get
            Set(value As Integer)
                _ObjectSerialNo = value
            End Set
        End Property
        ''' <summary>
        ''' Private backing field declared after its property; XML serialization reads only the
        ''' public property.
        ''' </summary>
        Dim _ObjectSerialNo As Integer = 0

        ''' <summary>
        ''' Number that tells the unit apart for good (0 until numbered). Clone and CopyFrom leave it
        ''' out, so a copy is a new unit that gets its own number.
        ''' </summary>
        <DefaultValue(0)>
        Public Property UniqueID() As Integer

#End Region

#Region "コンストラクタ"

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        Public Sub New()
            ' Chains to New(String.Empty), so a unit made this way, including one made by XML
            ' deserialization or by CloneableClone, starts with an empty Name.
            Me.New(String.Empty)
        End Sub

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="name">ビル、フロア、テナント、エリア等の名称</param>
        Public Sub New(name As String)
            ' ZoneComponent stores name as the Name; its other fields start from their
            ' initializers: DemandNo 0, SubTotalZoneLevel 3, TallyClassification Tenant.
            MyBase.New(name)
            ' Creating the nested settings here means a new unit never holds Nothing for
            ' ControlLink, DemandAlarmSetting or DemandControlIndoor, which CopyFrom and
            ' CloneableClone rely on when they call Clone.
            ControlLink = New ControlIndoorSetting
            ' Repeats the field defaults explicitly: no ERV air flow, heater volume 0 and
            ' ObjectSerialNo 0.
            ErvAirFlowVolume = Nothing
            HeaterVolume = 0R
            ObjectSerialNo = 0
            DemandAlarmSetting = New DemandAlarmCollection
            DemandControlIndoor = New DemandControlIndoorSetting
        End Sub

#End Region

#Region "Publicメソッド"

        ''' <summary>
        ''' コレクション要素追加処理
        ''' </summary>
        ''' <param name="component"></param>
        Public Overrides Sub Add(component As ZoneComponent)

        End Sub

        ''' <summary>
        ''' コレクション要素削除処理
        ''' </summary>
        ''' <param name="component"></param>
        Public Overrides Sub Remove(component As ZoneComponent)

        End Sub

        ''' <summary>
        ''' コレクション要素全削除処理
        ''' </summary>
        Public Overrides Sub RemoveAll()

        End Sub


        ''' <summary>
        ''' ツリー展開処理
        ''' </summary>
        ''' <param name="node">Treeノード</param>
        Public Overrides Sub Enumerate(node As TreeNode)

        End Sub

        ''' <summary>
        ''' コピー処理
        ''' </summary>
        ''' <param name="source"></param>
        Public Sub CopyFrom(source As IndoorSetting)
            ' Overwrites this unit's own values with source's, reading source through its
            ' properties; a Nothing source raises NullReferenceException on the first read. Name,
            ' DemandNo, SubTotalZoneLevel, TallyClassification and UniqueID are left as they were
            ' on this unit, whereas CloneableClone does copy DemandNo, SubTotalZoneLevel and
            ' TallyClassification.
            Me._server = source.Server
            Me._interfaceNo = source.InterfaceNo
            ' TccLinkDecisionType and ModuleAddress are auto-implemented, so they are assigned
            ' through their properties, as ConnectRemoteControl is further down.
            Me.TccLinkDecisionType = source.TccLinkDecisionType
            Me.ModuleAddress = source.ModuleAddress
            Me._centralAddress = source.CentralAddress
            Me._lineAddress = source.LineAddress
            Me._modelNo = source.ModelNo
            Me._modelID = source.ModelID
            Me._parentID = source.ParentID
            Me._combinedModel = source.CombinedModel
            Me._modelName = source.ModelName
            Me._unitName = source.UnitName
            Me._floorNo = source.FloorNo
            Me._tenantNo = source.TenantNo
            Me._areaNo = source.AreaNo
            Me._doorLockChannel = source.DoorLockChannel
            Me._fireAlarmChannel = source.FireAlarmChannel
            Me._powerMeterChannel = source.PowerMeterChannel
            ' These five channels go through their setters instead of their fields; the setters
            ' only store the value, so the result is the same.
            Me.InputStopChannel = source.InputStopChannel
            Me.InputOperationChannel = source.InputOperationChannel
            Me.OutputAlarmChannel = source.OutputAlarmChannel
            Me.OutputOperationChannel = source.OutputOperationChannel
            Me.OutputRefrigerantLeakChannel = source.OutputRefrigerantLeakChannel
            Me._otherPowerMeterChannel = source.OtherPowerMeterChannel
            Me._outdoorUnitNo = source.OutdoorUnitNo
            Me._fileWrite = source.FileWrite

            Me._unitType = source.UnitType
            Me._modelType = source.ModelType
            Me._capacityNo = source.CapacityNo
            Me._localSerialNo = source.LocalSerialNo
            Me._outdoorLocalSerialNo = source.OutdoorLocalSerialNo
            Me._rCGroupIndoorNo = source.RCGroupIndoorNo
            Me._generalPurposeInterfaceIndoor = source.GeneralPurposeInterfaceIndoor
            Me._generalPurposeInterfaceOutdoor = source.GeneralPurposeInterfaceOutdoor

            ' Takes the result of the collection's Clone instead of the source's reference, and
            ' needs source.DemandAlarmSetting to be non-Nothing; the same holds for ControlLink,
            ' DemandControlIndoor and Accessories below.
            Me._demandAlarmSetting = source.DemandAlarmSetting.Clone

            Me.ControlLink = source.ControlLink.Clone
            Me.DemandControlIndoor = source.DemandControlIndoor.Clone
            Me.ConnectRemoteControl = source.ConnectRemoteControl
            Me._horsepower = source.Horsepower
            Me._groupType = source.GroupType
            Me._returnSetting = source.ReturnSetting
            Me._note = source.Note
            Me._capacityAuto = source.CapacityAuto
            Me._drawKey = source.DrawKey
            Me._drawParentKey = source.DrawParentKey
            Me._column = source.Column
            Me._row = source.Row
            Me._childIndex = source.ChildIndex
            Me._drawOutdoorUnitNo = source.DrawOutdoorUnitNo

            Me._branch = source.Branch
            Me._room = source.Room
            Me._floor = source.Floor
            Me._coolingDry = source.CoolingDry
            Me._coolingWet = source.CoolingWet
            Me._heatingWet = source.HeatingWet
            Me._roomHumidity = source.RoomHumidity
            Me._coolingCapacity = source.CoolingCapacity
            Me._sensibleCapacity = source.SensibleCapacity
            Me._heatingCapacity = source.HeatingCapacity
            Me._equivalentToOutdoorLength = source.EquivalentToOutdoorLength
            Me._equivalentToBranchLength = source.EquivalentToBranchLength
            Me._actualToOutdoorLength = source.ActualToOutdoorLength
            Me._actualToBranchLength = source.ActualToBranchLength
            Me._heightDiff = source.HeightDiff
            Me._airFlowSpeed = source.AirFlowSpeed
            Me._airFlowVolume = source.AirFlowVolume
            ' The nullable value is assigned as is, so a source without an ERV air flow leaves
            ' this unit with Nothing too.
            Me.ErvAirFlowVolume = source.ErvAirFlowVolume
            Me._airFlowVariation = source.AirFlowVariation
            Me._remoteControl1No = source.RemoteControl1No
            Me._remoteControl2No = source.RemoteControl2No
            Me._isPmv = source.IsPmv
            Me._pmvPosition = source.PmvPosition
            Me._pmvLength = source.PmvLength
            Me._pmvHeight = source.PmvHeight
            Me._hasHeater = source.HasHeater
            Me.HeaterVolume = source.HeaterVolume
            Me._isHumidifier = source.IsHumidifier
            Me._humidifierNo = source.HumidifierNo
            Me._fanSpeed = source.FanSpeed
            ' Puts a new collection object in the field instead of refilling the old one, unlike
            ' CloneableClone, which adds into the new unit's existing collection.
            Me._accessories = source.Accessories.Clone
            ' ObjectSerialNo is copied while UniqueID is not, so after the copy both units share
            ' an ObjectSerialNo but each keeps its own UniqueID.
            Me.ObjectSerialNo = source.ObjectSerialNo
        End Sub

        ''' <summary>
        ''' コピー処理
        ''' </summary>
        ''' <param name="source">コピー元</param>
        ''' <remarks>
        ''' CopyFrom メソッドを使用してください。
        ''' </remarks>
        <Obsolete("CopyFrom を使用してください")>
        Public Sub SetValues(source As IndoorSetting)
            ' Only forwards to CopyFrom, so the two behave the same.
            CopyFrom(source)
        End Sub

#End Region

#Region "Protectedメソッド"

        ''' <summary>
        ''' クローン処理
        ''' </summary>
        ''' <returns></returns>
        Protected Overrides Function CloneableClone() As Object
            ' Builds the copy with the parameterless constructor, which gives it an empty Name and
            ' fresh nested settings, then sets private fields directly in the object initializer.
            ' This is allowed because the code is inside the same class. The constructor's nested
            ' objects are replaced by the Clone results of this unit's own, and UniqueID stays 0
            ' on the copy.
            Dim result As IndoorSetting = New IndoorSetting With {
                .DemandNo = Me.DemandNo,
                .SubTotalZoneLevel = Me.SubTotalZoneLevel,
                .TallyClassification = Me.TallyClassification,
                ._server = Me._server,
                .TccLinkDecisionType = Me.TccLinkDecisionType,
                .ModuleAddress = Me.ModuleAddress,
                ._interfaceNo = Me._interfaceNo,
                ._centralAddress = Me._centralAddress,
                ._lineAddress = Me._lineAddress,
                ._modelNo = Me._modelNo,
                ._modelID = Me._modelID,
                ._parentID = Me._parentID,
                ._combinedModel = Me._combinedModel,
                ._modelName = Me._modelName,
                ._unitName = Me._unitName,
                ._floorNo = Me._floorNo,
                ._tenantNo = Me._tenantNo,
                ._areaNo = Me._areaNo,
                ._doorLockChannel = Me._doorLockChannel,
                ._fireAlarmChannel = Me._fireAlarmChannel,
                ._powerMeterChannel = Me._powerMeterChannel,
                .InputStopChannel = Me.InputStopChannel,
                .InputOperationChannel = Me.InputOperationChannel,
                .OutputAlarmChannel = Me.OutputAlarmChannel,
                .OutputOperationChannel = Me.OutputOperationChannel,
                .OutputRefrigerantLeakChannel = Me.OutputRefrigerantLeakChannel,
                ._otherPowerMeterChannel = Me._otherPowerMeterChannel,
                ._outdoorUnitNo = Me._outdoorUnitNo,
                ._localSerialNo = Me._localSerialNo,
                ._outdoorLocalSerialNo = Me._outdoorLocalSerialNo,
                ._fileWrite = Me._fileWrite,
                ._unitType = Me._unitType,
                ._modelType = Me._modelType,
                ._capacityNo = Me._capacityNo,
                ._capacityAuto = Me._capacityAuto,
                ._rCGroupIndoorNo = Me._rCGroupIndoorNo,
                ._generalPurposeInterfaceIndoor = Me._generalPurposeInterfaceIndoor,
                ._generalPurposeInterfaceOutdoor = Me._generalPurposeInterfaceOutdoor,
                ._demandAlarmSetting = Me._demandAlarmSetting.Clone,
                ._ControlLink = Me.ControlLink.Clone,
                ._DemandControlIndoor = Me.DemandControlIndoor.Clone,
                ._horsepower = Me._horsepower,
                ._groupType = Me._groupType,
                ._returnSetting = Me._returnSetting,
                ._note = Me._note,
                ._drawKey = Me._drawKey,
                ._drawParentKey = Me._drawParentKey,
                ._column = Me._column,
                ._row = Me._row,
                ._childIndex = Me._childIndex,
                ._drawOutdoorUnitNo = Me._drawOutdoorUnitNo,
                ._branch = Me._branch,
                ._room = Me._room,
                ._floor = Me._floor,
                ._coolingDry = Me._coolingDry,
                ._coolingWet = Me._coolingWet,
                ._heatingWet = Me._heatingWet,
                ._roomHumidity = Me._roomHumidity,
                ._coolingCapacity = Me._coolingCapacity,
                ._sensibleCapacity = Me._sensibleCapacity,
                ._heatingCapacity = Me._heatingCapacity,
                ._equivalentToOutdoorLength = Me._equivalentToOutdoorLength,
                ._equivalentToBranchLength = Me._equivalentToBranchLength,
                ._actualToOutdoorLength = Me._actualToOutdoorLength,
                ._actualToBranchLength = Me._actualToBranchLength,
                ._heightDiff = Me._heightDiff,
                ._airFlowSpeed = Me._airFlowSpeed,
                ._airFlowVolume = Me._airFlowVolume,
                ._ErvAirFlowVolume = Me.ErvAirFlowVolume,
                ._airFlowVariation = Me._airFlowVariation,
                ._remoteControl1No = Me._remoteControl1No,
                ._remoteControl2No = Me._remoteControl2No,
                ._isPmv = Me._isPmv,
                ._pmvPosition = Me._pmvPosition,
                ._pmvLength = Me._pmvLength,
                ._pmvHeight = Me._pmvHeight,
                ._hasHeater = Me._hasHeater,
                ._HeaterVolume = Me.HeaterVolume,
                ._isHumidifier = Me._isHumidifier,
                ._humidifierNo = Me._humidifierNo,
                ._fanSpeed = Me._fanSpeed,
                .ConnectRemoteControl = Me.ConnectRemoteControl
                }
            ' The new unit keeps the collection object its field initializer created and has the
            ' cloned accessories added to it with AddRange.
            result._accessories.AddRange(Me._accessories.Clone)
            ' Set through the property after the initializer; as with CopyFrom, the clone shares
            ' ObjectSerialNo but not UniqueID.
            result.ObjectSerialNo = Me.ObjectSerialNo
            ' Returned as Object; ZoneComponent.Clone casts it to ZoneComponent, and callers can
            ' cast it further to IndoorSetting.
            Return result
        End Function

#End Region

#Region "IComparable"

        ''' <summary>
        ''' 比較処理
        ''' </summary>
        ''' <param name="obj"></param>
        ''' <returns></returns>
        Public Overloads Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            ' TypeOf Nothing Is IndoorSetting is False, so a Nothing argument ends here as
            ' ArgumentException, not the ArgumentNullException that the typed overload throws.
            If Not TypeOf obj Is IndoorSetting Then
                Throw New ArgumentException("obj")
            End If
            ' DirectCast gives the argument the static type IndoorSetting, so overload resolution
            ' picks the typed CompareTo instead of calling this one again.
            Return Me.CompareTo(DirectCast(obj, IndoorSetting))
        End Function

        ''' <summary>
        ''' 比較処理
        ''' </summary>
        ''' <param name="other">比較対象</param>
        ''' <returns>
        ''' 自身が引数より小さい場合 : 負の値
        ''' 自身が引数と等しい場合 : 0
        ''' 自身が引数より大きい場合 : 正の値
        ''' </returns>
        ''' <exception cref="ArgumentNullException">
        ''' other が null の場合、スローされます。
        ''' </exception>
        Public Overloads Function CompareTo(other As IndoorSetting) As Integer
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Keys are compared in a fixed order: InterfaceNo, LineAddress, OutdoorUnitNo,
            ' ModelNo, then ModelID. The first key that differs decides, and the sign of the
            ' difference gives the order.
            If Me.InterfaceNo <> other.InterfaceNo Then
                ' For example, InterfaceNo 1 with LineAddress 2 against InterfaceNo 1 with
                ' LineAddress 5 ties on the interface, and the next check returns 2 - 5 = -3, so
                ' the first unit sorts first.
                Return Me.InterfaceNo - other.InterfaceNo
            End If
            If Me.LineAddress <> other.LineAddress Then
                Return Me.LineAddress - other.LineAddress
            End If
            If Me.OutdoorUnitNo <> other.OutdoorUnitNo Then
                Return Me.OutdoorUnitNo - other.OutdoorUnitNo
            End If
            If Me.ModelNo <> other.ModelNo Then
                Return Me.ModelNo - other.ModelNo
            End If
            ' All earlier keys are equal here, so ModelID decides; 0 is returned only when all
            ' five keys match, which does not require the two units to be the same object.
            Return Me.ModelID - other.ModelID
        End Function

#End Region

#Region "Object"

        ''' <summary>
        '''文字列へ変換
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function ToString() As String
            ' Returns UnitName, not the Name held by ZoneComponent, so anything that shows the
            ' unit through ToString shows its unit name.
            Return UnitName
        End Function

#End Region

#Region "その他"

        Public Function GetChannelValue(ioFunction As IOFunctions) As Integer
            ' Each listed function returns the channel stored for it; a channel that was never
            ' assigned returns 0.
            Select Case ioFunction
                Case IOFunctions.FireAlarm
                    Return Me.FireAlarmChannel
                Case IOFunctions.DoorLock
                    Return Me.DoorLockChannel
                Case IOFunctions.PowerMeter
                    Return Me.PowerMeterChannel
                Case IOFunctions.Stoppage
                    Return Me.InputStopChannel
                Case IOFunctions.Operation
                    Return Me.InputOperationChannel
                Case IOFunctions.UnitAlarmOutput
                    Return Me.OutputAlarmChannel
                Case IOFunctions.OperationOutput
                    Return Me.OutputOperationChannel
                Case IOFunctions.RefrigerantLeakageOutput
                    Return Me.OutputRefrigerantLeakChannel
                ' Any IOFunctions value not listed above returns 0, which is also the initial
                ' value of every channel, so the result alone does not tell an unmapped function
                ' from an unassigned channel.
                Case Else
                    Return 0
            End Select
        End Function

#End Region

    End Class

End Namespace
