Namespace Entity
    ''' <summary>
    ''' 条件の設定（OptionEntity.Condition）。No caller reads a member yet.
    ''' </summary>
    Public Class ConditionEntity
        Implements ICloneable

        ''' <summary>
        ''' Typed form of ICloneable.Clone.
        ''' </summary>
        Public Function Clone() As ConditionEntity
            Return DirectCast(Me.CloneableClone(), ConditionEntity)
        End Function

        ''' <summary>
        ''' A new empty instance is a full copy, since the class holds no state.
        ''' </summary>
        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Return New ConditionEntity()
        End Function

    End Class
End Namespace
