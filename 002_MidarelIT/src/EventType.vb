''' <summary>
''' Event kinds with Start, Success and Failure per operation, plus cancelable-operation, size and
''' traffic updates; values are implicit, so inserting a member shifts later values.
''' </summary>
Public Enum EventType

    '初始化
    InitializeStart

    InitializeSuccess

    InitializeFailure

    '设置
    SettingStart

    SettingSuccess

    SettingFailure

    '清空
    TruncateStart

    TruncateSuccess

    TruncateFailure

    '服务端
    UpdateStart

    UpdateSuccess

    UpdateFailure

    '备份
    BackupStart

    BackupSuccess

    BackupFailure

    '恢复
    RestoreStart

    RestoreSuccess

    RestoreFailure

    '可取消的操作
    CancelableOperationStart

    CancelableOperationComplete

    '更新总数据量
    UpdateTotalSize

    '更新流量
    UpdateTraffic

    '下载
    DownloadStart

    DownloadSuccess

    DownloadFailure

End Enum
