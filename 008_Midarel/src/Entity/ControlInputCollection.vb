Namespace Entity
    ''' <summary>
    ''' コントロール入力設定の一覧。GetEntity finds the input with the key's InputType, ServerNo,
    ''' InterfaceIndexNo, ChannelNo and LinkNo.
    ''' </summary>
    Public Class ControlInputCollection
        Inherits List(Of ControlInputEntity)
        Implements ICloneable

        ''' <summary>Nothing when no input has the same key fields.</summary>
        Public Function GetEntity(ByVal target As ControlInputEntity) As ControlInputEntity
            Return Me.Find(Function(item) item.CompareTo(target) = 0)
        End Function

        Public Function Clone() As ControlInputCollection
            Return DirectCast(Me.CloneableClone(), ControlInputCollection)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New ControlInputCollection()
            For Each item As ControlInputEntity In Me
                result.Add(item.Clone())
            Next
            Return result
        End Function

    End Class
End Namespace
