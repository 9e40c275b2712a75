''' <summary>
''' Status codes that ProxyInvoker raises through StatusChanged while a job runs. Each takes the
''' value of the matching EventType member: SendTraffic carries the "traffic" parameter,
''' ReceiveTraffic the "size" parameter.
''' </summary>
Public Enum StatusChangeType

    '更新流量
    SendTraffic = EventType.UpdateTraffic

    '更新总数据量
    ReceiveTraffic = EventType.UpdateTotalSize

    '可取消的操作
    BeginCancel = EventType.CancelableOperationStart

    EndCancel = EventType.CancelableOperationComplete

End Enum
