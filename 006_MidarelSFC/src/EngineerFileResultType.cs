namespace Midarel.SFC
{
    /// <summary>
    /// エンジニア端末用TSVファイル操作結果種別
    /// </summary>
    public enum EngineerFileResultType
    {
        /// <summary>
        /// データ行
        /// </summary>
        Data,

        /// <summary>
        /// ヘッダ行
        /// </summary>
        Header
    }
}
