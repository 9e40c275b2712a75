''' <summary>
''' Bit flags for FTP, Telnet or both combined with Or; None is zero.
''' </summary>
<System.Flags()>
Public Enum ConnectionMethodType

    None = 0
    FTP = 2 ^ 0
    Telnet = 2 ^ 1

End Enum
