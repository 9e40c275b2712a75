''' <summary>
''' デジタルIOのデバイス設定列挙体。
''' </summary>
Public Enum DigitalIOEquipmentSettingColumns
    ''' <summary>
    ''' 装置運転状態のモニタ列
    ''' </summary>
    DeviceOperationMonitoring = 0

    ''' <summary>
    ''' 装置警報のモニタ列
    ''' </summary>
    DeviceAlarmMonitoring

    ''' <summary>
    ''' 装置運転状態の出力列
    ''' </summary>
    DeviceOperationOutput

    ''' <summary>
    ''' 手動操作禁止の出力列
    ''' </summary>
    DeviceProhibitedHandOutput

    ''' <summary>
    ''' 装置名称列
    ''' </summary>
    EquipmentName

    ''' <summary>
    ''' Floor列
    ''' </summary>
    ''' <remarks></remarks>
    Floor

    ''' <summary>
    ''' Tenant列
    ''' </summary>
    ''' <remarks></remarks>
    Tenant

    ''' <summary>
    ''' Area列
    ''' </summary>
    ''' <remarks></remarks>
    Area

    ''' <summary>
    ''' 出入口解錠状態のモニタ列
    ''' </summary>
    DoorLock

    ''' <summary>
    ''' 火災報知状態のモニタ列
    ''' </summary>
    FireAlarm

    ''' <summary>
    ''' 汎用デジタル入力1列（停止）
    ''' </summary>
    InputStop

    ''' <summary>
    ''' 汎用デジタル入力2（運転）列
    ''' </summary>
    InputOperation

    ''' <summary>
    ''' 汎用デジタル出力1（警報）列
    ''' </summary>
    OutputAlarm

    ''' <summary>
    ''' 汎用デジタル出力2（運転）列
    ''' </summary>
    OutputOperation

    ''' <summary>
    ''' 電力計のPulseオブジェクトNo.列
    ''' </summary>
    PowerMeter

    ''' <summary>
    ''' 力率初期値列
    ''' </summary>
    ''' <remarks></remarks>
    PowerFactor

    ''' <summary>
    ''' No列
    ''' </summary>
    ''' <remarks></remarks>
    EquipmentNumber
End Enum
