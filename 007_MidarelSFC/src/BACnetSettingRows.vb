Imports VALRIVIA.Framework.Attribute

''' <summary>
''' BACnet共通設定のグレード列挙体。
''' </summary>
Public Enum BACnetSettingRows
    ''' <summary>
    ''' 監視を行うポート
    ''' </summary>
    <Value("Integer")>
    ListeningPort
    ''' <summary>
    ''' 自身のブロードキャストアドレス
    ''' </summary>
    <Value("Integer")>
    BroadcastPort
    ''' <summary>
    ''' COV通報の送信先アドレス
    ''' </summary>
    <Value()>
    CovAddress
    ''' <summary>
    ''' DNET
    ''' </summary>
    <Value("Integer")>
    CovUnicastDNET
    ''' <summary>
    ''' DADRの詳細アドレス
    ''' </summary>
    <Value()>
    CovUnicastAddress
    ''' <summary>
    ''' デフォルトゲートウェイ
    ''' </summary>
    <Value()>
    DefaultRouter
    ''' <summary>
    ''' デバイスインスタンス番号
    ''' </summary>
    <Value()>
    DeviceInstanceNumber
    ''' <summary>
    ''' インスタンス番号設定用オブジェクト
    ''' </summary>
    <Value("Integer")>
    InstanceNumberSetting
    ''' <summary>
    ''' COV通報時の送信方法
    ''' </summary>
    <Value()>
    CovTransmissionMethod
    ''' <summary>
    ''' COV通報を確認する
    ''' </summary>
    <Value()>
    ConfirmedCovNotification
    ''' <summary>
    ''' Subscriber Process ID
    ''' </summary>
    <Value("Long")>
    SubscriberProcessID
    ''' <summary>
    ''' 履歴ファイルの保存に関する設定
    ''' </summary>
    <Value()>
    ErrType
    ''' <summary>
    ''' エラーの重要度
    ''' </summary>
    <Value("Integer")>
    LogLevel
    ''' <summary>
    ''' 圧縮対象月
    ''' </summary>
    <Value("Integer")>
    DelLogMonth
    ''' <summary>
    ''' 履歴のDebug出力を行う
    ''' </summary>
    <Value()>
    DebugPrint
    ''' <summary>
    ''' カレンダー表示を更新する
    ''' </summary>
    <Value()>
    CalenderRefresh
    ''' <summary>
    ''' XV バックアップの有無
    ''' </summary>
    <Value()>
    ReadRangeTimeShift
    ''' <summary>
    ''' 入域記録をファイルに出力する
    ''' </summary>
    <Value()>
    EnableEntry
    ''' <summary>
    ''' 離域記録をファイルに出力する
    ''' </summary>
    <Value()>
    EnableLeave
    ''' <summary>
    ''' 第1帰還値は入力値に書き込む
    ''' </summary>
    <Value()>
    FirstFeedbackValueCopy
    ''' <summary>
    ''' I/Oバインド時は入力の Present_Value に書き込む
    ''' </summary>
    <Value()>
    InputPresentValueCopy
    ''' <summary>
    ''' testNewStatus をセットする
    ''' </summary>
    <Value()>
    AddReliability
    ''' <summary>
    ''' 指令値未更新間隔の通信断回数
    ''' </summary>
    <Value("Integer")>
    NotUpdateLimit
    ''' <summary>
    ''' I/Oバインド用の指令値未更新間隔通信断回
    ''' </summary>
    <Value("Integer")>
    NotUpdateLimitIO
    ''' <summary>
    ''' 履歴表示行数
    ''' </summary>
    <Value("Integer")>
    MaxLine
    ''' <summary>
    ''' アラームの数
    ''' </summary>
    <Value("Integer")>
    AlarmMaxCount
    ''' <summary>
    ''' 室内機台数タイプ
    ''' </summary>
    <Value()>
    IndoorCountType
    ''' <summary>
    ''' 通信異常信号オブジェクト
    ''' </summary>
    <Value()>
    CommunicationErrorObject
End Enum
