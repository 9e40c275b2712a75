Namespace Entity
    ''' <summary>
    ''' 出力設定（OptionEntity.Output）。No caller reads a member yet.
    ''' </summary>
    Public Class OutputOptionEntity
        Implements ICloneable

        ''' <summary>
        ''' Returns the same copy as ICloneable.Clone, already cast to OutputOptionEntity, so
        ''' callers need no cast.
        ''' </summary>
        Public Function Clone() As OutputOptionEntity
            Return DirectCast(Me.CloneableClone(), OutputOptionEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            ' The class declares no state, so a new instance is already an exact copy.
            Return New OutputOptionEntity()
        End Function

    End Class
End Namespace
