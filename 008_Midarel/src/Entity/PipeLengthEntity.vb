Namespace Entity
    ''' <summary>
    ''' 配管長情報。A pipe-run record of an outdoor unit (T-shape LA/LB, outdoor LA to LD) or of the
    ''' system (inlet to branch). CopyFrom copies in place so references held elsewhere stay valid.
    ''' No caller reads a length member yet.
    ''' </summary>
    Public Class PipeLengthEntity
        Implements ICloneable

        Public Sub CopyFrom(ByVal source As PipeLengthEntity)
        End Sub

        Public Function Clone() As PipeLengthEntity
            Return DirectCast(Me.CloneableClone(), PipeLengthEntity)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New PipeLengthEntity()
            result.CopyFrom(Me)
            Return result
        End Function

    End Class
End Namespace
