namespace Midarel.SFC
{
    /// <summary>
    /// オブジェクト列挙型
    /// </summary>
    public enum EngineerFileObjectType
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
        /// 運転状態監視
        /// </summary>
        OperationStatusMonitor,

        /// <summary>
        /// 停止指令
        /// </summary>
        OperationStatusControl,

        /// <summary>
        /// 運転モード監視
        /// </summary>
        OperationModeMonitor,

        /// <summary>
        /// 運転モード指令
        /// </summary>
        OperationModeControl,

        /// <summary>
        /// 設定温度監視
        /// </summary>
        SetTemperatureMonitor,

        /// <summary>
        /// 設定温度指令
        /// </summary>
        SetTemperatureControl,

        /// <summary>
        /// ファンスピード監視
        /// </summary>
        FanSpeedMonitor,

        /// <summary>
        /// ファンスピード指令
        /// </summary>
        FanSpeedControl,

        /// <summary>
        /// ルーバー監視
        /// </summary>
        LouverMonitor,

        /// <summary>
        /// ルーバー指令
        /// </summary>
        LouverControl,

        /// <summary>
        /// 室内温度
        /// </summary>
        RoomTemperature,

        /// <summary>
        /// ローカルの受付禁止状態監視
        /// </summary>
        PermitProhibitOfLocalMonitor,

        /// <summary>
        /// ローカルの受付禁止状態指令
        /// </summary>
        PermitProhibitOfLocalControl,

        /// <summary>
        /// フィルタサイン状態
        /// </summary>
        FilterSignStatus,

        /// <summary>
        /// フィルタサインリセット
        /// </summary>
        FilterSignReset,
        
        /// <summary>
        /// ベンチレーション運転状態監視
        /// </summary>
        VentilationOnOffStatusMonitor,
        
        /// <summary>
        /// ベンチレーションON/OFF指令
        /// </summary>
        VentilationOnOffStatusControl,

        /// <summary>
        /// ベンチレーション冷暖房運転モード監視
        /// </summary>
        VentilationModeMonitor,

        /// <summary>
        /// ベンチレーション冷暖房運転モード指令
        /// </summary>
        VentilationModeControl,

        /// <summary>
        /// ベンチレーション空調風量監視
        /// </summary>
        VentilationAirVolumeMonitor,

        /// <summary>
        /// ベンチレーション空調風量指令
        /// </summary>
        VentilationAirVolumeControl,

        /// <summary>
        /// アキュムレーション運転実績
        /// </summary>
        AccumulatorRecordOfRunning,

        /// <summary>
        /// アキュムレーション室内機要求容量実績
        /// </summary>
        AccumulatorRecordOfIndoorRequestCapacity,

        /// <summary>
        /// トレンドログ運転時間
        /// </summary>
        TrendLogOfRunningTime,

        /// <summary>
        /// トレンドログ制御実温度
        /// </summary>
        TrendLogOfControlRoomTemperature,

        /// <summary>
        /// トレンドログ運転積算時間
        /// </summary>
        TrendLogOfAccumulateRunningTime,

        /// <summary>
        /// トレンドログ室内機要求容量
        /// </summary>
        TrendLogOfIndoorRequestCapacity,

        /// <summary>
        /// トレンドログ制御温度
        /// </summary>
        TrendLogOfControlTemperature,

        /// <summary>
        /// 外機夜間静音
        /// </summary>
        OutdoorReduceNoiseAtNightTime,

        /// <summary>
        /// 火災報知状態
        /// </summary>
        FireAlarmStatus,

        /// <summary>
        /// 火災報知復帰指令
        /// </summary>
        ReturnFireAlarm,

        /// <summary>
        /// 停電状態
        /// </summary>
        PowerOutageStatus,
        /// <summary>
        /// DCプラグ端子停電状態
        /// </summary>
        ReturnPowerOutage,

        /// <summary>
        /// 負荷停電状態
        /// </summary>
        LoadPowerOutageStatus,
        /// <summary>
        /// セキュリティ状態
        /// </summary>
        SecutiryStatus,

        /// <summary>
        /// スケジュール
        /// </summary>
        Schedule,
        /// <summary>
        /// カレンダ
        /// </summary>
        Calendar,

        /// <summary>
        /// 通信エラーフラグ(室内機)
        /// </summary>
        CommunicationErrorIndoorUnit,

        /// <summary>
        /// 通信エラーフラグ(室外機)
        /// </summary>
        CommunicationErrorOutdoorUnit,

        /// <summary>
        /// 通信エラーフラグ(DIOユニット)
        /// </summary>
        CommunicationErrorDioUnit
    }
}
