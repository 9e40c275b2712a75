''' <summary>
''' 内蔵I/Oの列を表す列挙体。
''' </summary>
Public Enum InterfaceBuiltInIOColumns
    ''' <summary>
    ''' I/O機能列
    ''' </summary>
    IOFunction

    ''' <summary>
    ''' ｼｸﾞﾅﾙﾛｼﾞｯｸ列
    ''' </summary>
    SignalLogical
End Enum
