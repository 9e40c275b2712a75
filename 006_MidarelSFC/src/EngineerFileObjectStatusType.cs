namespace Midarel.SFC
{
    /// <summary>
    /// オブジェクト状態列挙型
    /// </summary>
    public enum EngineerFileObjectStatusType
    {
        /// <summary>
        /// なし
        /// </summary>
        None,

        /// <summary>
        /// 異常
        /// </summary>
        Alarm,

        /// <summary>
        /// エラーコード
        /// </summary>
        AlarmCode,

        /// <summary>
        /// 運転状態
        /// </summary>
        OperationStatus,

        /// <summary>
        /// 運転モード
        /// </summary>
        OperationMode,

        /// <summary>
        /// ファンスピード
        /// </summary>
        FanSpeed,

        /// <summary>
        /// ルーバー
        /// </summary>
        Louver,

        /// <summary>
        /// ローカルの受付禁止設定
        /// </summary>
        PermitProhibitSetting,

        /// <summary>
        /// フィルタサイン
        /// </summary>
        FilterSign,

        /// <summary>
        /// フィルタサインリセット
        /// </summary>
        FilterSignReset,

        /// <summary>
        /// ベンチレーション運転状態
        /// </summary>
        VentilationStatus,

        /// <summary>
        /// ベンチレーションモード
        /// </summary>
        VentilationMode,

        /// <summary>
        /// ベンチレーションファン
        /// </summary>
        VentilationFan,

        /// <summary>
        /// 外機夜間静音
        /// </summary>
        OutdoorReduceNoiseAtNightTime,

        /// <summary>
        /// 火災報知状態
        /// </summary>
        FireAlarmStatus,

        /// <summary>
        /// 火災報知復帰
        /// </summary>
        FireRestoration,

        /// <summary>
        /// 停電状態
        /// </summary>
        PowerFailureStatus,

        /// <summary>
        /// 電源復帰
        /// </summary>
        PowerRestoration,

        /// <summary>
        /// 発電状態
        /// </summary>
        PowerGeneration,

        /// <summary>
        /// 盗難防止状態
        /// </summary>
        SecurityStatus,

        /// <summary>
        /// 通信エラー
        /// </summary>
        CommunicationError
    }
}
