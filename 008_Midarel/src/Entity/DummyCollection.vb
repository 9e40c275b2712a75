Namespace Entity
    ''' <summary>
    ''' ダミーユニット対応. Dummy units held at run time only (Settings marks it XmlIgnore). The
    ''' element type is not known from the callers, so the items are kept as objects and a clone
    ''' shares them.
    ''' </summary>
    Public Class DummyCollection
        Inherits List(Of Object)
        Implements ICloneable

        Public Function Clone() As DummyCollection
            Return DirectCast(Me.CloneableClone(), DummyCollection)
        End Function

        Protected Function CloneableClone() As Object Implements ICloneable.Clone
            Dim result As New DummyCollection()
            result.AddRange(Me)
            Return result
        End Function

    End Class
End Namespace
