''' <summary>
''' ファイル一覧シートの列を表す列挙体。
''' </summary>
Public Enum FileListSheetColumns
    ''' <summary>
    ''' ファイル名列。
    ''' </summary>
    FileName

    ''' <summary>
    ''' サイズ列。
    ''' </summary>
    Size

    ''' <summary>
    ''' 更新列。
    ''' </summary>
    Updated

    ''' <summary>
    ''' 存在列。
    ''' </summary>
    Exists
End Enum
