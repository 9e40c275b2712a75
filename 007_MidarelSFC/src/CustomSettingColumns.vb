''' <summary>
''' ｶｽﾀﾑ設定のグレード列挙体。
''' </summary>
Public Enum CustomSettingColumns
    ''' <summary>
    ''' ﾓﾃﾞﾙNo列。
    ''' </summary>
    ModelNo

    ''' <summary>
    ''' ﾓﾃﾞﾙ名列。
    ''' </summary>
    ModelName

    ''' <summary>
    ''' 室外機ｱﾄﾞﾚｽ列。
    ''' </summary>
    OutdoorUnitAddress

    ''' <summary>
    ''' 電力計ﾁｬﾝﾈﾙ列。
    ''' </summary>
    PowerMeterChannel

    ''' <summary>
    ''' ファイル出力列。
    ''' </summary>
    FileWrite

    ''' <summary>
    ''' 室外機No列。
    ''' </summary>
    OutdoorNo
End Enum
