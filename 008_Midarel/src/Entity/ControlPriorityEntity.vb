Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' 優先度設定。The command priority of one ControlPriorityObjects member; ordered by Objects.
    ''' </summary>
    Public Class ControlPriorityEntity
        Implements ICloneable, IComparable, IComparable(Of ControlPriorityEntity)

        ''' <summary>
        ''' Objects has no DefaultValue, so it is always written. It is the only field CompareTo
        ''' reads.
        ''' </summary>
        <XmlAttribute()> _
        Public Property Objects() As ControlPriorityObjects

        ''' <summary>
        ''' A priority of 0 is the default and is left out of the XML.
        ''' </summary>
        <XmlAttribute(), DefaultValue(0)> _
        Public Property Priority() As Integer

        Public Function Clone() As ControlPriorityEntity
            Return DirectCast(Me.CloneableClone(), ControlPriorityEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' Both properties are copied by value into a new instance.
            Return New ControlPriorityEntity() With {.Objects = Me.Objects, .Priority = Me.Priority}
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            ' DirectCast throws InvalidCastException for another type. A Nothing argument ends in
            ' the ArgumentNullException of the typed overload.
            Return Me.CompareTo(DirectCast(obj, ControlPriorityEntity))
        End Function

        ''' <summary>Ascending by Objects.</summary>
        Public Function CompareTo(ByVal other As ControlPriorityEntity) As Integer Implements IComparable(Of ControlPriorityEntity).CompareTo
            If other Is Nothing Then
                Throw New ArgumentNullException("other")
            End If
            ' Entries with equal Objects give 0 whatever their Priority, so Priority never changes
            ' the sort order.
            Return Me.Objects.CompareTo(other.Objects)
        End Function

    End Class
End Namespace
