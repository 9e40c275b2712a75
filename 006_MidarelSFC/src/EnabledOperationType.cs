using System;

namespace Midarel.SFC
{
    /// <summary>
    /// 操作にしたがって、現在の有効操作
    /// 能であるかを示します。
    /// </summary>
    [Flags]
    public enum EnabledOperationType
    {
        /// <summary>
        /// 操作なし
        /// </summary>
        None = 0,
        /// <summary>
        /// 通常
        /// </summary>
        Normal = 1,
        /// <summary>
        /// シートウィンドウが開いていること
        /// </summary>
        ActiveSheetWindow = 2,
        /// <summary>
        /// シートの選択範囲がセル選択されていること
        /// </summary>
        SheetSelectionCell = 4,
        /// <summary>
        /// シートの選択範囲が単行選択されていること
        /// </summary>
        SheetSelectionSingleRow = 8,
        /// <summary>
        /// シートの選択範囲が複数行範囲選択されていること
        /// </summary>
        SheetSelectionMultiRow = 16
    }
}
