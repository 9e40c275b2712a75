''' <summary>
''' I/Fアドレス(パルス)の列を表す列挙体。
''' </summary>
Public Enum InterfacePulseColumns
    ''' <summary>
    ''' パルス入力機能機能列。
    ''' </summary>
    IOFunction

    ''' <summary>
    ''' パルス定数列。
    ''' </summary>
    PulseConstants

    ''' <summary>
    ''' 表示名列。
    ''' </summary>
    ''' <remarks></remarks>
    DisplayName

    ''' <summary>
    ''' 電力計I/OオブジェクトNo.列
    ''' </summary>
    ''' <remarks></remarks>
    PowerMeterIoNo
End Enum
