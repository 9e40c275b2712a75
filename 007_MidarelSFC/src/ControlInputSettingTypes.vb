''' <summary>
''' 入力のグレード列挙体。
''' </summary>
Public Enum ControlInputSettingTypes
    ''' <summary>
    ''' 選択なし。
    ''' </summary>
    None

    ''' <summary>
    ''' 設定選択。
    ''' </summary>
    Setting
End Enum
