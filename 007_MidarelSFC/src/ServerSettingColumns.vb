''' <summary>
''' Numbers server setting columns 0 to 6, Name through PulseCount.
''' </summary>
Public Enum ServerSettingColumns
    Name
    IPAddress
    SubnetMask
    DefaultGateway
    TcsNetCount
    DigitalIOCount
    PulseCount
End Enum
