Imports VALRIVIA.Framework.Attribute

''' <summary>
''' 制御シートの種別を表す。
''' </summary>
Public Enum ControlSheetTypes
    ''' <summary>
    ''' 選択なし。
    ''' </summary>
    <Value("")>
    None

    ''' <summary>
    ''' デマンド。
    ''' </summary>
    <Value("Demand")>
    Demand

    ''' <summary>
    ''' 火災報知。
    ''' </summary>
    <Value("FireAlarm")>
    FireAlarm

    ''' <summary>
    ''' 停電。
    ''' </summary>
    <Value("PowerOutage")>
    PowerOutage

    ''' <summary>
    ''' セキュリティ。
    ''' </summary>
    <Value("Security")>
    Security

    ''' <summary>
    ''' 自家用発電。
    ''' </summary>
    <Value("PrivatePowerGeneration")>
    PrivatePowerGeneration

    ''' <summary>
    ''' 汎用。
    ''' </summary>
    <Value("General")>
    General

    ''' <summary>
    ''' モード。
    ''' </summary>
    <Value("Mode")>
    Mode
End Enum
