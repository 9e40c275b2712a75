''' <summary>
''' デマンドシート（室外機）の列挙体。
''' </summary>
''' <remarks></remarks>
Public Enum DemandOutdoorSettingColumns
    ''' <summary>
    ''' No列。
    ''' </summary>
    ''' <remarks></remarks>
    No

    ''' <summary>
    ''' IF番号列。
    ''' </summary>
    ''' <remarks></remarks>
    InterfaceNo

    ''' <summary>
    ''' ラインアドレス列。
    ''' </summary>
    ''' <remarks></remarks>
    LineAddress

    ''' <summary>
    ''' 室外機組合せユニット列。
    ''' </summary>
    ''' <remarks></remarks>
    OutdoorCombinationUnit

    ''' <summary>
    ''' 室外機/ライン名列。
    ''' </summary>
    ''' <remarks></remarks>
    OutdoorLineName

    ''' <summary>
    ''' デマンド種別設定開始列
    ''' </summary>
    ''' <remarks></remarks>
    DemandSettingStart
End Enum
