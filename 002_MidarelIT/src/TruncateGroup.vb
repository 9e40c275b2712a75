' Flag set of data groups to truncate. Each group uses its own bit, so groups combine with Or, for
' example Setting Or Alarm = 5. The Value attribute links each group to a string key.
Imports VALRIVIA.Framework.Attribute

<Flags()> _
Public Enum TruncateGroup

    ''' <summary>
    ''' None's attribute value is Nothing, unlike every other member's.
    ''' </summary>
    <ValueAttribute(Nothing)>
    None = 0

    '参数
    <ValueAttribute("truncate_setting")>
    Setting = 1

    '调度
    <ValueAttribute("truncate_schedule")>
    Schedule = 2

    '警报
    <ValueAttribute("truncate_alarm")>
    Alarm = 4

    '报告
    <ValueAttribute("truncate_report")>
    Report = 8

    '更新记录
    <ValueAttribute("truncate_update")>
    Update = 16

    '趋势图
    <ValueAttribute("truncate_trend")>
    Trend = 32

    '历史记录
    <ValueAttribute("truncate_history")>
    History = 64

    '图标
    <ValueAttribute("truncate_icon")>
    Icon = 128

    '恢复点
    <ValueAttribute("truncate_restore")>
    Restore = 256

    '系统数据
    <ValueAttribute("truncate_system")>
    SystemData = 512

    '其它
    <ValueAttribute("truncate_other")>
    Other = 1024

    '布局
    <ValueAttribute("truncate_layout")>
    Layout = 2048

    '部件
    <ValueAttribute("truncate_position")>
    Position = 4096

    '控制器备份
    <ValueAttribute("truncate_controller_backup")>
    ControllerBackup = 8192

End Enum
