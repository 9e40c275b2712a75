' Holds a project's option set: a name and a string key, five option groups (view, conditions,
' specification, output and frame), a central numbering flag and a series of last-used numbers.
' The groups are created with the instance, so they are not Nothing until replaced. Clone
' delegates to DeepClone, which builds a new instance and copies every member declared here. It
' takes each group from the group's own Clone and copies the scalars by value. Only Name, Guid and
' LastObjectSerialNo carry DefaultValue, so XmlSerializer omits those three at their defaults,
' while the other integer and Boolean members are always written.
Imports VALRIVIA.Framework
Imports Midarel.Entity

Imports System.Xml.Serialization

Namespace Entity
''' <summary>
''' オプション情報を表現する情報を提供します。
''' </summary>
''' <remarks></remarks>
Public Class OptionEntity
    Inherits AbstractEntity

#Region "フィールド"
    ''' <summary>
    ''' Each group is created here so that DeepClone can call Clone on it; setting any group to
    ''' Nothing makes DeepClone throw a NullReferenceException.
    ''' </summary>
    Private _view As New ViewOptionEntity()
    Private _condition As New ConditionEntity()
    Private _specify As New SpecifyOptionEntity()
    Private _output As New OutputOptionEntity()
    Private _frame As New FrameOptionEntity()
    ''' <summary>
    ''' Only stores the choice; no member of this class reads it.
    ''' </summary>
    Private _centralAddresCheck As Boolean = False
    ''' <summary>
    ''' These two counters are strings starting at "0", unlike the Integer counters below; nothing
    ''' here parses them, so any string is accepted and copied as is.
    ''' </summary>
    Private _lastLocalIndoorSerialNo As String = "0"
    Private _lastOutdoorUnitNo As String = "0"
    Private _lastPowerMeterSerialNo As Integer = 0
    ''' <summary>
    ''' The Integer counters start at 0 and are plain storage; no member of this class advances
    ''' them, so the new value has to be written back through the property.
    ''' </summary>
    Private _lastFloorNameNo As Integer = 0
    Private _lastAreaNameNo As Integer = 0
    Private _lastMonthlyReportTenantNameNo As Integer = 0
    Private _lastTenantNameNo As Integer = 0
    Private _lastEquipmentNo As Integer = 0
    Private _Name As String = ""
    ''' <summary>
    ''' A plain String rather than a System.Guid value; nothing in this class generates it or checks
    ''' that it is unique.
    ''' </summary>
    Private _Guid As String = ""
    ''' <summary>
    ''' This is the only counter with DefaultValue(0), so it is the only one left out of XML output
    ''' when it is 0.
    ''' </summary>
    Private _LastObjectSerialNo As Integer = 0
#End Region
#Region "プロパティ"

    ''' <summary>
    ''' オプションの名称を取得、または設定します。
    ''' </summary>
    ''' <value>オプション名</value>
    ''' <returns>オプション名</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    ''' <summary>
    ''' 管理のため一意となるキーを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property Guid() As String
        Get
            Return _Guid
        End Get
        Set(ByVal value As String)
            _Guid = value
        End Set
    End Property

    ''' <summary>
    ''' 図面特有のオプションの設定を表す情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>図面オプション情報</value>
    ''' <returns>図面オプション情報</returns>
    ''' <remarks></remarks>
    Public Property View() As ViewOptionEntity
        Get
            Return _view
        End Get
        Set(ByVal value As ViewOptionEntity)
            _view = value
        End Set
    End Property

    ''' <summary>
    ''' 条件の設定を表す情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>条件の設定を表す値</value>
    ''' <returns>条件の設定を表す値</returns>
    ''' <remarks></remarks>
    Public Property Condition() As ConditionEntity
        Get
            Return _condition
        End Get
        Set(ByVal value As ConditionEntity)
            _condition = value
        End Set
    End Property

    ''' <summary>
    ''' 指定の設定を表す情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>指定の設定を表す情報</value>
    ''' <returns>指定の設定を表す情報</returns>
    ''' <remarks></remarks>
    Public Property Specify() As SpecifyOptionEntity
        Get
            Return _specify
        End Get
        Set(ByVal value As SpecifyOptionEntity)
            _specify = value
        End Set
    End Property

    ''' <summary>
    ''' 出力設定を表す情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>出力設定を表す情報</value>
    ''' <returns>出力設定を表す情報</returns>
    ''' <remarks></remarks>
    Public Property Output() As OutputOptionEntity
        Get
            Return _output
        End Get
        Set(ByVal value As OutputOptionEntity)
            _output = value
        End Set
    End Property

    ''' <summary>
    ''' 枠線の設定を表す値を取得、または設定を行います。
    ''' </summary>
    ''' <value>枠線設定を表す情報</value>
    ''' <returns>枠線設定を表す情報</returns>
    ''' <remarks></remarks>
    Public Property Frame() As FrameOptionEntity
        Get
            Return _frame
        End Get
        Set(ByVal value As FrameOptionEntity)
            _frame = value
        End Set
    End Property

    ''' <summary>
    ''' 自動機器番号採番を集中管理にするか否かを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CentralAddresCheck() As Boolean
        Get
            Return _centralAddresCheck
        End Get
        Set(ByVal value As Boolean)
            _centralAddresCheck = value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定した室内機シリアル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastLocalIndoorSerialNo() As String
        Get
            Return _lastLocalIndoorSerialNo
        End Get
        Set(ByVal value As String)
            _lastLocalIndoorSerialNo = value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定した室外機番号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastOutdoorUnitNo() As String
        Get
            Return _lastOutdoorUnitNo
        End Get
        Set(ByVal Value As String)
            _lastOutdoorUnitNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定した電力計シリアルNo
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastPowerMeterSerialNo() As Integer
        Get
            Return _lastPowerMeterSerialNo
        End Get
        Set(ByVal Value As Integer)
            _lastPowerMeterSerialNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定した各階情報
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastFloorNameNo() As Integer
        Get
            Return _lastFloorNameNo
        End Get
        Set(ByVal Value As Integer)
            _lastFloorNameNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定した系統情報
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastAreaNameNo() As Integer
        Get
            Return _lastAreaNameNo
        End Get
        Set(ByVal Value As Integer)
            _lastAreaNameNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定した月報テナント名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastMonthlyReportTenantNameNo() As Integer
        Get
            Return _lastMonthlyReportTenantNameNo
        End Get
        Set(ByVal Value As Integer)
            _lastMonthlyReportTenantNameNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定したテナント名称
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastTenantNameNo() As Integer
        Get
            Return _lastTenantNameNo
        End Get
        Set(ByVal Value As Integer)
            _lastTenantNameNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に指定した機器一覧の機器番号
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastEquipmentNo() As Integer
        Get
            Return _lastEquipmentNo
        End Get
        Set(ByVal Value As Integer)
            _lastEquipmentNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に採番したオブジェクトシリアル
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property LastObjectSerialNo() As Integer
        Get
            ' Like the other last-used numbers, this only returns what was last assigned, and it
            ' is 0 on a new instance.
            Return _LastObjectSerialNo
        End Get
        Set(ByVal Value As Integer)
            _LastObjectSerialNo = Value
        End Set
    End Property

    ''' <summary>
    ''' 最後に採番した室内機ユニークID
    ''' </summary>
    Public Property LastIndoorUniqueID() As Integer

#End Region
#Region "コンストラクタ"
    ''' <summary>
    ''' オプションの初期化を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub
#End Region
#Region "クローン"
    ''' <summary>
    ''' 現在のインスタンスのディープコピーを返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As OptionEntity
        ' Clone and DeepClone give the same result; the copy holds the results of each group's own
        ' Clone, not the group references held here.
        Return DeepClone()
    End Function

    ''' <summary>
    ''' ディープコピーを返します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DeepClone() As OptionEntity
        ' The initializer runs after the constructor, so the groups created by the new instance's
        ' field initializers are replaced by clones. LastObjectSerialNo and LastIndoorUniqueID are
        ' read through their properties, the latter because it is an auto-property with no field
        ' declared here. State of the AbstractEntity base is not copied.
        Return New OptionEntity() With _
        {
            .Name = Me.Name,
            .Guid = Me.Guid,
            .View = Me._view.Clone(),
            .Condition = Me._condition.Clone(),
            .Specify = Me._specify.Clone(),
            .Output = Me._output.Clone(),
            .Frame = Me._frame.Clone(),
            .CentralAddresCheck = Me._centralAddresCheck,
            .LastLocalIndoorSerialNo = Me._lastLocalIndoorSerialNo,
            .LastOutdoorUnitNo = Me._lastOutdoorUnitNo,
            .LastPowerMeterSerialNo = Me._lastPowerMeterSerialNo,
            .LastFloorNameNo = Me._lastFloorNameNo,
            .LastAreaNameNo = Me._lastAreaNameNo,
            .LastMonthlyReportTenantNameNo = Me._lastMonthlyReportTenantNameNo,
            .LastTenantNameNo = Me._lastTenantNameNo,
            .LastEquipmentNo = Me._lastEquipmentNo,
            .LastObjectSerialNo = Me.LastObjectSerialNo,
            .LastIndoorUniqueID = Me.LastIndoorUniqueID
        }
    End Function
#End Region
End Class
End Namespace
