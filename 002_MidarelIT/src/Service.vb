''' <summary>
''' Service kinds Echo, Ftp and Telnet, numbered 0, 1 and 2.
''' </summary>
Public Enum Service

    Echo
    Ftp
    Telnet

End Enum
