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
        SheetSelectionMultiRow = 16,
        // States that the grid views of the settings editor report through GridOperation: which
        // rows and cells of a grid are selected (each its own bit, like the sheet states above).
        All = 1 << 5,
        Add = 1 << 6,
        Cell = 1 << 7,
        GridSelection = 1 << 8,
        GridSelectionSingle = 1 << 9,
        GridSelectionCell = 1 << 10,
        GridSelectionRow = 1 << 11,
        GridSelectionRows = 1 << 12,
        GridSelectionOnlyRow = 1 << 13,
        GridSelectionFirstRow = 1 << 14,
        GridSelectionFirstRows = 1 << 15,
        GridSelectionLastRow = 1 << 16,
        GridSelectionLastRows = 1 << 17,
        GridSelectionAllRows = 1 << 18,
        GridSelectionCellRowFirst = 1 << 19,
        GridSelectionCellRowFirstTop = 1 << 20,
        GridSelectionCellRowFirstBottom = 1 << 21,
        GridSelectionCellRowFirstAll = 1 << 22,
        GridSelectionCellRowsFollow = 1 << 23,
        GridSelectionCellRowsFollowTop = 1 << 24,
        GridSelectionCellRowsFollowBottom = 1 << 25,
        GridSelectionCellRowsFollowAll = 1 << 26
    }
}
