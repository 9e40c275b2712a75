' Holds one equipment specification, keyed by power frequency and Customer, and owns eight
' catalogue collections: outdoor and indoor models, parameter tables, joints, PMV, FS, controllers
' and system controllers. Callers query these through the Get methods. Lookups by number build a
' throwaway probe that carries only the key, then binary-search the matching collection, so each
' of those collections must already be in the order its elements compare. Range and flag lookups
' scan in stored order and either return the first match or collect every match.
' GetIndoorCapacity, GetOutdoorCapacity and GetRemoteControl resolve the parent model first and
' return Nothing when either step misses. Ordering and IEquatable equality use only Frequency and
' Customer.
Imports C1
Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework.Common
Imports Midarel.Utils

Namespace Entity
    ''' <summary>
    ''' 産品設備仕様
    ''' </summary>
    Public Class EquipmentEntity
        Implements ICloneable, IComparable, IComparable(Of EquipmentEntity), IEquatable(Of EquipmentEntity)

#Region "Property"
        Private _frequency As Integer               '周波数(50/60)
        ''' <summary>
        ''' 周波数
        ''' </summary>
        Public Property Frequency() As Integer
            Get
                Return _frequency
            End Get
            Set(ByVal value As Integer)
                _frequency = value
            End Set
        End Property

        ''' <summary>
        ''' Backs the Customer property. DefaultValue("") lets XmlSerializer omit the element when
        ''' the value is empty, and the String.Empty initializer keeps a fresh instance matching
        ''' that default.
        ''' </summary>
        Private _countryType As String = String.Empty                '国限定項目
        ''' <summary>
        ''' 国限定項目
        ''' </summary>
        <System.ComponentModel.DefaultValue("")> _
        Public Property Customer() As String
            Get
                Return _countryType
            End Get
            Set(ByVal value As String)
                _countryType = value
            End Set
        End Property

        ''' <summary>
        ''' The collections are created with the object and exposed read-only, so callers and
        ''' XmlSerializer fill them in place instead of replacing them. XmlArrayItem maps each array
        ''' element to its item type, and the same pattern repeats for every collection below.
        ''' </summary>
        Private _outdoor As New OutdoorModelCollection()             '室外機
        <System.Xml.Serialization.XmlArrayItem(GetType(OutdoorModel))> _
        Public ReadOnly Property Outdoor() As OutdoorModelCollection
            Get
                Return _outdoor
            End Get
        End Property

        Private _indoor As New IndoorModelCollection()               '室内機
        <System.Xml.Serialization.XmlArrayItem(GetType(IndoorModel))> _
        Public ReadOnly Property Indoor() As IndoorModelCollection
            Get
                Return _indoor
            End Get
        End Property

        Private _parameter As New ParameterTableCollection()         '変数処理
        <System.Xml.Serialization.XmlArrayItem(GetType(ParameterTable))> _
        Public ReadOnly Property Parameter() As ParameterTableCollection
            Get
                Return _parameter
            End Get
        End Property

        Private _joint As New JointModelCollection()                 '配管方式
        <System.Xml.Serialization.XmlArrayItem(GetType(JointModel))> _
        Public ReadOnly Property Joint() As JointModelCollection
            Get
                Return _joint
            End Get
        End Property

        Private _pmv As New PmvModelCollection()                     'パッケージエアコン搬送動力
        <System.Xml.Serialization.XmlArrayItem(GetType(PmvModel))> _
        Public ReadOnly Property Pmv() As PmvModelCollection
            Get
                Return _pmv
            End Get
        End Property

        Private _fs As New FSModelCollection()                       'フィルター
        <System.Xml.Serialization.XmlArrayItem(GetType(FSModel))> _
        Public ReadOnly Property FS() As FSModelCollection
            Get
                Return _fs
            End Get
        End Property

        Private _controller As New ControllerModelCollection         '簡易コントローラー
        <Global.System.Xml.Serialization.XmlArrayItemAttribute(GetType(ControllerModel))> _
        Public ReadOnly Property Controller() As ControllerModelCollection
            Get
                Return Me._controller
            End Get
        End Property

        Private _system As New SystemModelCollection                '系統コントローラー
        <Global.System.Xml.Serialization.XmlArrayItemAttribute(GetType(SystemModel))> _
        Public ReadOnly Property System() As SystemModelCollection
            Get
                Return Me._system
            End Get
        End Property

#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets only the frequency. Customer stays String.Empty and every collection starts empty.
        ''' </summary>
        Public Sub New(ByVal frequency As Integer)
            Me.New()
            Me._frequency = frequency
        End Sub

#Region "インタフェースの実装"

        ''' <summary>
        ''' 複製します.
        ''' </summary>
        Public Shadows Function Clone() As EquipmentEntity
            Return CType(Me.ICloneable_Clone(), EquipmentEntity)
        End Function
        ''' <summary>
        ''' Copies the two scalar keys through their properties, then fills the copy's own read-only
        ''' collections with AddRange from each collection's Clone. Adding or removing items in the
        ''' copy therefore leaves this instance's collections untouched.
        ''' </summary>
        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Dim copy As New EquipmentEntity() With {.Frequency = Me.Frequency,
                                                    .Customer = Me.Customer}
            copy.Outdoor.AddRange(Me.Outdoor.Clone())
            copy.Indoor.AddRange(Me.Indoor.Clone())
            copy.Parameter.AddRange(Me.Parameter.Clone())
            copy.Joint.AddRange(Me.Joint.Clone())
            copy.Pmv.AddRange(Me.Pmv.Clone())
            copy.FS.AddRange(Me.FS.Clone)
            copy.Controller.AddRange(Me._controller.Clone())
            copy.System.AddRange(Me._system.Clone())

            Return copy
        End Function

        ''' <summary>
        ''' 並び替え
        ''' </summary>
        Protected Overloads Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' TypeOf on Nothing is False, so a null argument also raises ArgumentException here,
            ' not ArgumentNullException.
            If Not TypeOf obj Is EquipmentEntity Then
                Throw New ArgumentException("obj")
            End If

            Return Me.CompareTo(DirectCast(obj, EquipmentEntity))
        End Function

        ''' <summary>
        ''' 並び替え
        ''' </summary>
        Public Overloads Function CompareTo(ByVal other As EquipmentEntity) As Integer Implements IComparable(Of EquipmentEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            ' Orders by Frequency first and breaks ties only on Customer. For example, 50 sorts
            ' before 60 whatever the Customer, and two 60 entries are ordered by String.Compare,
            ' which is culture-sensitive and places Nothing before any string.
            Dim c As Integer = Me.Frequency.CompareTo(other.Frequency)
            If c = 0 Then
                c = String.Compare(Me.Customer, other.Customer)
            End If

            Return c
        End Function
#End Region

#Region "Method"
        ''' <summary>
        ''' 室内機の取得
        ''' </summary>
        Public Function GetIndoorModel(ByVal modelNo As Integer) As IndoorModel
            ' The probe holds only the key. BinarySearch needs _indoor kept sorted in the order
            ' its elements compare, and a negative index means no entry has that number.
            Dim model As New IndoorModel() : model.No = modelNo
            Dim idx As Integer = Me._indoor.BinarySearch(model)
            If idx < 0 Then
                Return Nothing
            Else
                Return Me._indoor(idx)
            End If
        End Function
        ''' <summary>
        ''' 室内機の取得
        ''' </summary>
        Public Function GetIndoorModel(ByVal modelNo As Integer, ByVal sortedSource As Boolean) As IndoorModel
            If sortedSource Then
                GetIndoorModel(modelNo)
            End If
            ' The returned value comes from this linear Find on No, which does not depend on sort
            ' order and yields the first model with that number.
            Return Me._indoor.Find(Function(x As IndoorModel) x.No = modelNo)
        End Function

        ''' <summary>
        ''' The model, capacity and outdoor lookups by the enum that the settings name them with
        ''' (the indoor model number is the ModelTypes value, the outdoor one the UnitTypes value).
        ''' </summary>
        Public Function GetIndoorModel(ByVal modelType As ModelTypes) As IndoorModel
            Return Me.GetIndoorModel(CType(modelType, Integer))
        End Function
        Public Function GetIndoorCapacity(ByVal modelType As ModelTypes, ByVal capacityNo As Integer) As IndoorCapacity
            Return Me.GetIndoorCapacity(CType(modelType, Integer), capacityNo)
        End Function
        Public Function GetOutdoorModel(ByVal unitType As UnitTypes) As OutdoorModel
            Return Me.GetOutdoorModel(CType(unitType, Integer))
        End Function
        Public Function GetOutdoorCapacity(ByVal unitType As UnitTypes, ByVal capacityNo As Integer) As OutdoorCapacity
            Return Me.GetOutdoorCapacity(CType(unitType, Integer), capacityNo)
        End Function

        ''' <summary>
        ''' 室内機容量の取得
        ''' </summary>
        Public Function GetIndoorCapacity(ByVal modelNo As Integer, _
                                          ByVal capacityNo As Integer) As IndoorCapacity
            ' Two-step lookup: the result is Nothing when the model is missing or when the
            ' capacity number is absent from that model's Capacity list. The inner binary search
            ' needs model.Capacity sorted in its elements' order.
            Dim model As IndoorModel = Me.GetIndoorModel(modelNo)
            If model Is Nothing = True Then
                Return Nothing
            Else
                Dim capacity As New IndoorCapacity() : capacity.No = capacityNo
                Dim idx As Integer = model.Capacity.BinarySearch(capacity)

                If idx < 0 Then
                    Return Nothing
                Else
                    Return model.Capacity(idx)
                End If
            End If
        End Function
        ''' <summary>
        ''' Returns a new collection holding the model's capacities, in stored order, whose UnitType
        ''' covers unitType. It is empty, not Nothing, when the model number is unknown.
        ''' </summary>
        Public Function GetIndoorCapacityCollection(ByVal unitType As Integer,
                                                    ByVal modelNo As Integer) As IndoorCapacityCollection
            Dim result As New IndoorCapacityCollection()


            Dim model As IndoorModel = Me.GetIndoorModel(modelNo)
            If Not model Is Nothing Then
                For Each c As IndoorCapacity In model.Capacity
                    ' Every bit of unitType must be set in the capacity's UnitType. With unitType
                    ' 2, a capacity with UnitType 3 passes (3 And 2 = 2) and one with 4 fails (4
                    ' And 2 = 0). A unitType of 0 lets every capacity through.
                    If (c.UnitType And unitType) = unitType Then
                        result.Add(c)
                    End If
                Next
            End If

            Return result
        End Function
        Public Function GetIndoorCapacityCollection(ByVal unitType As Integer, _
                                                    ByVal modelNo As Integer, _
                                                    ByVal simpleSettingMode As Permissions) As IndoorCapacityCollection

            Dim result As New IndoorCapacityCollection()

            Dim model As IndoorModel = Me.GetIndoorModel(modelNo)
            If Not model Is Nothing Then
                For Each c As IndoorCapacity In model.Capacity
                    If (c.UnitType And unitType) = unitType Then
                        ' Allowed keeps only general models and NotAllowed only non-general ones,
                        ' so the two modes split the unit-type matches into disjoint sets. Any
                        ' other Permissions value matches nothing.
                        If (simpleSettingMode = Permissions.Allowed AndAlso c.IsGeneralModel = True) OrElse _
                            (simpleSettingMode = Permissions.NotAllowed AndAlso c.IsGeneralModel = False) Then
                            result.Add(c)
                        End If
                    End If
                Next
            End If

            Return result
        End Function

        ''' <summary>
        ''' 室外機の取得
        ''' </summary>
        Public Function GetOutdoorModel(ByVal modelNo As Integer) As OutdoorModel
            ' Same probe-and-binary-search pattern as the indoor lookup, over _outdoor, which must
            ' stay sorted in its elements' order.
            Dim model As New OutdoorModel() : model.No = modelNo
            Dim idx As Integer = Me._outdoor.BinarySearch(model)
            If idx < 0 Then
                Return Nothing
            Else
                Return Me._outdoor(idx)
            End If
        End Function
        ''' <summary>
        ''' 室外機の取得
        ''' </summary>
        Public Function GetOutdoorModel(ByVal modelNo As Integer, ByVal sortedSource As Boolean) As OutdoorModel
            If sortedSource Then
                GetOutdoorModel(modelNo)
            End If
            ' Linear Find on No, independent of sort order; the first model with that number is
            ' returned.
            Return Me._outdoor.Find(Function(x As OutdoorModel) x.No = modelNo)
        End Function
        ''' <summary>
        ''' Treats unitType as the outdoor model number and returns that model's own Capacity
        ''' collection, not a copy, so changes made through it show in this entity. Returns Nothing
        ''' when the model is absent.
        ''' </summary>
        Public Function GetOutdoorCapacityCollection(unitType As Integer) As OutdoorCapacityCollection
            Dim model As OutdoorModel = Me.GetOutdoorModel(unitType)
            If model IsNot Nothing Then
                Return model.Capacity
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' 室外機容量の取得
        ''' </summary>
        Public Function GetOutdoorCapacity(ByVal unitType As Integer, _
                                           ByVal capacityNo As Integer) As OutdoorCapacity
            ' unitType serves as the outdoor model number here; the capacity is then
            ' binary-searched by number within that model's sorted Capacity list.
            Dim model As OutdoorModel = Me.GetOutdoorModel(unitType)
            If model Is Nothing = True Then
                Return Nothing
            Else
                Dim capacity As New OutdoorCapacity() : capacity.No = capacityNo
                Dim idx As Integer = model.Capacity.BinarySearch(capacity)
                If idx < 0 Then
                    Return Nothing
                Else
                    Return model.Capacity(idx)
                End If
            End If
        End Function

        ''' <summary>
        ''' 室外機容量の取得
        ''' </summary>
        Public Function GetOutdoorCapacity(ByVal unitType As Integer, _
                                           ByVal capacityName As String) As OutdoorCapacity
            Dim model As OutdoorModel = Me.GetOutdoorModel(unitType)
            If model Is Nothing = True Then
                Return Nothing
            Else
                ' String.Equals makes the name match exact and case-sensitive, and the first
                ' capacity in stored order wins. A missing model and a missing name both return
                ' Nothing.
                For Each c As OutdoorCapacity In model.Capacity
                    If c.Name.Equals(capacityName) Then
                        Return c
                    End If
                Next
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' 簡易コントローラーモデルの取得
        ''' </summary>
        Public Function GetRemoteControl(ByVal modelNo As Integer, _
                                         ByVal capacityNo As Integer) As RemoteController
            ' Remote controllers are stored per indoor model. capacityNo is used as the controller
            ' number within that model's Remote list, which must be sorted for BinarySearch.
            Dim im As IndoorModel = Me.GetIndoorModel(modelNo)
            If im Is Nothing Then
                Return Nothing
            End If

            Dim tmp As New RemoteController() : tmp.No = capacityNo
            Dim idx As Integer = im.Remote.BinarySearch(tmp)
            If idx < 0 Then
                Return Nothing
            Else
                Return im.Remote(idx)
            End If
        End Function

        ''' <summary>
        ''' 配管方式モデルの取得
        ''' </summary>
        Public Function GetJointModel(ByVal modelNo As Integer) As JointModel
            ' Probe by number, as in the other keyed lookups. _joint must be sorted for this path,
            ' while the range-based overloads below scan it in stored order.
            Dim model As New JointModel()
            model.No = modelNo
            Dim idx As Integer = Me._joint.BinarySearch(model)
            If idx < 0 Then
                Return Nothing
            Else
                Return Me._joint(idx)
            End If
        End Function
        ''' <summary>
        ''' 配管方式モデルの取得
        ''' </summary>
        ''' <param name="unitType">例)１/系統２/ターボ３/小型４</param>
        ''' <param name="branch">大分岐ジョイントマルチ</param>
        ''' <param name="horsePower">HP</param>
        Public Function GetJointModel(ByVal unitType As Integer, _
                                      ByVal branch As Integer, _
                                      ByVal horsePower As Double) As JointModel

            ' Defaults pipe to 2, so callers that pass no pipe count only match rows whose Pipe is
            ' 2.
            Return GetJointModel(unitType, branch, horsePower, 2)
        End Function
        ''' <summary>
        ''' 配管方式モデルの取得
        ''' </summary>
        ''' <param name="unitType">例)１/系統２/ターボ３/小型４</param>
        ''' <param name="branch">大分岐ジョイントマルチ</param>
        ''' <param name="horsePower">HP</param>
        ''' <param name="pipe">パイプ(2本ペア/4本ペア)</param>
        Public Function GetJointModel(ByVal unitType As Integer, _
                                      ByVal branch As Integer, _
                                      ByVal horsePower As Double, _
                                      ByVal pipe As Integer) As JointModel
            ' Returns the first row in _joint order whose unit type, branch and pipe match and
            ' whose horse-power range holds horsePower. The range is half-open: with Min 5 and Max
            ' 8, a value of 5 matches and 8 does not. Adjacent rows such as 5 to 8 and 8 to 10 can
            ' therefore share a boundary without overlapping.
            For Each model As JointModel In Me._joint
                If model.UnitType = unitType AndAlso model.Branch = branch Then
                    If model.MinHorsePower <= horsePower And horsePower < model.MaxHorsePower Then
                        If pipe = model.Pipe Then
                            Return model
                        End If
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' 配管方式モデルの取得
        ''' </summary>
        ''' <param name="unitType">例)１/系統２/ターボ３/小型４</param>
        ''' <param name="branch">大分岐ジョイントマルチ</param>
        ''' <param name="outdoorPower">室外機能力</param>
        ''' <param name="indoorPower">室内機能力</param>
        ''' <param name="pipe">パイプ(2本ペア/4本ペア)</param>
        Public Function GetJointModel(ByVal unitType As Integer, _
                                      ByVal branch As Integer, _
                                      ByVal outdoorPower As Double, _
                                      ByVal indoorPower As Double, _
                                      ByVal pipe As Integer) As JointModel
            ' Both half-open ranges must hold: outdoorPower against
            ' MinOutdoorPower/MaxOutdoorPower, and indoorPower against the
            ' MinHorsePower/MaxHorsePower columns. For example, a row with outdoor 10 to 20 and
            ' indoor 2 to 4 accepts (10, 3.9) but rejects (20, 3) and (15, 4).
            For Each model As JointModel In Me._joint
                If model.UnitType = unitType AndAlso model.Branch = branch Then
                    If model.MinOutdoorPower <= outdoorPower And outdoorPower < model.MaxOutdoorPower Then
                        If model.MinHorsePower <= indoorPower And indoorPower < model.MaxHorsePower Then
                            If pipe = model.Pipe Then
                                Return model
                            End If
                        End If
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' PMVの取得
        ''' </summary>
        Public Function GetPMVModel(ByVal capacityRank As String) As PmvModel
            ' PMV entries are keyed by the capacity-rank string instead of a number, so _pmv must
            ' be sorted in the order its elements compare for this search.
            Dim model As New PmvModel() : model.CapacityRank = capacityRank
            Dim idx As Integer = Me._pmv.BinarySearch(model)
            If idx < 0 Then
                Return Nothing
            Else
                Return Me._pmv(idx)
            End If
        End Function

        ''' <summary>
        ''' FSの取得
        ''' </summary>
        Public Function GetFSModel(ByVal modelNo As Integer) As FSModel
            ' FSModel compares by No alone, so _fs must be kept in ascending No for this search to
            ' find entries.
            Dim model As New FSModel() : model.No = modelNo
            Dim idx As Integer = Me._fs.BinarySearch(model)
            If idx < 0 Then
                Return Nothing
            Else
                Return Me._fs(idx)
            End If
        End Function

        ''' <summary>
        ''' FSの取得
        ''' </summary>
        ''' <param name="unitType">1/系統 2/ターボ 4/小型</param>
        ''' <param name="branch">0/未選択 1/大 2/ジョイント 3/マルチ</param>
        ''' <param name="connect">接続数</param>
        ''' <param name="horsePower">HP</param>
        Public Function GetFSModel(ByVal unitType As Integer, _
                                   ByVal branch As Integer, _
                                   ByVal connect As Integer, _
                                   ByVal horsePower As Double) As FSModel
            ' The first row in _fs order wins. If rows with MaxConnect 4 and 8 both fit a request
            ' for 3 connections, the earlier one is returned. MaxConnect is inclusive, so a
            ' request equal to it still matches, and horse power uses a half-open range.
            For Each model As FSModel In Me._fs
                If model.UnitType = unitType AndAlso model.Branch = branch AndAlso model.MaxConnect >= connect Then
                    If model.MinHorsePower <= horsePower AndAlso horsePower < model.MaxHorsePower Then
                        Return model
                    End If
                End If
            Next

            Return Nothing
        End Function

        ''' <summary>
        ''' コントローラーの取得
        ''' </summary>
        Public Function GetControllerModel(ByVal modelNo As Integer) As ControllerModel
            ' Controllers are keyed by number and binary-searched, so _controller must stay sorted
            ' in its elements' order.
            Dim model As New ControllerModel() : model.No = modelNo
            Dim idx As Integer = Me._controller.BinarySearch(model)
            If idx < 0 Then
                Return Nothing
            Else
                Return Me._controller(idx)
            End If
        End Function

        ''' <summary>
        ''' 系统控制器的取得
        ''' </summary>
        ''' <param name="systemType">系統管理タイプ</param>
        ''' <param name="deviceType">通信タイプ</param>
        ''' <returns>系統モデル</returns>
        Public Function GetSystemModel(ByVal systemType As SystemTypes, ByVal deviceType As Integer) As SystemModel
            ' Linear scan that returns the first system model matching both the management type
            ' and the device type; no connection or power conditions apply.
            For Each model As SystemModel In Me._system
                If model.SystemType = systemType AndAlso model.DeviceType = deviceType Then
                    Return model
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' 系统控制器的取得
        ''' </summary>
        ''' <param name="systemType">系統管理タイプ</param>
        ''' <param name="deviceType">通信タイプ</param>
        ''' <returns>系統モデル</returns>
        Public Function GetSystemModel(ByVal systemType As SystemTypes, ByVal deviceType As Integer, ByVal connectedCount As Integer _
                                       , ByVal powerDistribution As Boolean) As SystemModel
            ' Adds two filters to the plain overload. MaxConnection must be at least
            ' connectedCount, so a model rated for 16 serves 10. PowerDistribution must equal the
            ' flag exactly, so False does not match models that have it.
            For Each model As SystemModel In Me._system
                If model.SystemType = systemType AndAlso model.DeviceType = deviceType AndAlso _
                   model.MaxConnection >= connectedCount AndAlso model.PowerDistribution = powerDistribution Then
                    Return model
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Tapeモデルの取得
        ''' </summary>
        ''' <param name="unitType">1/系統 2/ターボ 4/小型 7/室外</param>
        Public Function GetTShapeModel(ByVal unitType As Integer, _
                                       ByVal horsePower As Double) As JointModel
            ' Reuses the three-argument joint lookup with branch 0 and its default pipe of 2, so a
            ' T-shape is any joint row with Branch 0 whose range holds horsePower.
            Return Me.GetJointModel(unitType, 0, horsePower)
        End Function
        ''' <summary>
        ''' unitType is used both as the outdoor model number and as a filter on each capacity's own
        ''' UnitType. The first exact name match supplies the horse power, and 0.0 means no capacity
        ''' matched.
        ''' </summary>
        Public Function GetOutdoorCapacityHp(ByVal unitType As Integer, ByVal modelName As String) As Double
            Dim outdoor As OutdoorModel = Me.GetOutdoorModel(unitType)
            For Each oc As OutdoorCapacity In outdoor.Capacity
                If oc.UnitType = unitType AndAlso oc.Name.Equals(modelName) Then
                    Return oc.HorsePower
                End If
            Next
            Return 0.0
        End Function

        ''' <summary>
        ''' 特定馬力のセットを取得します.
        ''' </summary>
        Public Function GetOutdoorSetCollection(unitType As Integer, horsePower As Double, coolingOnly As Boolean) As OutdoorCapacityCollection
            ' Passes maxConnection 0, which the full overload treats as any connection count.
            Return GetOutdoorSetCollection(unitType, horsePower, 0, coolingOnly)
        End Function
        ''' <summary>
        ''' 特定馬力のセットを取得します.
        ''' </summary>
        Public Function GetOutdoorSetCollection(unitType As Integer, horsePower As Double, maxConnection As Integer, coolingOnly As Boolean) As OutdoorCapacityCollection
            Dim set1 As New OutdoorCapacityCollection
            Dim outdoor As OutdoorModel = Me.GetOutdoorModel(unitType)

            ' Collects every capacity whose HorsePower equals horsePower exactly (Double equality,
            ' so 10 does not match 10.000001) and whose cooling-only flag equals coolingOnly.
            ' MaxConnection must also equal maxConnection, unless maxConnection is 0. The result
            ' is a new collection in stored order.
            For Each capacity As OutdoorCapacity In outdoor.Capacity
                If capacity.HorsePower = horsePower Then
                    If maxConnection = 0 OrElse capacity.MaxConnection = maxConnection Then
                        If capacity.IsCoolingOnly = coolingOnly Then
                            set1.Add(capacity)
                        End If
                    End If
                End If
            Next
            Return set1
        End Function
        Public Function GetOutdoorCoolingCollection(unitType As Integer) As OutdoorCapacityCollection
            ' Nothing passes through when the model is absent, while a model with no cooling-only
            ' capacities yields an empty collection. Sorting the new collection leaves the model's
            ' own Capacity order untouched.
            Dim oc As OutdoorCapacityCollection = GetOutdoorCapacityCollection(unitType)
            If oc Is Nothing Then Return Nothing
            Dim tmp As New OutdoorCapacityCollection()
            For Each item As OutdoorCapacity In oc
                If item.IsCoolingOnly Then tmp.Add(item)
            Next
            tmp.Sort()
            Return tmp
        End Function
        Public Function GetParameterTable(ByVal managementNo As Integer) As ParameterTable
            ' managementNo becomes the probe's No. _parameter must be sorted for BinarySearch, and
            ' a negative index becomes Nothing.
            Dim parameter As New ParameterTable() : parameter.No = managementNo
            Dim idx As Integer = Me._parameter.BinarySearch(parameter)
            If idx < 0 Then
                Return Nothing
            End If

            Return Me._parameter(idx)
        End Function
#End Region


#Region "IEquatable(Of EquipmentEntity) メンバー"

        Public Overloads Function Equals(ByVal other As EquipmentEntity) As Boolean Implements IEquatable(Of EquipmentEntity).Equals
            ' Equal on the same keys CompareTo orders by: Frequency and Customer.
            If other Is Nothing Then
                Return False
            End If
            ' Shared String.Equals accepts Nothing on either side, so two entries whose Customer
            ' is Nothing compare equal.
            Return Me.Frequency = other.Frequency AndAlso String.Equals(Me.Customer, other.Customer)
        End Function

#End Region
    End Class
End Namespace
