namespace Midarel.SFC
{
    /// <summary>
    /// 温度検出点種別
    /// </summary>
    public enum EngineerFileTemperaturePointType
    {
        /// <summary>
        /// なし
        /// </summary>
        None,

        /// <summary>
        /// AIのみ
        /// </summary>
        OnlyAI,

        /// <summary>
        /// すべて
        /// </summary>
        All
    }
}
