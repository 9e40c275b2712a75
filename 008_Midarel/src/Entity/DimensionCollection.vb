Namespace Entity
    ''' <summary>
    ''' 配管寸法。The pipe sizes of an outdoor unit (gas, liquid, discharge), held at run time only.
    ''' Sizes are kept as text such as "9.52" or "3/8".
    ''' </summary>
    Public Class DimensionCollection
        Inherits List(Of String)
        Implements ICloneable

        Public Function Clone() As DimensionCollection
            Return DirectCast(Me.CloneableClone(), DimensionCollection)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New DimensionCollection()
            result.AddRange(Me)
            Return result
        End Function

    End Class
End Namespace
