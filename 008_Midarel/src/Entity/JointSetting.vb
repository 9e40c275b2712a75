' Represents one joint set in a drawing: its number, name, capacity class, pipe lengths, drawing
' keys and grid position, with copy, clone and ordering by number. CopyFrom overwrites every field
' declared here from another instance, and SetValues is a deprecated path to it. CompareTo orders
' instances by No alone, which lets JointSettingCollection sort them to find the highest number in
' use. XmlSerializer leaves a property marked DefaultValue out of its output when the property
' holds that value. Pipe is never serialized.
Imports VALRIVIA.Framework

Namespace Entity
''' <summary>
''' 継手セットの情報を表現します。
''' </summary>
''' <remarks></remarks>
Public Class JointSetting
    Inherits AbstractEntity
    Implements IComparable
    Implements IComparable(Of JointSetting)

#Region "フィールド"
    ''' <summary>
    ''' No identifies the set: CompareTo orders by it, and the collection's GetJointSetting,
    ''' RemoveNo and GetNewUnitNo all work on it.
    ''' </summary>
    Private _no As Integer = 0
    Private _name As String = String.Empty
    Private _capacityNo As Integer = 0
    Private _actualPipeLength As Double = 0.0
    ''' <summary>
    ''' Unlike the other fields it has no initializer and the constructor does not reset it, so it
    ''' starts at the Double default of 0.0.
    ''' </summary>
    Private _EquivalentPipeLength As Double
    Private _drawKey As String = String.Empty
    Private _drawParentKey As String = String.Empty
    Private _row As Integer = 0
    Private _column As Integer = 0
    Private _childIndex As Integer = 0
    ''' <summary>
    ''' This is the value that JointSettingCollection.RemoveByOutdoorNo matches when it deletes
    ''' every set belonging to one outdoor unit number.
    ''' </summary>
    Private _drawOutdoorUnitNo As Integer = 0
    Private _branch As Integer = 0
    ''' <summary>
    ''' Pipe is excluded from XML by its XmlIgnore attribute, so an instance loaded from XML has 0
    ''' here; CopyFrom still copies it.
    ''' </summary>
    Private _pipe As Integer = 0
    Private _pageBreakMarker As Boolean = False
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' 項目を一意に識別する値を取得、または設定を行います。
    ''' </summary>
    ''' <value>項目を一意に識別する値</value>
    ''' <returns>項目を一意に識別する値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property No() As Integer
        Get
            Return _no
        End Get
        Set(ByVal value As Integer)
            _no = value
        End Set
    End Property

    ''' <summary>
    ''' 項目の名称を取得、または設定を行います。
    ''' </summary>
    ''' <value>項目の名称</value>
    ''' <returns>項目の名称</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    ''' <summary>
    ''' 能力区分を取得、または設定を行います。
    ''' </summary>
    ''' <value>能力区分情報</value>
    ''' <returns>能力区分情報</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property CapacityNo() As Integer
        Get
            Return _capacityNo
        End Get
        Set(ByVal value As Integer)
            _capacityNo = value
        End Set
    End Property

    ''' <summary>
    ''' 配管長を取得、または設定を行います。
    ''' </summary>
    ''' <value>配管長を表す数値</value>
    ''' <returns>配管長を表す数値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property ActualPipeLength() As Double
        Get
            Return _actualPipeLength
        End Get
        Set(ByVal value As Double)
            _actualPipeLength = value
        End Set
    End Property

    ''' <summary>
    ''' 等価配管長を取得、または設定します。
    ''' </summary>
    ''' <value>等価配管長を表す値</value>
    ''' <returns>等価配管長を表す値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property EquivalentPipeLength() As Double
        Get
            Return _EquivalentPipeLength
        End Get
        Set(ByVal value As Double)
            _EquivalentPipeLength = value
        End Set
    End Property

    ''' <summary>
    ''' 作図上一意に識別するキーを取得、または設定を行います。
    ''' </summary>
    ''' <value>作図上一意に識別するキー</value>
    ''' <returns>作図上一意に識別するキー</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property DrawKey() As String
        Get
            Return _drawKey
        End Get
        Set(ByVal value As String)
            _drawKey = value
        End Set
    End Property

    ''' <summary>
    ''' 作図上の親を一意に識別するキーを取得、または設定を行います。
    ''' </summary>
    ''' <value>作図上の親を一意に識別するキー</value>
    ''' <returns>作図上の親を一意に識別するキー</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue("")> _
    Public Property DrawParentKey() As String
        Get
            Return _drawParentKey
        End Get
        Set(ByVal value As String)
            _drawParentKey = value
        End Set
    End Property

    ''' <summary>
    ''' 行位置を取得、または設定を行います。
    ''' </summary>
    ''' <value>行位置を表す数値</value>
    ''' <returns>行位置を表す数値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Row() As Integer
        Get
            Return _row
        End Get
        Set(ByVal value As Integer)
            _row = value
        End Set
    End Property

    ''' <summary>
    ''' 列位置を取得、または設定を行います。
    ''' </summary>
    ''' <value>列位置を表す数値</value>
    ''' <returns>列位置を表す数値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Column() As Integer
        Get
            Return _column
        End Get
        Set(ByVal value As Integer)
            _column = value
        End Set
    End Property

    ''' <summary>
    ''' 間接指定のインデックスを取得または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property ChildIndex() As Integer
        Get
            Return _childIndex
        End Get
        Set(ByVal value As Integer)
            _childIndex = value
        End Set
    End Property

    ''' <summary>
    ''' 作成処理上の室外機の区分を表す値を取得、または設定を行います。
    ''' </summary>
    ''' <value>室外機を表す値</value>
    ''' <returns>室外機を表す値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property DrawOutdoorUnitNo() As Integer
        Get
            Return _drawOutdoorUnitNo
        End Get
        Set(ByVal value As Integer)
            _drawOutdoorUnitNo = value
        End Set
    End Property

    ''' <summary>
    ''' ブランチ継手情報を取得、または設定を行います。
    ''' </summary>
    ''' <value>ブランチ継手を表す値</value>
    ''' <returns>ブランチ継手を表す値</returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Branch() As Integer
        Get
            Return _branch
        End Get
        Set(ByVal value As Integer)
            _branch = value
        End Set
    End Property

    ''' <summary>
    ''' パイプを取得、または設定します。
    ''' </summary>
    ''' <value>パイプ</value>
    ''' <returns>パイプ</returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlIgnore()> _
    Public Property Pipe() As Integer
        Get
            ' XmlIgnore means XmlSerializer neither writes nor reads this property, so its value
            ' exists only in memory.
            Return _pipe
        End Get
        Set(ByVal value As Integer)
            _pipe = value
        End Set
    End Property

    ''' <summary>
    ''' ページブレークマーカーを押下したか否かを示す値を取得、または設定します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.DefaultValue(False)> _
    Public Property PageBreakMarker() As Boolean
        Get
            Return _pageBreakMarker
        End Get
        Set(ByVal value As Boolean)
            _pageBreakMarker = value
        End Set
    End Property
#End Region
#Region "コンストラクタ"
    ''' <summary>
    ''' インスタンスを初期化します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Repeats the field initializers, so a new instance has the same values either way;
        ' _EquivalentPipeLength and _pipe are not listed and keep their 0 defaults.
        _no = 0
        _name = String.Empty
        _capacityNo = 0
        _actualPipeLength = 0
        _drawKey = String.Empty
        _drawParentKey = String.Empty
        _row = 0
        _column = 0
        _childIndex = 0
        _drawOutdoorUnitNo = 0
        _branch = 0
        _pageBreakMarker = False

    End Sub
#End Region
#Region "メソッド"

    ''' <summary>
    ''' 継手セットの内容をオブジェクトにコピーします。
    ''' </summary>
    ''' <param name="source"></param>
    ''' <remarks></remarks>
    Public Sub CopyFrom(source As JointSetting)
        ' source must not be Nothing, since the first member access would throw a
        ' NullReferenceException. All fourteen fields declared in this class are overwritten,
        ' including Pipe, which serialization drops. State held by the AbstractEntity base is not
        ' touched.
        _no = source.No
        _name = source.Name
        _capacityNo = source.CapacityNo
        _actualPipeLength = source.ActualPipeLength
        _EquivalentPipeLength = source.EquivalentPipeLength
        _drawKey = source.DrawKey
        _drawParentKey = source.DrawParentKey
        _row = source.Row
        _column = source.Column
        _childIndex = source.ChildIndex
        _drawOutdoorUnitNo = source.DrawOutdoorUnitNo
        _branch = source.Branch
        _pipe = source.Pipe
        _pageBreakMarker = source.PageBreakMarker
    End Sub

    ''' <summary>
    ''' A forwarder kept for existing callers; each call site is flagged as obsolete and the
    ''' behavior is identical to CopyFrom.
    ''' </summary>
    <Obsolete("CopyFrom を使用してください")> _
    Public Sub SetValues(source As JointSetting)
        CopyFrom(source)
    End Sub

    ''' <summary>
    ''' 指定されたオブジェクトの複製を返します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shadows Function Clone() As JointSetting
        ' Shadows hides the base Clone, so this typed version is chosen only when the call is made
        ' through a JointSetting reference. The cast requires ShallowClone to return an object
        ' whose runtime type is JointSetting.
        Return DirectCast(MyBase.ShallowClone(), JointSetting)
    End Function
#End Region
#Region "IComparable/IComparable(Of JointSetting)"

    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        ' TypeOf Nothing IsNot JointSetting evaluates to True, so a Nothing argument here raises
        ' ArgumentException rather than ArgumentNullException.
        If TypeOf obj IsNot JointSetting Then
            Throw New ArgumentException("obj")
        End If

        Return CompareTo(DirectCast(obj, JointSetting))
    End Function

    Public Function CompareTo(other As JointSetting) As Integer Implements IComparable(Of JointSetting).CompareTo
        If other Is Nothing Then
            Throw New ArgumentNullException("other")
        End If

        ' The sign of the difference gives the order: No 5 against No 12 returns -7, so 5 sorts
        ' first, and equal numbers return 0. The difference must fit in an Integer for the result
        ' to hold.
        Return Me.No - other.No
    End Function

#End Region

End Class
End Namespace
