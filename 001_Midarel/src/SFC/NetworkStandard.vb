' Three members: None is 0, then Ethernet is 1 and WiFi is 2.
Namespace SFC

    Public Enum NetworkStandard
        None
        Ethernet
        WiFi
    End Enum

End Namespace
