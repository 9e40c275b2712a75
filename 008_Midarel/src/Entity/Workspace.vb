Namespace Entity
    ''' <summary>
    ''' The model editor's workspace. The editor names this type only in a using alias and reads
    ''' no member of it.
    ''' </summary>
    Public Class Workspace
    End Class
End Namespace
