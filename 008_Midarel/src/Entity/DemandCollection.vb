Imports System.Xml.Serialization

Namespace Entity
    ''' <summary>
    ''' デマンド制御情報。The demand numbers with their control mode and target units, written by
    ''' the controller-file writers row by row (their columns are read from DemandEntity by
    ''' property name).
    ''' </summary>
    Public Class DemandCollection
        Implements ICloneable

        <XmlArray("Demands"), XmlArrayItem("Demand", GetType(DemandEntity))> _
        Public ReadOnly Property Demands() As New List(Of DemandEntity)

        Public Function Clone() As DemandCollection
            Return DirectCast(Me.CloneableClone(), DemandCollection)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New DemandCollection()
            For Each item As DemandEntity In Me.Demands
                result.Demands.Add(item.Clone())
            Next
            Return result
        End Function

    End Class

    ''' <summary>
    ''' One demand number with the control mode and the target unit numbers.
    ''' </summary>
    Public Class DemandEntity
        Implements ICloneable

        ''' <summary>需給No</summary>
        <XmlAttribute()> _
        Public Property DemandNo() As Integer

        ''' <summary>制御モード</summary>
        <XmlAttribute()> _
        Public Property ControlMode() As Integer

        ''' <summary>対象ユニットのリスト</summary>
        <XmlArrayItem("Unit", GetType(Integer))> _
        Public ReadOnly Property TargetUnit() As New List(Of Integer)

        Public Function Clone() As DemandEntity
            Return DirectCast(Me.CloneableClone(), DemandEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New DemandEntity() With {.DemandNo = Me.DemandNo, .ControlMode = Me.ControlMode}
            result.TargetUnit.AddRange(Me.TargetUnit)
            Return result
        End Function

    End Class
End Namespace
