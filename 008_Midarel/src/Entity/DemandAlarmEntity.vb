Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' デマンド警報設定。The control mode (DemandAlarm) a unit takes when one demand input channel
    ''' is on. ServerNo below 0 marks an input of the controller itself; DemandAlarm -1 means not
    ''' set. The key is ServerNo, InterfaceNo and ChannelNo.
    ''' </summary>
    Public Class DemandAlarmEntity
        Implements ICloneable, IComparable, IComparable(Of DemandAlarmEntity)

#Region " Properties "

        <XmlAttribute()> _
        Public Property ServerNo() As Integer

        <XmlAttribute()> _
        Public Property InterfaceNo() As Integer

        ''' <summary>1-based channel number.</summary>
        <XmlAttribute()> _
        Public Property ChannelNo() As Integer

        <XmlAttribute(), DefaultValue(-1)> _
        Public Property DemandAlarm() As Integer = -1

#End Region

#Region " Clone "

        Public Function Clone() As DemandAlarmEntity
            Return DirectCast(Me.CloneableClone(), DemandAlarmEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Return New DemandAlarmEntity() With {.ServerNo = Me.ServerNo, _
                                                 .InterfaceNo = Me.InterfaceNo, _
                                                 .ChannelNo = Me.ChannelNo, _
                                                 .DemandAlarm = Me.DemandAlarm}
        End Function

#End Region

#Region " IComparable "

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return Me.CompareTo(DirectCast(obj, DemandAlarmEntity))
        End Function

        ''' <summary>Ordered by ServerNo, then InterfaceNo, then ChannelNo. DemandAlarm is no key.</summary>
        Public Function CompareTo(ByVal other As DemandAlarmEntity) As Integer Implements IComparable(Of DemandAlarmEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If

            Dim result As Integer = Me.ServerNo.CompareTo(other.ServerNo)
            If result <> 0 Then
                Return result
            End If
            result = Me.InterfaceNo.CompareTo(other.InterfaceNo)
            If result <> 0 Then
                Return result
            End If
            Return Me.ChannelNo.CompareTo(other.ChannelNo)
        End Function

#End Region

    End Class

    ''' <summary>
    ''' The demand alarms of one unit. GetEntity finds the entry with the key's channel.
    ''' </summary>
    Public Class DemandAlarmCollection
        Inherits List(Of DemandAlarmEntity)
        Implements ICloneable

        ''' <summary>Nothing when no entry has the same ServerNo, InterfaceNo and ChannelNo.</summary>
        Public Function GetEntity(ByVal target As DemandAlarmEntity) As DemandAlarmEntity
            Return Me.Find(Function(item) item.CompareTo(target) = 0)
        End Function

        Public Function Clone() As DemandAlarmCollection
            Return DirectCast(Me.CloneableClone(), DemandAlarmCollection)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New DemandAlarmCollection()
            For Each item As DemandAlarmEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class
End Namespace
