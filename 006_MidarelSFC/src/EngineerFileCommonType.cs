namespace Midarel.SFC
{
    /// <summary>
    /// エンジニア端末用TSVファイル内で使用する共通項目
    /// </summary>
    public enum EngineerFileCommonType
    {
        /// <summary>
        /// なし
        /// </summary>
        None,

        /// <summary>
        /// ヘッダパターン
        /// </summary>
        HeaderPattern,

        /// <summary>
        /// 未対応文言
        /// </summary>
        NoSupportText,

        /// <summary>
        /// スケジュール数
        /// </summary>
        ScheduleCount,

        /// <summary>
        /// カレンダ数
        /// </summary>
        CalendarCount,

        /// <summary>
        /// AIO用高低温度リミット
        /// </summary>
        HighLowLimitForAIO,

        /// <summary>
        /// 機番桁数値
        /// </summary>
        DeviceNumberLength,

        /// <summary>
        /// 設定温度用小数点数値
        /// </summary>
        DecimalPointForSetTemperature,

        /// <summary>
        /// 区切り文字
        /// </summary>
        CsvSeparator,

        /// <summary>
        /// 日時
        /// </summary>
        Date,

        /// <summary>
        /// 作成者
        /// </summary>
        Author
    }
}
