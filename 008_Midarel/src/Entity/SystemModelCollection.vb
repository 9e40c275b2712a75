' Typed collection of SystemModel built on GenericCollection, adding a Clone that fills a new
' collection with a copy of each model. The copy shares neither the collection nor any model
' instance with the source.
Imports VALRIVIA.Framework.Collections

Namespace Entity
Public Class SystemModelCollection
     Inherits GenericCollection(Of SystemModel)
     Implements ICloneable

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal capacity As Integer)
        MyBase.New(capacity)
    End Sub

    Public Sub New(ByVal collection _
                    As IEnumerable(Of SystemModel))
        MyBase.New(collection)
    End Sub

#End Region

#Region " Public Methods "

    Public Overloads Function Clone() As SystemModelCollection

        Return DirectCast(CloneableClone(), SystemModelCollection)

    End Function

    Private Function CloneableClone() As Object _
                     Implements ICloneable.Clone

        Dim result As New SystemModelCollection()

        For Each item As SystemModel In Me
            ' Each SystemModel.Clone result is added in source order, so the copy keeps the
            ' original sequence.
            result.Add(item.Clone())
        Next
        Return result

    End Function

#End Region

End Class

End Namespace
