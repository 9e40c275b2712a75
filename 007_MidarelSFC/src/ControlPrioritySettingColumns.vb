''' <summary>
''' オブジェクト優先度設定シートの列を表す列挙体。
''' </summary>
Public Enum ControlPrioritySettingColumns
    ''' <summary>
    ''' オブジェクト名。
    ''' </summary>
    ObjectName

    ''' <summary>
    ''' オブジェクト優先度。
    ''' </summary>
    Priority
End Enum
