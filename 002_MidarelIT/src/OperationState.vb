''' <summary>
''' Status codes that OperationController raises through StatusChanged: the start, success and
''' failure of each job. Each takes the value of the matching EventType member, so a listener can
''' record it as that history event.
''' </summary>
Public Enum OperationState

    '初始化
    Initialize = EventType.InitializeStart

    InitializeSucceed = EventType.InitializeSuccess

    InitializeFailed = EventType.InitializeFailure

    '设置
    Setting = EventType.SettingStart

    SettingSucceed = EventType.SettingSuccess

    SettingFailed = EventType.SettingFailure

    '服务端
    Update = EventType.UpdateStart

    UpdateSucceed = EventType.UpdateSuccess

    UpdateFailed = EventType.UpdateFailure

    '备份
    Backup = EventType.BackupStart

    BackupSucceed = EventType.BackupSuccess

    BackupFailed = EventType.BackupFailure

    '恢复
    Restore = EventType.RestoreStart

    RestoreSucceed = EventType.RestoreSuccess

    RestoreFailed = EventType.RestoreFailure

    '下载
    Download = EventType.DownloadStart

    DownloadSucceed = EventType.DownloadSuccess

    DownloadFailed = EventType.DownloadFailure

End Enum
