''' <summary>
''' I/Oキットの設定シートの列の列挙。
''' </summary>
Public Enum IOKitSettingColumns
    ''' <summary>
    ''' 使用数列。
    ''' </summary>
    ChannelCount
End Enum
