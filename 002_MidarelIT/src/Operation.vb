''' <summary>
''' Operation kinds, numbered from zero in declaration order.
''' </summary>
Public Enum Operation

    Initialize = 0
    [Setting]
    Truncate
    Update
    Backup
    Restore

    Download
    DownloadSpecificFile

End Enum
