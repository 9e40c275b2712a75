Imports System

''' <summary>
''' 接続方式の列挙体。
''' </summary>
<Flags()>
Public Enum ConnectionMethodType
    ''' <summary>
    ''' Flags: FTP Or Telnet gives 3; None means neither.
    ''' </summary>
    None = 0

    ''' <summary>
    ''' FTP。
    ''' </summary>
    FTP = 1 << 0

    ''' <summary>
    ''' Telnet。
    ''' </summary>
    Telnet = 1 << 1
End Enum
