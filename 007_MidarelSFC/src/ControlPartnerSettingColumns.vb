''' <summary>
''' 相手先設定シートの列を表す列挙体。
''' </summary>
''' <remarks>
''' 「I」相手先設定を参照。
''' </remarks>
Public Enum ControlPartnerSettingColumns
    ''' <summary>
    ''' IPアドレス。
    ''' </summary>
    IPAddress
End Enum
