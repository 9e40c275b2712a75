''' <summary>
''' ファイル一覧シートの存在列を表す列挙体。
''' </summary>
Public Enum FileListSheetExistsTypes
    ''' <summary>
    ''' 上書き確認済み。
    ''' </summary>
    ''' <remarks></remarks>
    NotCover = -1

    ''' <summary>
    ''' 存在しない。
    ''' </summary>
    No = 0

    ''' <summary>
    ''' 存在する。
    ''' </summary>
    Yes = 1
End Enum
