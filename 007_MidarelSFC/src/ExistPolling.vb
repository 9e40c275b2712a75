''' <summary>
''' PollingWait確認結果を表す列挙体。
''' </summary>
''' <remarks></remarks>
Public Enum ExistPolling
    ''' <summary>
    ''' PollingWaitが有る。
    ''' </summary>
    ''' <remarks></remarks>
    Yes

    ''' <summary>
    ''' PollingWaitが無い。
    ''' </summary>
    ''' <remarks></remarks>
    No
End Enum
