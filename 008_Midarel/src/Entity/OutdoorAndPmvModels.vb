' Holds the catalogue entities for outdoor unit capacities, the outdoor models that group them,
' numeric parameter tables and PMV models, each with a collection type built on GenericCollection.
' An OutdoorModel owns an OutdoorCapacityCollection, and GetFreeCapacityNo looks through that
' collection for an unused capacity No inside the range AbstractCapacity gives for a capacity
' type. Each entity pairs a typed Clone with a private ICloneable.Clone that copies every list and
' array into new storage, and each collection's Clone clones its items one by one, so a cloned
' tree shares no mutable object with its source. Equality compares listed fields and hashes XOR
' the same ones. Ordering goes by No, except for PmvModel, which orders by capacity rank.
Option Explicit On

Imports Midarel.ProductCodes.ProductCodeObject
Imports VALRIVIA.Framework.Collections

Namespace Entity

#Region " OutdoorModel "

    ''' <summary>
    ''' One capacity variant of an outdoor unit: ratings, heater values, refrigerant quantities and
    ''' electrical data, plus the indoor models it cannot connect to; its No decides both its
    ''' capacity category and its sort order.
    ''' </summary>
    Public Class OutdoorCapacity
        Inherits AbstractCapacity
        Implements IProduct, ICloneable, IComparable, IComparable(Of OutdoorCapacity), IEquatable(Of OutdoorCapacity)

        '============================================================
#Region "＜フィールド＞"

        ''' <summary>
        ''' Drives CapacityType, and through it the IsStandardModel, IsUserModel and IsGeneralModel
        ''' flags, as well as CompareTo, so changing it reclassifies and reorders the instance.
        ''' </summary>
        Private _no As Integer = 0
        Private _unitType As UnitTypes = UnitTypes.None
        Private _name As String = String.Empty
        Private _horsePower As Double = 0
        Private _coolingCapacity As Double = 0
        Private _heatingCapacity As Double = 0
        Private _maxConnection As Integer = 0
        ''' <summary>
        ''' Starts as an empty list, not Nothing, so UnitCount reads 0 and
        ''' MaximumAdditionalRefrigerant treats the unit as a single unit until names are added.
        ''' </summary>
        Private _combinedModel As New List(Of String)
        Private _heater1 As Double = 0
        Private _heater2 As Double = 0
        Private _heater3 As Double = 0
        ''' <summary>
        ''' Defaults to 1; the property setter accepts only 0 to 3.
        ''' </summary>
        Private _crankcaseHeaterNo As Integer = 1
        Private _refrigerantCompensation As Double = 0
        Private _refrigerantCoefficient As Double = 0
        Private _equationType As EquationTypes = EquationTypes.None
        Private _heatingEquationType As EquationTypes = EquationTypes.None

        Private _image As String = String.Empty
        Private _metafile As String = String.Empty
        Private _setLevel As Integer = 0
        Private _manufacturer As String = String.Empty
        Private _minimumCircuit As Double = 0
        Private _coolingRunningCurrent As Double = 0
        Private _heatingRunningCurrent As Double = 0

        ''' <summary>接続不可の室内機</summary>
        Private _notConnectableIndoorModel As New List(Of ModelTypes)

        Private _CapacityRank As String = ""

        Private _ShippedRefrigerant As Double
        Private _ApplicableRefrigerant As Double

        Private _OvercurrentProtection As Double
        Private _PhaseSystem As PhaseSystem = Midarel.PhaseSystem.None
        Private _Priority As Integer
        Private _IsDiscontinued As Boolean

#End Region

        '============================================================
#Region "＜プロパティ＞"

        ''' <summary>TCC link kind of the units of this capacity.</summary>
        <System.ComponentModel.DefaultValue(TccLinkDecisionType.Legacy)>
        Public Property TccLinkDecisionType() As TccLinkDecisionType = TccLinkDecisionType.Legacy

        ''' <summary>A capacity kept for capacity calculation only; model pickers leave it out.</summary>
        <System.ComponentModel.DefaultValue(False)>
        Public Property IsCapacityModel() As Boolean

        '--------------------------------------------------
        '../Entity/Model2006.vb
        <Xml.Serialization.XmlAttribute()> _
        Public Property No() As Integer
            Get
                Return Me._no
            End Get
            Set(ByVal value As Integer)
                Me._no = value
            End Set
        End Property

        <Xml.Serialization.XmlAttribute()> _
        Public Property UnitType() As UnitTypes
            Get
                Return Me._unitType
            End Get
            Set(ByVal value As UnitTypes)
                Me._unitType = value
            End Set
        End Property

        '--------------------------------------------------
        '../Entity/AbsCapacity.vb
        Public Overrides ReadOnly Property CapacityType() As ModelCapacityType
            Get
                ' Worked out from No on every read by the inherited GetCapacityType, so no
                ' category is stored and the value follows any later change to No.
                Return GetCapacityType(No)
            End Get
        End Property

        '--------------------------------------------------
        '../Entity/IProduct.vb
        Public Property Name() As String Implements IProduct.Name
            Get
                Return Me._name
            End Get
            Set(ByVal value As String)
                Me._name = value
            End Set
        End Property

        '--------------------------------------------------
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Like the other DefaultValue attributes in this class, this lets XmlSerializer leave the
        ''' property out of the output when it holds the stated default.
        ''' </summary>
        <ComponentModel.DefaultValue("")> _
        Public Property CapacityRank() As String
            Get
                Return Me._CapacityRank
            End Get
            Set(ByVal value As String)
                Me._CapacityRank = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property HorsePower() As Double
            Get
                Return Me._horsePower
            End Get
            Set(ByVal value As Double)
                Me._horsePower = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property CoolingCapacity() As Double
            Get
                Return Me._coolingCapacity
            End Get
            Set(ByVal value As Double)
                Me._coolingCapacity = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property HeatingCapacity() As Double
            Get
                Return Me._heatingCapacity
            End Get
            Set(ByVal value As Double)
                Me._heatingCapacity = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property MaxConnection() As Integer
            Get
                Return Me._maxConnection
            End Get
            Set(ByVal value As Integer)
                Me._maxConnection = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property CombinedModel() As List(Of String)
            Get
                Return Me._combinedModel
            End Get
            Set(ByVal value As List(Of String))
                Me._combinedModel = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property Heater1() As Double
            Get
                Return Me._heater1
            End Get
            Set(ByVal value As Double)
                Me._heater1 = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property Heater2() As Double
            Get
                Return Me._heater2
            End Get
            Set(ByVal value As Double)
                Me._heater2 = value
            End Set
        End Property

        '--------------------------------------------------
        Public Property Heater3() As Double
            Get
                Return Me._heater3
            End Get
            Set(ByVal value As Double)
                Me._heater3 = value
            End Set
        End Property

        '--------------------------------------------------
        <ComponentModel.DefaultValue(1)> _
        Public Property CrankcaseHeaterNo() As Integer
            Get
                Return Me._crankcaseHeaterNo
            End Get
            Set(ByVal value As Integer)
                ' Accepts 0, 1, 2 or 3; anything else, such as 4 or -1, throws an
                ' ArgumentException with no message. Clone and deserialization pass through this
                ' same check.
                If value < 0 OrElse 3 < value Then Throw New ArgumentException()
                Me._crankcaseHeaterNo = value
            End Set
        End Property

        ''' <summary>クランクケースヒーター容量の合計を取得します。</summary>
        Public ReadOnly Property CrankcaseHeaterCapacity() As Double
            Get
                ' Sums the three heater values and scales by the number of combined units; for
                ' example Heater1 40, Heater2 40, Heater3 0 with two combined names gives (40 + 40
                ' + 0) * 2 = 160. CrankcaseHeaterNo plays no part in this total.
                Return (Me.Heater1 + Me.Heater2 + Me.Heater3) * Me.UnitCount
            End Get
        End Property

        ''' <summary>組合せ台数を取得します。</summary>
        Public ReadOnly Property UnitCount() As Integer
            Get
                ' Only a Nothing list counts as one unit. An empty list gives 0, which makes
                ' CrankcaseHeaterCapacity 0 as well.
                If Me.CombinedModel Is Nothing Then
                    Return 1
                Else
                    Return Me.CombinedModel.Count
                End If
            End Get
        End Property

        <ComponentModel.DefaultValue(0.0R)> _
        Public Property ShippedRefrigerant() As Double
            Get
                Return Me._ShippedRefrigerant
            End Get
            Set(ByVal value As Double)
                Me._ShippedRefrigerant = value
            End Set
        End Property

        <ComponentModel.DefaultValue(0.0R)> _
        Public Property ApplicableRefrigerant() As Double
            Get
                Return Me._ApplicableRefrigerant
            End Get
            Set(ByVal value As Double)
                Me._ApplicableRefrigerant = value
            End Set
        End Property

        ''' <summary>最大追加冷媒量を取得します。</summary>
        Public ReadOnly Property MaximumAdditionalRefrigerant() As Double
            Get
                ' Unlike UnitCount, this getter refuses a Nothing list and throws
                ' InvalidOperationException instead of assuming one unit.
                If Me.CombinedModel Is Nothing Then Throw New InvalidOperationException("CombinedModel が null です。")
                ' Subtracts the shipped charge of every combined unit from the applicable amount,
                ' counting at least one unit; for example Applicable 30, Shipped 5 and three
                ' combined names give 30 - 5 * 3 = 15, and an empty list gives 30 - 5 * 1 = 25.
                Return Me.ApplicableRefrigerant - Me.ShippedRefrigerant * Math.Max(1, Me.CombinedModel.Count)
            End Get
        End Property

        Public Property RefrigerantCompensation() As Double
            Get
                Return Me._refrigerantCompensation
            End Get
            Set(ByVal value As Double)
                Me._refrigerantCompensation = value
            End Set
        End Property

        <ComponentModel.DefaultValue(0.0R)> _
        Public Property RefrigerantCoefficient() As Double
            Get
                Return Me._refrigerantCoefficient
            End Get
            Set(ByVal value As Double)
                Me._refrigerantCoefficient = value
            End Set
        End Property

        <ComponentModel.DefaultValue(0)> _
        Public Property EquationType() As EquationTypes
            Get
                Return Me._equationType
            End Get
            Set(ByVal value As EquationTypes)
                Me._equationType = value
            End Set
        End Property

        <ComponentModel.DefaultValue(0)> _
        Public Property HeatingEquationType() As EquationTypes
            Get
                Return Me._heatingEquationType
            End Get
            Set(ByVal value As EquationTypes)
                Me._heatingEquationType = value
            End Set
        End Property

        ''' <summary>機種ごとの管理Noを返します。</summary>
        ''' <returns>機種ごとの管理No</returns>
        Public ReadOnly Property ManagementNo() As Integer
            Get
                '機種ごとの管理No
                Const SMMS_NO As Integer = 3842
                Const DI_SDI_NO As Integer = 3845
                Const OTHERS_NO As Integer = 65535

                ' Maps the unit type to one of three fixed numbers: every type listed in the first
                ' Case shares one number, DI_SDI has its own, and all other types, None included,
                ' fall to the last.
                Select Case Me.UnitType
                    Case UnitTypes.MiniSMMS, UnitTypes.SMMS, UnitTypes.SHRM, UnitTypes.SMMSI, UnitTypes.SHRMI, _
                         UnitTypes.SMMSE, UnitTypes.SHRME, UnitTypes.MiniSMMSE, UnitTypes.SMMS7
                        Return SMMS_NO

                    Case UnitTypes.DI_SDI
                        Return DI_SDI_NO

                    Case Else
                        Return OTHERS_NO

                End Select
            End Get
        End Property

        ''' <summary>
        ''' メタファイルファイル名を取得します。未定義の場合は空文字が返ります。
        ''' </summary>
        <ComponentModel.DefaultValue("")> _
        Public Property Image() As String
            Get
                Return Me._image
            End Get
            Set(ByVal value As String)
                Me._image = value
            End Set
        End Property

        ''' <summary>メタファイルファイル名を取得します。</summary>
        <ComponentModel.DefaultValue("")> _
        Public Property Metafile() As String
            Get
                Return Me._metafile
            End Get
            Set(ByVal value As String)
                Me._metafile = value
            End Set
        End Property

        ''' <summary>設定するレベルの値を上書きします。</summary>
        <ComponentModel.DefaultValue(0)> _
        Public Property SetLevel() As Integer
            Get
                Return Me._setLevel
            End Get
            Set(ByVal value As Integer)
                Me._setLevel = value
            End Set
        End Property

        ''' <summary>製造所を取得します。</summary>
        <ComponentModel.DefaultValue("")> _
        Public Property Manufacturer() As String
            Get
                Return Me._manufacturer
            End Get
            Set(ByVal value As String)
                Me._manufacturer = value
            End Set
        End Property

        ''' <summary>最小回路容量を取得します。</summary>
        <ComponentModel.DefaultValue(0.0R)> _
        Public Property MinimumCircuit() As Double
            Get
                Return Me._minimumCircuit
            End Get
            Set(ByVal value As Double)
                Me._minimumCircuit = value
            End Set
        End Property

        ''' <summary>冷房運転電流を取得します。</summary>
        <ComponentModel.DefaultValue(0.0R)> _
        Public Property CoolingRunningCurrent() As Double
            Get
                Return Me._coolingRunningCurrent
            End Get
            Set(ByVal value As Double)
                Me._coolingRunningCurrent = value
            End Set
        End Property

        ''' <summary>暖房運転電流を取得します。</summary>
        <ComponentModel.DefaultValue(0.0R)> _
        Public Property HeatingRunningCurrent() As Double
            Get
                Return Me._heatingRunningCurrent
            End Get
            Set(ByVal value As Double)
                Me._heatingRunningCurrent = value
            End Set
        End Property

        <ComponentModel.DefaultValue(0.0R)> _
        Public Property OvercurrentProtection() As Double
            Get
                Return Me._OvercurrentProtection
            End Get
            Set(ByVal value As Double)
                Me._OvercurrentProtection = value
            End Set
        End Property

        ''' <summary>
        ''' The DefaultValue is given as a type and a string, so "None" is converted to the
        ''' PhaseSystem enum value when the default is compared.
        ''' </summary>
        <ComponentModel.DefaultValue(GetType(PhaseSystem), "None")> _
        Public Property PhaseSystem() As PhaseSystem
            Get
                Return Me._PhaseSystem
            End Get
            Set(ByVal value As PhaseSystem)
                Me._PhaseSystem = value
            End Set
        End Property

        <ComponentModel.DefaultValue(0)> _
        Public Property Priority() As Integer
            Get
                Return Me._Priority
            End Get
            Set(ByVal value As Integer)
                Me._Priority = value
            End Set
        End Property

        ''' <summary>接続不可の室内機の配列を取得します。</summary>
        <Xml.Serialization.XmlArrayItem("Model", GetType(ModelTypes))> _
        Public ReadOnly Property NotConnectableIndoorModel() As List(Of ModelTypes)
            Get
                Return Me._notConnectableIndoorModel
            End Get
        End Property

        <ComponentModel.DefaultValue(False)> _
        Public Property IsDiscontinued() As Boolean
            Get
                Return Me._IsDiscontinued
            End Get
            Set(ByVal value As Boolean)
                Me._IsDiscontinued = value
            End Set
        End Property

        Public ReadOnly Property IsCoolingOnly() As Boolean
            Get
                ' True only when the cooling capacity is non-zero and the heating capacity is
                ' exactly 0; for example 5.6 and 0 gives True, while any heating value other than
                ' 0, even 0.0001, gives False. Both sides are always evaluated because And does
                ' not short-circuit.
                Return Me._coolingCapacity <> 0 And Me._heatingCapacity = 0
            End Get
        End Property

        ''' <summary>
        ''' Each of the three category flags compares the No-derived CapacityType, so at most one of
        ''' them can be True for a given No.
        ''' </summary>
        Public Overrides ReadOnly Property IsStandardModel() As Boolean
            Get
                Return Me.CapacityType = ModelCapacityType.Standard
            End Get
        End Property

        Public Overrides ReadOnly Property IsUserModel() As Boolean
            Get
                Return Me.CapacityType = ModelCapacityType.User
            End Get
        End Property

        Public Overrides ReadOnly Property IsGeneralModel() As Boolean
            Get
                Return Me.CapacityType = ModelCapacityType.General
            End Get
        End Property

#End Region

        '============================================================
#Region "＜メソッド＞"

        '============================================================
        'ToString
        Public Overrides Function ToString() As String
            ' Shows the product name wherever the instance is displayed as text, for example in
            ' list controls.
            Return Me.Name
        End Function

        Public Function Clone() As OutdoorCapacity
            ' Typed wrapper, so callers get an OutdoorCapacity without casting the ICloneable
            ' result themselves.
            Return DirectCast(Me.CloneableClone(), OutdoorCapacity)
        End Function

        ''' <summary>
        ''' Builds a new instance through the public setters, so CrankcaseHeaterNo is checked again
        ''' on the way in. CombinedModel must not be Nothing here because its loop runs on it. Both
        ''' lists are copied item by item into the new instance's own lists, so adding to the
        ''' clone's lists leaves the source unchanged.
        ''' </summary>
        Private Function CloneableClone() As Object Implements System.ICloneable.Clone
            Dim returnValue As New OutdoorCapacity
            With returnValue
                .No = Me.No
                .TccLinkDecisionType = Me.TccLinkDecisionType
                .IsCapacityModel = Me.IsCapacityModel
                .UnitType = Me.UnitType
                .Name = Me.Name
                .CapacityRank = Me.CapacityRank
                .HorsePower = Me.HorsePower
                .CoolingCapacity = Me.CoolingCapacity
                .HeatingCapacity = Me.HeatingCapacity
                .MaxConnection = Me.MaxConnection
                For Each combinedModel As String In Me.CombinedModel
                    .CombinedModel.Add(combinedModel)
                Next
                .Heater1 = Me.Heater1
                .Heater2 = Me.Heater2
                .Heater3 = Me.Heater3
                .CrankcaseHeaterNo = Me.CrankcaseHeaterNo
                .RefrigerantCompensation = Me.RefrigerantCompensation
                .RefrigerantCoefficient = Me.RefrigerantCoefficient
                .ShippedRefrigerant = Me.ShippedRefrigerant
                .ApplicableRefrigerant = Me.ApplicableRefrigerant
                .EquationType = Me.EquationType
                .HeatingEquationType = Me.HeatingEquationType
                .Image = Me.Image
                .Metafile = Me.Metafile
                .SetLevel = Me.SetLevel
                .Manufacturer = Me.Manufacturer
                .MinimumCircuit = Me.MinimumCircuit
                .CoolingRunningCurrent = Me.CoolingRunningCurrent
                .HeatingRunningCurrent = Me.HeatingRunningCurrent
                .OvercurrentProtection = Me.OvercurrentProtection
                .PhaseSystem = Me.PhaseSystem
                .IsDiscontinued = Me.IsDiscontinued
                .Priority = Me.Priority
                For Each item As ModelTypes In Me.NotConnectableIndoorModel
                    .NotConnectableIndoorModel.Add(item)
                Next
            End With
            Return returnValue
        End Function

        ''' <summary>
        ''' Any argument that is not an OutdoorCapacity, Nothing included, throws ArgumentException
        ''' here, so the null check of the typed overload is never reached through this path.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            If TypeOf obj Is OutdoorCapacity = False Then Throw New ArgumentException("obj")
            Return Me.CompareTo(DirectCast(obj, OutdoorCapacity))
        End Function

        Public Function CompareTo(ByVal other As OutdoorCapacity) As Integer Implements System.IComparable(Of OutdoorCapacity).CompareTo
            If other Is Nothing Then Throw New ArgumentNullException("other")
            ' Orders by No alone, so two instances with the same No compare as 0 even when Equals
            ' finds them different.
            Return Me.No.CompareTo(other.No)
        End Function

        ''' <summary>
        ''' Returns False for Nothing or any other type before the typed comparison runs.
        ''' </summary>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is OutdoorCapacity = False Then Return False
            Return Me.Equals(DirectCast(obj, OutdoorCapacity))
        End Function

        Public Overloads Function Equals(ByVal other As OutdoorCapacity) As Boolean Implements System.IEquatable(Of OutdoorCapacity).Equals
            If other Is Nothing Then Return False
            ' Compares field by field and compares both lists in order with SequenceEqual.
            ' TccLinkDecisionType, IsCapacityModel, CrankcaseHeaterNo, RefrigerantCoefficient,
            ' ShippedRefrigerant and ApplicableRefrigerant are not compared, so instances that
            ' differ only in those fields are equal. And evaluates every term, so the string
            ' fields of this instance and both lists on either side must be non-null.
            Return (Me.No.Equals(other.No) _
                    And Me.UnitType.Equals(other.UnitType) _
                    And Me.Name.Equals(other.Name) _
                    And Me.CapacityRank.Equals(other.CapacityRank) _
                    And Me.HorsePower.Equals(other.HorsePower) _
                    And Me.CoolingCapacity.Equals(other.CoolingCapacity) _
                    And Me.HeatingCapacity.Equals(other.HeatingCapacity) _
                    And Me.MaxConnection.Equals(other.MaxConnection) _
                    And Me.CombinedModel.SequenceEqual(other.CombinedModel) _
                    And Me.Heater1.Equals(other.Heater1) _
                    And Me.Heater2.Equals(other.Heater2) _
                    And Me.Heater3.Equals(other.Heater3) _
                    And Me.RefrigerantCompensation.Equals(other.RefrigerantCompensation) _
                    And Me.EquationType.Equals(other.EquationType) _
                    And Me.HeatingEquationType.Equals(other.HeatingEquationType) _
                    And Me.Image.Equals(other.Image) _
                    And Me.Metafile.Equals(other.Metafile) _
                    And Me.SetLevel.Equals(other.SetLevel) _
                    And Me.Manufacturer.Equals(other.Manufacturer) _
                    And Me.MinimumCircuit.Equals(other.MinimumCircuit) _
                    And Me.CoolingRunningCurrent.Equals(other.CoolingRunningCurrent) _
                    And Me.HeatingRunningCurrent.Equals(other.HeatingRunningCurrent) _
                    And Me.OvercurrentProtection.Equals(other.OvercurrentProtection) _
                    And Me.PhaseSystem.Equals(other.PhaseSystem) _
                    And Me.IsDiscontinued.Equals(other.IsDiscontinued) _
                    And Me.Priority.Equals(other.Priority) _
                    And Me.NotConnectableIndoorModel.SequenceEqual(other.NotConnectableIndoorModel) _
                   )
        End Function

        '2012.12.25 GetHashCodeオーバーライドを追加
        Public Overrides Function GetHashCode() As Integer
            ' XORs the hashes of the same fields Equals compares, but each list contributes only
            ' its Count, so equal instances always share a hash while lists with different
            ' contents but the same length collide.
            Return Me.No.GetHashCode _
                Xor Me.UnitType.GetHashCode _
                Xor Me.Name.GetHashCode _
                Xor Me.CapacityRank.GetHashCode _
                Xor Me.HorsePower.GetHashCode _
                Xor Me.CoolingCapacity.GetHashCode _
                Xor Me.HeatingCapacity.GetHashCode _
                Xor Me.MaxConnection.GetHashCode _
                Xor Me.CombinedModel.Count.GetHashCode _
                Xor Me.Heater1.GetHashCode _
                Xor Me.Heater2.GetHashCode _
                Xor Me.Heater3.GetHashCode _
                Xor Me.RefrigerantCompensation.GetHashCode _
                Xor Me.EquationType.GetHashCode _
                Xor Me.HeatingEquationType.GetHashCode _
                Xor Me.Image.GetHashCode _
                Xor Me.Metafile.GetHashCode _
                Xor Me.SetLevel.GetHashCode _
                Xor Me.Manufacturer.GetHashCode _
                Xor Me.MinimumCircuit.GetHashCode _
                Xor Me.CoolingRunningCurrent.GetHashCode _
                Xor Me.HeatingRunningCurrent.GetHashCode _
                Xor Me.OvercurrentProtection.GetHashCode _
                Xor Me.PhaseSystem.GetHashCode _
                Xor Me.IsDiscontinued.GetHashCode _
                Xor Me.Priority.GetHashCode _
                Xor Me.NotConnectableIndoorModel.Count.GetHashCode
        End Function

        ''' <summary>等価比較演算子をオーバーロードします。</summary>
        Public Shared Operator =(ByVal x As OutdoorCapacity, ByVal y As OutdoorCapacity) As Boolean
            ' Two Nothing operands are equal and a Nothing left operand never equals an object. A
            ' Nothing right operand reaches Equals, which returns False.
            If Object.ReferenceEquals(x, Nothing) Then Return Object.ReferenceEquals(y, Nothing)
            Return x.Equals(y)
        End Operator

        ''' <summary>非等価比較演算子をオーバーロードします。</summary>
        Public Shared Operator <>(ByVal x As OutdoorCapacity, ByVal y As OutdoorCapacity) As Boolean
            ' Built on the = operator, so the same Nothing rules hold in reverse.
            Return Not x = y
        End Operator

#End Region

    End Class

    ''' <summary>
    ''' OutdoorCapacityをThread Safeに扱えるコレクション クラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class OutdoorCapacityCollection
        Inherits GenericCollection(Of OutdoorCapacity)
        Implements ICloneable

#Region "##コンストラクタ"

        ''' <summary>
        ''' All three constructors pass straight to GenericCollection; the capacity and sequence
        ''' overloads let callers presize the collection or fill it.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of OutdoorCapacity))
            MyBase.New(collection)
        End Sub

#End Region

#Region "##メソッド"

        Public Overloads Function Clone() As OutdoorCapacityCollection
            Return DirectCast(Me.CloneableClone(), OutdoorCapacityCollection)
        End Function

        ''' <summary>
        ''' Adds a clone of each element rather than the element itself, so the copy and the source
        ''' share no OutdoorCapacity instance; order is preserved because items are added as
        ''' enumerated.
        ''' </summary>
        Private Overloads Function CloneableClone() As Object Implements ICloneable.Clone
            Dim returnValue As New OutdoorCapacityCollection
            For Each item As OutdoorCapacity In Me
                returnValue.Add(item.Clone())
            Next
            Return returnValue
        End Function

#End Region

    End Class

    ''' <summary>
    ''' A named outdoor model holding the list of capacity variants offered under it; its No orders
    ''' models, and its capacity list is where free capacity numbers are searched.
    ''' </summary>
    Public Class OutdoorModel
        Implements ICloneable, IComparable, IComparable(Of OutdoorModel), IEquatable(Of OutdoorModel)

#Region "##フィールド"

        Private _no As Integer
        Private _name As String = String.Empty
        Private _image As String = String.Empty
        Private _metafile As String = String.Empty
        ''' <summary>
        ''' Created with the instance and exposed read-only, so this collection object is never
        ''' swapped out; contents change only through the collection's own members.
        ''' </summary>
        Private _capacity As New OutdoorCapacityCollection

#End Region

#Region "##プロパティ"

        <Xml.Serialization.XmlAttribute()> _
        Public Property No() As Integer
            Get
                Return Me._no
            End Get
            Set(ByVal value As Integer)
                Me._no = value
            End Set
        End Property

        <ComponentModel.DefaultValue("")> _
        Public Property Name() As String
            Get
                Return Me._name
            End Get
            Set(ByVal value As String)
                Me._name = value
            End Set
        End Property

        ''' <summary>
        ''' メタファイルファイル名を取得します。未定義の場合は空文字が返ります。
        ''' </summary>
        <ComponentModel.DefaultValue("")> _
        Public Property Image() As String
            Get
                Return Me._image
            End Get
            Set(ByVal value As String)
                Me._image = value
            End Set
        End Property

        ''' <summary>メタファイルファイル名を取得します。</summary>
        <ComponentModel.DefaultValue("")> _
        Public Property Metafile() As String
            Get
                Return Me._metafile
            End Get
            Set(ByVal value As String)
                Me._metafile = value
            End Set
        End Property

        <Xml.Serialization.XmlArrayItem(GetType(OutdoorCapacity))> _
        Public ReadOnly Property Capacity() As OutdoorCapacityCollection
            Get
                Return Me._capacity
            End Get
        End Property

#End Region

#Region "##メソッド"

        ''' <summary>空き容量No.を取得します。</summary>
        ''' <returns>空き容量No.が取得出来なかった場合、-1が返値となります。</returns>
        ''' <remarks>
        ''' 空き容量No.の取得は補完条件を通してから行われます。
        ''' </remarks>
        Public Function GetFreeCapacityNo(ByVal type As ModelCapacityType) As Integer
            ' The capacity type decides the inclusive range of Nos to search, with both limits
            ' supplied by AbstractCapacity.
            Dim lowerS As Integer = AbstractCapacity.GetLowerLimitNo(type)
            Dim upperS As Integer = AbstractCapacity.GetUpperLimitNo(type)

            ' Starting one below the range means an empty collection returns the lower limit
            ' itself. For example, with limits 100 and 199 and no capacities, lowerN starts at 99
            ' and the method returns 100.
            Dim lowerN As Integer = lowerS - 1
            ' Finds the highest No at or below the upper limit. Nos above the range are ignored,
            ' so another range's entries never push the result past upperS. Nos below lowerS can
            ' only lose to the starting value of lowerS - 1.
            Capacity.ForEach(Sub(x As OutdoorCapacity)
                                 If (x.No <= upperS) Then
                                     lowerN = Math.Max(lowerN, x.No)
                                 End If
                             End Sub
                            )

            ' Fast path: one past the highest used No. With limits 100 and 199 and Nos 100, 101,
            ' 105 and 250, lowerN ends at 105 and 106 is returned; the gaps at 102 to 104 are not
            ' reused here.
            If lowerN < upperS Then Return lowerN + 1

            ' Reached only when upperS itself is taken; scans upward from lowerS and returns the
            ' first No no capacity uses, so gaps left by removed entries are filled only once the
            ' top of the range is occupied.
            For n As Integer = lowerS To upperS
                ' FindIndex yields -1 when no capacity has this No, which is what marks n as free.
                If Capacity.FindIndex(Function(x As OutdoorCapacity) x.No = n) <= -1 Then
                    Return n
                End If
            Next n

            ' Every No in the range is taken, so there is nothing to hand out.
            Return -1
        End Function

        '----------
        '■ ひな形

        Public Function Clone() As OutdoorModel
            Return DirectCast(Me.CloneableClone(), OutdoorModel)
        End Function

        ''' <summary>
        ''' Copies the four scalar fields, then adds clones of every capacity into the new model's
        ''' own collection, so the two models share no capacity object.
        ''' </summary>
        Private Function CloneableClone() As Object Implements ICloneable.Clone
            Dim returnValue As New OutdoorModel With {.No = Me.No, .Name = Me.Name, .Image = Me.Image, .Metafile = Me.Metafile}
            returnValue.Capacity.AddRange(Me.Capacity.Clone())
            Return returnValue
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' Nothing and other types throw ArgumentException here, as in OutdoorCapacity.
            If TypeOf obj Is OutdoorModel = False Then Throw New ArgumentException("obj")
            Return Me.CompareTo(DirectCast(obj, OutdoorModel))
        End Function

        Public Function CompareTo(ByVal other As OutdoorModel) As Integer Implements System.IComparable(Of OutdoorModel).CompareTo
            If other Is Nothing Then Throw New ArgumentNullException("other")
            ' Models sort by No only; name and capacities do not affect the order.
            Return Me.No.CompareTo(other.No)
        End Function

        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is OutdoorModel = False Then Return False
            Return Me.Equals(DirectCast(obj, OutdoorModel))
        End Function

        Public Overloads Function Equals(ByVal other As OutdoorModel) As Boolean Implements System.IEquatable(Of OutdoorModel).Equals
            If other Is Nothing Then Return False
            ' The capacity lists are compared in order with SequenceEqual, which uses
            ' OutdoorCapacity's field equality, so the same capacities in a different order make
            ' the models unequal.
            Return (Me.No.Equals(other.No) _
                    And Me.Name.Equals(other.Name) _
                    And Me.Image.Equals(other.Image) _
                    And Me.Metafile.Equals(other.Metafile) _
                    And Me.Capacity.SequenceEqual(other.Capacity) _
                   )
        End Function


        Public Overrides Function GetHashCode() As Integer
            ' Only the count of capacities enters the hash, which keeps equal models on equal
            ' hashes without hashing each capacity.
            Return Me.No.GetHashCode _
                Xor Me.Name.GetHashCode _
                Xor Me.Image.GetHashCode _
                Xor Me.Metafile.GetHashCode _
                Xor Me.Capacity.Count.GetHashCode
        End Function

        ''' <summary>等価比較演算子をオーバーロードします。</summary>
        Public Shared Operator =(ByVal x As OutdoorModel, ByVal y As OutdoorModel) As Boolean
            ' Same Nothing rules as the OutdoorCapacity operators: two Nothing operands are equal,
            ' one Nothing operand is not.
            If Object.ReferenceEquals(x, Nothing) Then Return Object.ReferenceEquals(y, Nothing)
            Return x.Equals(y)
        End Operator

        ''' <summary>非等価比較演算子をオーバーロードします。</summary>
        Public Shared Operator <>(ByVal x As OutdoorModel, ByVal y As OutdoorModel) As Boolean
            Return Not x = y
        End Operator

#End Region

    End Class

    ''' <summary>OutdoorModelをThread Safeに扱えるコレクション クラス</summary>
    Public Class OutdoorModelCollection
        Inherits GenericCollection(Of OutdoorModel)
        Implements ICloneable

#Region "##コンストラクタ"

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of OutdoorModel))
            MyBase.New(collection)
        End Sub

#End Region

#Region "##メソッド"

        Public Overloads Function Clone() As OutdoorModelCollection
            Return DirectCast(Me.CloneableClone(), OutdoorModelCollection)
        End Function

        ''' <summary>
        ''' Clones each model, and each model clone clones its capacities, so the whole tree is
        ''' copied.
        ''' </summary>
        Private Overloads Function CloneableClone() As Object Implements ICloneable.Clone
            Dim returnValue As New OutdoorModelCollection
            For Each item As OutdoorModel In Me
                returnValue.Add(item.Clone())
            Next
            Return returnValue
        End Function

#End Region

    End Class

#End Region

#Region " ParameterTable "

    ''' <summary>
    ''' A numbered record of two integers and an integer array; it can be cloned and sorted by No,
    ''' but defines no equality of its own.
    ''' </summary>
    Public Class ParameterTable
        Implements ICloneable, IComparable

#Region "##フィールド"
        Private _no As Integer = 0
        Private _x1 As Integer = 0
        Private _x2 As Integer = 0
        ''' <summary>
        ''' Starts as an empty array so Clone can read its Length before anything is assigned; a
        ''' Nothing assigned later would make Clone fail at that point.
        ''' </summary>
        Private _epc() As Integer = {}

#End Region

#Region "##プロパティ"
        <Xml.Serialization.XmlAttribute()> _
        Public Property No() As Integer
            Get
                Return Me._no
            End Get
            Set(ByVal value As Integer)
                Me._no = value
            End Set
        End Property

        Public Property X1() As Integer
            Get
                Return Me._x1
            End Get
            Set(ByVal value As Integer)
                Me._x1 = value
            End Set
        End Property

        Public Property X2() As Integer
            Get
                Return Me._x2
            End Get
            Set(ByVal value As Integer)
                Me._x2 = value
            End Set
        End Property

        Public Property Epc() As Integer()
            Get
                Return Me._epc
            End Get
            Set(ByVal value As Integer())
                Me._epc = value
            End Set
        End Property

#End Region

#Region "##メソッド"

        Public Function Clone() As ParameterTable
            Return CType(Me.CloneableClone, ParameterTable)
        End Function

        ''' <summary>
        ''' Copies the array element by element into a fresh array, so changing the clone's Epc
        ''' entries leaves the source array unchanged.
        ''' </summary>
        Private Function CloneableClone() As Object Implements System.ICloneable.Clone
            Dim returnValue As New ParameterTable
            With returnValue
                .No = Me.No
                .X1 = Me.X1
                .X2 = Me.X2

                'VS2003のため手動で実装する。
                Dim list As New List(Of Integer)
                For i As Integer = 0 To Me.Epc.Length - 1
                    list.Add(Me.Epc(i))
                Next
                .Epc = list.ToArray()

            End With

            Return returnValue
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' The sign of the difference gives the order; for example No 3 against No 7 gives -4,
            ' so 3 sorts first. DirectCast throws for any other type, and a Nothing argument fails
            ' when its No is read.
            Return Me.No - DirectCast(obj, ParameterTable).No
        End Function
#End Region

    End Class

    ''' <summary>ParameterTableをThread Safeに扱えるコレクション クラス</summary>
    ''' <remarks></remarks>
    Public Class ParameterTableCollection
        Inherits GenericCollection(Of ParameterTable)
        Implements ICloneable

#Region "##コンストラクタ"
        Public Sub New()
            MyBase.New()
        End Sub


        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of ParameterTable))
            MyBase.New(collection)
        End Sub
#End Region

#Region "##メソッド"

        Public Overloads Function Clone() As ParameterTableCollection
            Return DirectCast(Me.CloneableClone(), ParameterTableCollection)
        End Function

        ''' <summary>
        ''' Adds a clone of each table, so the copied collection does not share tables or their
        ''' arrays with the source.
        ''' </summary>
        Private Overloads Function CloneableClone() As Object Implements ICloneable.Clone
            Dim returnValue As New ParameterTableCollection
            For Each item As ParameterTable In Me
                returnValue.Add(item.Clone())
            Next
            Return returnValue
        End Function

#End Region

    End Class

#End Region

#Region " PMVモデル定義 "

    ''' <summary>
    ''' A PMV model entry identified by No, with a plain integer unit type, a capacity rank and
    ''' image names; unlike the outdoor types it sorts by capacity rank rather than No.
    ''' </summary>
    Public Class PmvModel
        Implements IProduct, ICloneable, IComparable, IComparable(Of PmvModel), IEquatable(Of PmvModel)

#Region "#フィールド"

        Private _no As Integer
        Private _unitType As Integer
        Private _name As String = String.Empty
        Private _capacityRank As String = String.Empty
        Private _image As String = String.Empty
        ''' <summary>
        ''' All string fields start empty, which the rank comparison and Equals depend on, since
        ''' both call members of these strings directly.
        ''' </summary>
        Private _metafile As String = String.Empty

#End Region

#Region "#プロパティ"

        ''' <summary>
        ''' No.を取得します。
        ''' </summary>
        <Xml.Serialization.XmlAttribute()> _
        Public Property No() As Integer
            Get
                Return Me._no
            End Get
            Set(ByVal value As Integer)
                Me._no = value
            End Set
        End Property

        <Xml.Serialization.XmlAttribute()> _
        Public Property UnitType() As Integer
            Get
                Return Me._unitType
            End Get
            Set(ByVal value As Integer)
                Me._unitType = value
            End Set
        End Property

        Public Property Name() As String Implements IProduct.Name
            Get
                Return Me._name
            End Get
            Set(ByVal Value As String)
                Me._name = Value
            End Set
        End Property

        Public Property CapacityRank() As String
            Get
                Return Me._capacityRank
            End Get
            Set(ByVal value As String)
                Me._capacityRank = value
            End Set
        End Property

        Public Property Image() As String
            Get
                Return Me._image
            End Get
            Set(ByVal value As String)
                Me._image = value
            End Set
        End Property

        ''' <summary>メタファイルファイル名を取得します。</summary>
        Public Property Metafile() As String
            Get
                Return Me._metafile
            End Get
            Set(ByVal value As String)
                Me._metafile = value
            End Set
        End Property

#End Region

#Region "#関数"

        Public Function Clone() As PmvModel
            Return DirectCast(Me.CloneableClone, PmvModel)
        End Function

        Private Function CloneableClone() As Object Implements System.ICloneable.Clone
            ' Every field is a value type or a string, so copying them one by one is a complete
            ' copy.
            Return New PmvModel With {.No = Me.No, .UnitType = Me.UnitType, .Name = Me.Name, .CapacityRank = Me.CapacityRank, .Image = Me.Image, .Metafile = Me.Metafile}
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            ' Nothing and other types throw ArgumentException here, as in the outdoor classes.
            If TypeOf obj Is PmvModel = False Then Throw New ArgumentException("obj")
            Return Me.CompareTo(DirectCast(obj, PmvModel))
        End Function

        Public Function CompareTo(ByVal other As PmvModel) As Integer Implements System.IComparable(Of PmvModel).CompareTo
            ' No is not used for ordering, so two models with the same rank compare as 0 whatever
            ' their Nos.
            If other Is Nothing Then Throw New ArgumentNullException("other")
            '----------
            If Me.CapacityRank.Length <> other.CapacityRank.Length Then Return Me.CapacityRank.Length.CompareTo(other.CapacityRank.Length)
            ' Shorter ranks come first, so ranks of digits sort numerically: "80" against "140"
            ' returns negative from the length test, where a plain string compare would put "140"
            ' first. Only ranks of equal length reach String.Compare, which is culture-aware and
            ' case-sensitive.
            Return String.Compare(Me.CapacityRank, other.CapacityRank)

        End Function

        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is PmvModel = False Then Return False
            Return Me.Equals(DirectCast(obj, PmvModel))
        End Function

        Public Overloads Function Equals(ByVal other As PmvModel) As Boolean Implements System.IEquatable(Of PmvModel).Equals
            If other Is Nothing Then Return False
            ' Compares all six fields; the string fields of this instance must be non-null because
            ' Equals is called on them.
            Return (Me.No.Equals(other.No) _
                    And Me.UnitType.Equals(other.UnitType) _
                    And Me.Name.Equals(other.Name) _
                    And Me.CapacityRank.Equals(other.CapacityRank) _
                    And Me.Image.Equals(other.Image) _
                    And Me.Metafile.Equals(other.Metafile) _
                   )
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' XORs the hashes of exactly the fields Equals compares, so equal models always hash
            ' alike.
            Return Me.No.GetHashCode _
                Xor Me.UnitType.GetHashCode _
                Xor Me.Name.GetHashCode _
                Xor Me.CapacityRank.GetHashCode _
                Xor Me.Image.GetHashCode _
                Xor Me.Metafile.GetHashCode
        End Function

        ''' <summary>等価比較演算子をオーバーロードします。</summary>
        Public Shared Operator =(ByVal x As PmvModel, ByVal y As PmvModel) As Boolean
            ' Two Nothing operands are equal, and a Nothing on either side against an object is
            ' not.
            If Object.ReferenceEquals(x, Nothing) Then Return Object.ReferenceEquals(y, Nothing)
            Return x.Equals(y)
        End Operator

        ''' <summary>非等価比較演算子をオーバーロードします。</summary>
        Public Shared Operator <>(ByVal x As PmvModel, ByVal y As PmvModel) As Boolean
            Return Not x = y
        End Operator

#End Region

    End Class

    ''' <summary>
    ''' Collection of PMV models whose constructors pass straight to GenericCollection and whose
    ''' Clone copies every item.
    ''' </summary>
    Public Class PmvModelCollection
        Inherits GenericCollection(Of PmvModel)
        Implements ICloneable

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal capacity As Integer)
            MyBase.New(capacity)
        End Sub

        Public Sub New(ByVal collection As IEnumerable(Of PmvModel))
            MyBase.New(collection)
        End Sub

#Region "#関数"

        Public Overloads Function Clone() As PmvModelCollection
            Return DirectCast(Me.CloneableClone, PmvModelCollection)
        End Function

        ''' <summary>
        ''' Adds a clone of each model, so the new collection shares no PmvModel instance with the
        ''' source.
        ''' </summary>
        Private Overloads Function CloneableClone() As Object Implements System.ICloneable.Clone
            Dim returnValue As New PmvModelCollection
            For Each item As PmvModel In Me
                returnValue.Add(item.Clone)
            Next
            Return returnValue
        End Function

#End Region

    End Class

#End Region

End Namespace
