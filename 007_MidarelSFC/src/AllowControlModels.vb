Option Explicit On
Option Strict On

''' <summary>
''' 許可制御モードの定義。
''' </summary>
''' <remarks>
''' 列挙値はビットフラグとして扱う。
''' </remarks>
<Flags()>
Public Enum AllowControlModels
    ''' <summary>
    ''' 許可なし。
    ''' </summary>
    ''' <remarks></remarks>
    None

    ''' <summary>
    ''' 運転モードの制御に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    OperationMode = 1

    ''' <summary>
    ''' 温度を制御する権限に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    Temperature = 2

    ''' <summary>
    ''' 風向の権限に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    AirDirection = 4

    ''' <summary>
    ''' 風量の制御権限（単独）に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacitySingle = 8

    ''' <summary>
    ''' 風量の制御権限（マルチ）に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacityMulti = 16

    ''' <summary>
    ''' 換気のON/OFF制御に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    VentilationStatus = 32

    ''' <summary>
    ''' 換気風量の制御権限に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    VentilationCapacity = 64

    ''' <summary>
    ''' 換気モードの権限に関する許可。
    ''' </summary>
    ''' <remarks></remarks>
    VentilationMode = 128
End Enum
