namespace Midarel.SFC
{
    /// <summary>
    /// エンジニア端末用TSVファイルのヘッダ種別
    /// </summary>
    public enum EngineerFileHeaderType
    {
        /// <summary>
        /// 標準
        /// </summary>
        Standard,

        /// <summary>
        /// Talviza
        /// </summary>
        Talviza,

        /// <summary>
        /// 正誤表(2)適用後
        /// </summary>
        ErrataType2
    }
}
