namespace Midarel.SFC
{
    /// <summary>
    /// ツリーノード種別
    /// </summary>
    public enum TreeNodeType
    {
        /// <summary>
        /// トップ
        /// </summary>
        Top,
        /// <summary>
        /// 機種
        /// </summary>
        Equipment,
        /// <summary>
        /// 外機トップ
        /// </summary>
        OutdoorTop,
        /// <summary>
        /// 外機
        /// </summary>
        Outdoor,
        /// <summary>
        /// 室内機トップ
        /// </summary>
        IndoorTop,
        /// <summary>
        /// 室内機
        /// </summary>
        Indoor,
    }
}
