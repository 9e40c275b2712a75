''' <summary>
''' Numbers upload columns 0 to 6; Delete is bracketed because it is a keyword.
''' </summary>
Public Enum UploadColumns
    FileName
    Size
    Modified
    Found
    Backup
    [Delete]
    Update
End Enum
