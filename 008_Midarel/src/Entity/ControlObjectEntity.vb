Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' BACnet object setting: which events are sent, the event state, status flags and limit
    ''' flags, the event priority and judge time and the COV switch of one ControlObjects member.
    ''' Objects are ordered by Objects, so a sorted list can be searched with BinarySearch.
    ''' </summary>
    Public Class ControlObjectEntity
        Implements ICloneable, IComparable, IComparable(Of ControlObjectEntity)

#Region " Properties "

        ''' <summary>オブジェクト</summary>
        <XmlAttribute()> _
        Public Property Objects() As ControlObjects

        ''' <summary>オブジェクト種別</summary>
        <XmlAttribute()> _
        Public Property ObjectType() As ControlObjectTypes = ControlObjectTypes.None

        ''' <summary>イベント通知（Event_Enable）</summary>
        Public Property Events() As ControlObjectEventEntity = New ControlObjectEventEntity()

        ''' <summary>イベント状態（Acked_Transitions）</summary>
        Public Property EventState() As ControlObjectEventEntity = New ControlObjectEventEntity()

        ''' <summary>ステータスフラグ</summary>
        Public Property StatusFlags() As ControlObjectStatusEntity = New ControlObjectStatusEntity()

        ''' <summary>上下限監視</summary>
        Public Property LimitEnable() As ControlObjectLimitEntity = New ControlObjectLimitEntity()

        ''' <summary>イベント判定時間</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property EventJudgeTime() As Integer

        ''' <summary>イベント優先度</summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property EventPriority() As Integer

        ''' <summary>COV通知</summary>
        <XmlAttribute()> _
        Public Property CovOnOff() As Permissions = Permissions.NotAllowed

#End Region

#Region " Clone "

        ''' <summary>
        ''' This is the typed wrapper over CloneableClone, so callers get a ControlObjectEntity
        ''' without a cast.
        ''' </summary>
        Public Function Clone() As ControlObjectEntity
            Return DirectCast(Me.CloneableClone(), ControlObjectEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Objects, ObjectType, the two Integers and CovOnOff are copied by value. Events,
            ' EventState, StatusFlags and LimitEnable are each replaced by the result of their own
            ' Clone, so the copy does not keep this instance's references to those child settings.
            Return New ControlObjectEntity() With {.Objects = Me.Objects, _
                                                   .ObjectType = Me.ObjectType, _
                                                   .Events = Me.Events.Clone(), _
                                                   .EventState = Me.EventState.Clone(), _
                                                   .StatusFlags = Me.StatusFlags.Clone(), _
                                                   .LimitEnable = Me.LimitEnable.Clone(), _
                                                   .EventJudgeTime = Me.EventJudgeTime, _
                                                   .EventPriority = Me.EventPriority, _
                                                   .CovOnOff = Me.CovOnOff}
        End Function

#End Region

#Region " IComparable "

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' DirectCast throws InvalidCastException for an object of another type. A Nothing
            ' argument reaches the typed overload and its ArgumentNullException.
            Return Me.CompareTo(DirectCast(obj, ControlObjectEntity))
        End Function

        ''' <summary>Ascending by Objects.</summary>
        Public Function CompareTo(ByVal other As ControlObjectEntity) As Integer Implements IComparable(Of ControlObjectEntity).CompareTo
            ' A Nothing argument throws here instead of sorting before or after the others, so a
            ' list holding Nothing cannot be sorted.
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' Two entries for the same Objects member compare as 0 whatever their event, flag or
            ' priority settings. That is what lets a BinarySearch on a sorted list find a member
            ' by Objects alone.
            Return Me.Objects.CompareTo(other.Objects)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The three BACnet event transitions, written as XML attributes that are left out while False.
    ''' </summary>
    Public Class ControlObjectEventEntity
        Implements ICloneable

        ''' <summary>
        ''' Each flag stands for one transition. With all three False the element is written with no
        ''' attributes.
        ''' </summary>
        <XmlAttribute(), DefaultValue(False)> _
        Public Property NORMAL() As Boolean

        <XmlAttribute(), DefaultValue(False)> _
        Public Property OFFNORMAL() As Boolean

        <XmlAttribute(), DefaultValue(False)> _
        Public Property FAULT() As Boolean

        ''' <summary>
        ''' This is the typed wrapper over CloneableClone, so ControlObjectEntity can clone its
        ''' event settings without a cast.
        ''' </summary>
        Public Function Clone() As ControlObjectEventEntity
            Return DirectCast(Me.CloneableClone(), ControlObjectEventEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' The three Booleans are copied into a new instance, so changing the copy's flags
            ' leaves this one unchanged.
            Return New ControlObjectEventEntity() With {.NORMAL = Me.NORMAL, .OFFNORMAL = Me.OFFNORMAL, .FAULT = Me.FAULT}
        End Function

    End Class
End Namespace
