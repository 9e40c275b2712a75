''' <summary>
''' IFアドレスの列を表す列挙体。
''' </summary>
Public Enum InterfaceDigitalIOColumns
    ''' <summary>
    ''' デジタル入出力機能列。
    ''' </summary>
    IOFunction

    ''' <summary>
    ''' シグナルロジック列。
    ''' </summary>
    SignalLogical

    ''' <summary>
    ''' 汎用信号列。
    ''' </summary>
    GeneralSignal
End Enum
