' Flag enum whose members are separate bits, each tagged with a framework Value string, so groups
' combine with Or. For example, Setting Or Alarm Or History is 1 + 4 + 64 = 69, and None is 0 with
' a Nothing value.
Imports VALRIVIA

Namespace SFC

    <Flags()> _
    Public Enum TruncateGroup
        <Framework.Attribute.Value(Nothing)> None = 0
        <Framework.Attribute.Value("truncate_setting")> Setting = 1
        <Framework.Attribute.Value("truncate_schedule")> Schedule = 2
        <Framework.Attribute.Value("truncate_alarm")> Alarm = 4
        <Framework.Attribute.Value("truncate_report")> Report = 8
        <Framework.Attribute.Value("truncate_update")> Update = 16
        <Framework.Attribute.Value("truncate_trend")> Trend = 32
        <Framework.Attribute.Value("truncate_history")> History = 64
        <Framework.Attribute.Value("truncate_other")> Other = 1024
    End Enum

End Namespace
