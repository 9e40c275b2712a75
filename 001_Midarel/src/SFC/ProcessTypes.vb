' Eight process kinds, numbered 0 to 7; ProcessEntity.ProcessType holds them.
Namespace SFC

    Public Enum ProcessTypes
        Found
        Backup
        Delete
        Update
        Restore
        FoundSecret
        CheckAdditionalFile
        FoundAdditionalFile
    End Enum

End Namespace
