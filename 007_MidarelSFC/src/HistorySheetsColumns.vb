''' <summary>
''' 履歴シートの列を表す列挙体。
''' </summary>
Public Enum HistorySheetsColumns
    ''' <summary>
    ''' ファイル名列。
    ''' </summary>
    FileName

    ''' <summary>
    ''' ｼｽﾃﾑ名列。
    ''' </summary>
    SystemType

    ''' <summary>
    ''' 作成日時列。
    ''' </summary>
    Created

    ''' <summary>
    ''' 更新日時列。
    ''' </summary>
    Updated

    ''' <summary>
    ''' フォルダパス列。
    ''' </summary>
    FilePath
End Enum
