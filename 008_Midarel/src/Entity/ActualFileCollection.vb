' Typed collection of ActualFileEntity items built on GenericCollection.
Imports VALRIVIA.Framework.Collections

Namespace Entity
    Public Class ActualFileCollection
        Inherits GenericCollection(Of ActualFileEntity)

    End Class
End Namespace
