''' <summary>
''' COVオンオフ設定の列挙体です。
''' </summary>
''' <remarks></remarks>
Public Enum ControlObjectSettingColumns
    ''' <summary>
    ''' オブジェクト名列
    ''' </summary>
    ''' <remarks></remarks>
    ObjectName

    ''' <summary>
    ''' オブジェクト種別列
    ''' </summary>
    ''' <remarks></remarks>
    ObjectType

    ''' <summary>
    ''' COV運用設定
    ''' </summary>
    ''' <remarks></remarks>
    EventMode

    ''' <summary>
    ''' イベント通報の発生判定時間
    ''' </summary>
    ''' <remarks></remarks>
    EventJudgeTime

    ''' <summary>
    ''' COV通報設定列
    ''' </summary>
    ''' <remarks></remarks>
    CovOnOff

    ''' <summary>
    ''' COV通報設定状態列
    ''' </summary>
    ''' <remarks></remarks>
    EventState

    ''' <summary>
    ''' 非正常時の状態フラグ
    ''' </summary>
    ''' <remarks></remarks>
    StatusFlags

    ''' <summary>
    ''' COVのリミット（制限値）に対する範囲設定
    ''' </summary>
    ''' <remarks></remarks>
    LimitEnable

    ''' <summary>
    ''' イベント通報の優先度
    ''' </summary>
    ''' <remarks></remarks>
    EventPriority
End Enum
