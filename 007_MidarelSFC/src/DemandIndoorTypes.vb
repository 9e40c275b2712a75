Imports VALRIVIA.Framework.Attribute

''' <summary>
''' デマンドシートのデマンド種別（室内機）列挙体。
''' </summary>
''' <remarks></remarks>
Public Enum DemandIndoorTypes
    ''' <summary>
    ''' 空白列(デマンドなし)。
    ''' </summary>
    ''' <remarks></remarks>
    None = -1

    ''' <summary>
    ''' デマンド停止列。
    ''' </summary>
    ''' <remarks></remarks>
    DemandStop = 0

    ''' <summary>
    ''' 最大ｾｰﾌﾞ列。
    ''' </summary>
    ''' <remarks></remarks>
    MaxSave = 1

    ''' <summary>
    ''' 半分ｾｰﾌﾞ列。
    ''' </summary>
    ''' <remarks></remarks>
    HalfSave = 2

    ''' <summary>
    ''' 最小ｾｰﾌﾞ列。
    ''' </summary>
    ''' <remarks></remarks>
    MinSave = 3

    ''' <summary>
    ''' ｻｰﾓ0FF。
    ''' </summary>
    ''' <remarks></remarks>
    ThermoOff = 10

    ''' <summary>
    ''' ｻｰﾓ0FF10sec。
    ''' </summary>
    ''' <remarks></remarks>
    ThermoOff10sec = 11

    ''' <summary>
    ''' ｻｰﾓ0FF20sec。
    ''' </summary>
    ''' <remarks></remarks>
    ThermoOff20sec = 12

    ''' <summary>
    ''' ｻｰﾓ0FF30sec。
    ''' </summary>
    ''' <remarks></remarks>
    ThermoOff30sec = 13

    ''' <summary>
    ''' ｻｰﾓ0FF60sec。
    ''' </summary>
    ''' <remarks></remarks>
    ThermoOff60sec = 14

    ''' <summary>
    ''' 送風。
    ''' </summary>
    ''' <remarks></remarks>
    SendAir = 20

    ''' <summary>
    ''' 停止遮断列。
    ''' </summary>
    ''' <remarks></remarks>
    StopAndDisableRemoteRun = 21

    ''' <summary>
    ''' 流し遮断列。
    ''' </summary>
    ''' <remarks></remarks>
    FlowAndDisableRemoteMode = 22

    ''' <summary>
    ''' 運転禁止列。
    ''' </summary>
    ''' <remarks></remarks>
    RunForbid = 30
End Enum
