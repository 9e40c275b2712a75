''' <summary>
''' 外部接続設定のグレード列挙体。
''' </summary>
Public Enum ControlForeignDeviceSettingColumns
    ''' <summary>
    ''' IPアドレス列。
    ''' </summary>
    IPAddress

    ''' <summary>
    ''' サブネットマスク列。
    ''' </summary>
    SubnetMask

    ''' <summary>
    ''' ポート番号列。
    ''' </summary>
    PortNo

    ''' <summary>
    ''' 伝送間隔列。
    ''' </summary>
    TransmissionInterval
End Enum
