Namespace Entity
    ''' <summary>
    ''' 枠線の設定（OptionEntity.Frame）。No caller reads a member yet.
    ''' </summary>
    Public Class FrameOptionEntity
        Implements ICloneable

        Public Function Clone() As FrameOptionEntity
            Return DirectCast(Me.CloneableClone(), FrameOptionEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' The clone is a fresh instance and reads nothing from the source, so a member added
            ' later must also be copied here or the clone loses it.
            Return New FrameOptionEntity()
        End Function

    End Class
End Namespace
