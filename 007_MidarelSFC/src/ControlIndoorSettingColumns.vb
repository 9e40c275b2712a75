''' <summary>
''' 制御画面の室内機設定列挙体。
''' </summary>
Public Enum ControlIndoorSettingColumns
    ''' <summary>
    ''' No列
    ''' </summary>
    ''' <remarks></remarks>
    No

    ''' <summary>
    ''' IF_No列
    ''' </summary>
    ''' <remarks></remarks>
    IF_No

    ''' <summary>
    ''' ラインアドレス列
    ''' </summary>
    ''' <remarks></remarks>
    LineAddress

    ''' <summary>
    ''' 室内機No.列
    ''' </summary>
    ''' <remarks></remarks>
    IndoorNo

    ''' <summary>
    ''' 室内機／ライン名称列
    ''' </summary>
    ''' <remarks></remarks>
    IndoorLineName

    ''' <summary>
    ''' 制御設定開始列
    ''' </summary>
    ''' <remarks></remarks>
    ControlSettingStart
End Enum
