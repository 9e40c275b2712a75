' Typed list of log entries, adding no behavior beyond its base collection.
Imports VALRIVIA.Framework.Collections


Namespace Entity
    Public Class LogCollection
        Inherits GenericCollection(Of LogEntity)

        Public Sub New()
            MyBase.New()
        End Sub

    End Class
End Namespace
