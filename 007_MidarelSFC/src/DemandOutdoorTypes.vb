Imports VALRIVIA.Framework.Attribute

''' <summary>
''' デマンドシート（室外機）のデマンド種別列挙体。
''' </summary>
''' <remarks></remarks>
Public Enum DemandOutdoorTypes
    ''' <summary>
    ''' 空白列(デマンドなし)。
    ''' </summary>
    ''' <remarks></remarks>
    None = -1

    ''' <summary>
    ''' 強制指令100%列。
    ''' </summary>
    ''' <remarks></remarks>
    DemandRate0 = 0

    ''' <summary>
    ''' 強制指令60%列。
    ''' </summary>
    ''' <remarks></remarks>
    DemandRate60  = 60

    ''' <summary>
    ''' 強制指令70%列。
    ''' </summary>
    ''' <remarks></remarks>
    DemandRate70  = 70

    ''' <summary>
    ''' 強制指令80%列。
    ''' </summary>
    ''' <remarks></remarks>
    DemandRate80  = 80

    ''' <summary>
    ''' 強制指令90%列。
    ''' </summary>
    ''' <remarks></remarks>
    DemandRate90  = 90
End Enum
