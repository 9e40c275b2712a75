''' <summary>
''' 室内機設定の列を表す列挙体。
''' </summary>
Public Enum IndoorSettingColumns
    ''' <summary>
    ''' サーバー 列
    ''' </summary>
    ''' <remarks></remarks>
    Server

    ''' <summary>
    ''' IF番号 列
    ''' </summary>
    ''' <remarks></remarks>
    InterfaceNo

    ''' <summary>
    ''' 集中アドレス 列
    ''' </summary>
    ''' <remarks></remarks>
    CentralAddress

    ''' <summary>
    ''' ラインアドレス 列
    ''' </summary>
    ''' <remarks></remarks>
    LineAddress

    ''' <summary>
    ''' 型式 列
    ''' </summary>
    ''' <remarks></remarks>
    ModelNo

    ''' <summary>
    ''' 機種ID 列
    ''' </summary>
    ''' <remarks></remarks>
    ModelID

    ''' <summary>
    ''' ペアリングID 列
    ''' </summary>
    ''' <remarks></remarks>
    ParentID

    ''' <summary>
    ''' 型式 列
    ''' </summary>
    ''' <remarks></remarks>
    ModelName

    ''' <summary>
    ''' ユニット名 列
    ''' </summary>
    ''' <remarks></remarks>
    UnitName

    ''' <summary>
    ''' フロア 列
    ''' </summary>
    ''' <remarks></remarks>
    Floor

    ''' <summary>
    ''' テナント 列
    ''' </summary>
    ''' <remarks></remarks>
    Tenant

    ''' <summary>
    ''' エリア 列
    ''' </summary>
    ''' <remarks></remarks>
    Area

    ''' <summary>
    ''' 出入口解錠(DL)（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    DoorLockChannel

    ''' <summary>
    ''' 火災報知(AL)（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    FireAlarmChannel

    ''' <summary>
    ''' 汎用ﾃﾞｼﾞﾀﾙ入力1(停止)（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    InputStopChannel

    ''' <summary>
    ''' 汎用ﾃﾞｼﾞﾀﾙ入力2(運転)（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    InputOperationChannel

    ''' <summary>
    ''' 汎用ﾃﾞｼﾞﾀﾙ出力1(警報)（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    OutputAlarmChannel

    ''' <summary>
    ''' 汎用ﾃﾞｼﾞﾀﾙ出力2(運転)（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    OutputOperationChannel

    ''' <summary>
    ''' 冷媒漏洩(OL)信号（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    OutputRefrigerantLeakChannel

    ''' <summary>
    ''' 電力計（チャンネル値をもつ）列
    ''' </summary>
    ''' <remarks></remarks>
    PowerMeterChannel

    ''' <summary>
    ''' 運転履歴収集のファイル書込列
    ''' </summary>
    ''' <remarks></remarks>
    FileWrite

    ''' <summary>
    ''' 汎用デジタル入出力機能設定（室内）
    ''' </summary>
    ''' <remarks></remarks>
    GeneralPurposeInterfaceIndoor

    ''' <summary>
    ''' 汎用デジタル入出力機能設定（室外）
    ''' </summary>
    ''' <remarks></remarks>
    GeneralPurposeInterfaceOutdoor

    ''' <summary>
    ''' 制御対象室外機毎判定用  室外機1～No
    ''' </summary>
    ''' <remarks></remarks>
    OutdoorUnitNo

    ''' <summary>
    ''' 殿先シリアル番号
    ''' </summary>
    ''' <remarks></remarks>
    LocalSerialNo

    ''' <summary>
    ''' 電力計I/Oオブジェクト番号
    ''' </summary>
    ''' <remarks></remarks>
    PowerMeterIoNo

    ''' <summary>
    ''' ライン順ソート用文字列
    ''' </summary>
    ''' <remarks></remarks>
    SortString
End Enum
