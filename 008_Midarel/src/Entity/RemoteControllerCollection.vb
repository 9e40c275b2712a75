' Typed collection of RemoteController built on GenericCollection, adding a deep Clone. Each
' controller is cloned into a new collection, so the copy shares neither the collection nor any
' controller or image list with the source.
Imports VALRIVIA.Framework.Collections

Namespace Entity
Public Class RemoteControllerCollection
     Inherits GenericCollection(Of RemoteController)
     Implements ICloneable

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal capacity As Integer)
        MyBase.New(capacity)
    End Sub

    Public Sub New(ByVal collection _
                    As IEnumerable(Of RemoteController))
        MyBase.New(collection)
    End Sub

#End Region

#Region " Public Methods "

    Public Overloads Function Clone() As RemoteControllerCollection

        Return DirectCast(CloneableClone(), RemoteControllerCollection)

    End Function

    Private Function CloneableClone() As Object _
                     Implements ICloneable.Clone

        Dim result As New RemoteControllerCollection()

        For Each item As RemoteController In Me
            ' Adds in enumeration order, so the copy keeps the source's item order.
            result.Add(item.Clone())
        Next
        Return result

    End Function

#End Region

End Class

End Namespace
