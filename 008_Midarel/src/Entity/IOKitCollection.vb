Namespace Entity
    ''' <summary>
    ''' IO_KITポート情報。The I/O kits of the settings, numbered by list position.
    ''' </summary>
    Public Class IOKitCollection
        Inherits List(Of IOKitInterface)

    End Class
End Namespace
