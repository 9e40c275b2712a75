''' <summary>
''' 運転制御の運転モード設定のグレート列挙体
''' </summary>
Public Enum ControlModeSettingColumns
    ''' <summary>
    ''' No列
    ''' </summary>
    ''' <remarks></remarks>
    No

    ''' <summary>
    ''' IF_No列
    ''' </summary>
    ''' <remarks></remarks>
    IF_No

    ''' <summary>
    ''' ラインアドレス列
    ''' </summary>
    ''' <remarks></remarks>
    LineAddress

    ''' <summary>
    ''' 室内機No.列
    ''' </summary>
    ''' <remarks></remarks>
    IndoorNo

    ''' <summary>
    ''' 室内機／ライン名称列
    ''' </summary>
    ''' <remarks></remarks>
    IndoorLineName

    ''' <summary>
    ''' 運転モード列（Heat）
    ''' </summary>
    ''' <remarks></remarks>
    ModeHeat

    ''' <summary>
    ''' 運転モード列（Cool）
    ''' </summary>
    ''' <remarks></remarks>
    ModeCool

    ''' <summary>
    ''' 運転モード列（Fan）
    ''' </summary>
    ''' <remarks></remarks>
    ModeFan

    ''' <summary>
    ''' 運転モード列（Dry）
    ''' </summary>
    ''' <remarks></remarks>
    ModeDry

    ''' <summary>
    ''' 運転モード列（Auto）
    ''' </summary>
    ''' <remarks></remarks>
    ModeAuto

    ''' <summary>
    ''' 温度範囲列（MIN）
    ''' </summary>
    ''' <remarks></remarks>
    TemperatureMIN

    ''' <summary>
    ''' 温度範囲列（MAX）
    ''' </summary>
    ''' <remarks></remarks>
    TemperatureMAX

    ''' <summary>
    ''' 風向-方向列
    ''' </summary>
    ''' <remarks></remarks>
    AirDirection

    ''' <summary>
    ''' 風量-風量（単一風量（風量無段階）／風量自動制御）列
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacity

    ''' <summary>
    ''' 風量-風量（単一風量（風量無段階）／風量自動制御）列
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacityAuto

    ''' <summary>
    ''' 風量-風量（マルチ風量（風量4種類）／風量固定）列（HH：Super Hi）
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacityHH

    ''' <summary>
    ''' 風量-風量（マルチ風量（風量4種類）／風量固定）列（H：High）
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacityH

    ''' <summary>
    ''' 風量-風量（マルチ風量（風量4種類）／風量固定）列（L：Low）
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacityL

    ''' <summary>
    ''' 風量-風量（マルチ風量（風量4種類）／風量固定）列（HP：High Power）
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacityHP

    ''' <summary>
    ''' 風量-風量（マルチ風量（風量4種類）／風量固定）列（LP：Low Power）
    ''' </summary>
    ''' <remarks></remarks>
    AirCapacityLP

    ''' <summary>
    ''' 換気-風量列
    ''' </summary>
    ''' <remarks></remarks>
    VentilationStatus

    ''' <summary>
    ''' 換気-風量-風量（H）列
    ''' </summary>
    ''' <remarks></remarks>
    VentilationCapacityH

    ''' <summary>
    ''' 換気-風量-風量（L）列
    ''' </summary>
    ''' <remarks></remarks>
    VentilationCapacityL

    ''' <summary>
    ''' 換気-風量-風量（UpL）列
    ''' </summary>
    ''' <remarks></remarks>
    VentilationCapacityU

    ''' <summary>
    ''' 換気-換気モード列（標準）
    ''' </summary>
    ''' <remarks></remarks>
    VentilationModeNormal

    ''' <summary>
    ''' 換気-換気モード列（高天井換気）
    ''' </summary>
    ''' <remarks></remarks>
    VentilationModeHeat

    ''' <summary>
    ''' 換気-換気モード列（省エネ換気）
    ''' </summary>
    ''' <remarks></remarks>
    VentilationModeAuto

    ''' <summary>
    ''' 換気-換気モード列（24時間換気）
    ''' </summary>
    ''' <remarks></remarks>
    VentilationMode24H

    ''' <summary>
    ''' 換気-換気モード列（夜間風冷）
    ''' </summary>
    ''' <remarks></remarks>
    VentilationModeNight
End Enum
