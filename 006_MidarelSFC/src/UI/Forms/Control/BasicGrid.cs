/*
 * Extends the Infragistics UltraGrid with a fixed look set in the constructor, a counted paint
 * lock, and helpers for columns, rows, selection and drop-down lists. BeginUpdate and EndUpdate
 * share _lockCount, so nested or overlapping callers suspend painting and row synchronization once
 * and resume them only when the last lock is released. Increment and Decrement rely on this by
 * wrapping their cell writes in that pair. Column and group lookups go through BaseBand, the first
 * band, which matches the single-band view style. Handlers attached in the constructor commit
 * edits on Enter, on checkbox changes and on changed drop-down choices, and open editing on
 * double-click.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using Midarel.SFC.Extensions;
using Midarel.Common.Util;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 共通的に使われる機能を実装したUltraGridクラスです。
    /// </summary>
    public class BasicGrid : UltraGrid
    {
        /// <summary>
        /// 非同期対応で入力データの処理中にロック処理の重複呼び出しを行うと
        /// コントロールの入力が二度と出来なくなるため
        /// 画面制御中にもロック処理を行う場合はこれを使う。
        /// </summary>
        private int _lockCount;

        /// <summary>
        /// Default height of grid rows.
        /// </summary>
        private readonly int DefaultRowHeight = 22;

        /// <summary>
        /// Default height of ValueList items.
        /// </summary>
        private readonly int DefaultListItemHeight = 18;

        /// <summary>
        /// シートを識別する為のキーを返します。
        /// </summary>
        [System.ComponentModel.Description("シートを識別する為のキー文字。")]
        public string SheetKey { get; set; }

        /// <summary>
        /// 最上位のバンドを取得します。
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public UltraGridBand BaseBand { get { return DisplayLayout.Bands[0]; } }

        /// <summary>
        /// セル内にカーソルが存在するかを表す値を取得します。
        /// </summary>
        public bool HasInEditCell
        {
            // CurrentState is a flags value, so this is true while any cell's editor is active;
            // the Enter handler uses it to decide whether to commit the row.
            get { return CurrentState.HasFlag(UltraGridState.InEditMode); }
        }

        /// <summary>
        /// BasicGridクラスのインスタンスを初期化します。
        /// </summary>
        public BasicGrid()
            : base()
        {
            // テキストの描画にGDIレンダラを使う設定
            this.TextRenderingMode = TextRenderingMode.GDI;

            // 行のサイズ設定
            this.DisplayLayout.Override.MinRowHeight = DefaultRowHeight;

            // ビューのスタイル指定(スプレッド風グリッド)
            this.DisplayLayout.ViewStyle = ViewStyle.SingleBand;

            this.DisplayLayout.CaptionVisible = DefaultableBoolean.False;

            //グリッドヘッダ設定
            this.DisplayLayout.Override.HeaderStyle = HeaderStyle.Standard;

            // 枠線を3Dから変更
            this.UseFlatMode = DefaultableBoolean.True;

            // フォントの変更
            this.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(128)));

            // Limiting both column and row scroll regions to one stops the grid from being split
            // into several independently scrolling panes.
            this.DisplayLayout.MaxColScrollRegions = 1;
            this.DisplayLayout.MaxRowScrollRegions = 1;

            // スクロール時のツールヒントを表示しない
            this.DisplayLayout.Override.TipStyleScroll = TipStyle.Hide;

            // 最終行までスクロールする
            this.DisplayLayout.ScrollBounds = ScrollBounds.ScrollToLastItem;

            // スクロールモード指定
            this.DisplayLayout.ScrollStyle = ScrollStyle.Immediate;

            // 列の移動を許可しない
            this.DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed;

            // 列のスワップ機能を使用不可にする
            this.DisplayLayout.Override.AllowColSwapping = AllowColSwapping.NotAllowed;

            // 行の高さを固定にする
            this.DisplayLayout.Override.RowSizing = RowSizing.Fixed;

            // 行の高さを変更可能にする領域を指定する
            this.DisplayLayout.Override.RowSizingArea = RowSizingArea.RowSelectorsOnly;

            // The handlers are attached here, so every instance of this class commits edits and
            // opens editors in the same way without any code in the form.
            this.KeyDown += UltraGrid_KeyDown;
            this.DoubleClickCell += UltraGrid_DoubleClickCell;
            this.CellChange += UltraGrid_CellChange;
            this.AfterCellListCloseUp += BasicGrid_AfterCellListCloseUp;
        }

        /// <summary>
        /// このメソッドは再描画処理の無効化に十分な参照カウントのロック処理を保護します。
        /// </summary>
        public void BeginUpdate()
        {
            // Initial lock
            if (_lockCount == 0)
            {
                // Only the step from zero locks suspends painting and row synchronization; nested
                // calls only raise the count. Because these methods hide the base ones rather than
                // override them, code that holds the grid as UltraGrid calls the uncounted base
                // versions.
                base.BeginUpdate();

                base.SuspendRowSynchronization();
            }

            // For example, two nested BeginUpdate calls leave the count at 2. The first EndUpdate
            // drops it to 1 and painting stays off until the second brings it to 0.
            _lockCount++;
        }

        /// <summary>
        /// このメソッドは<see cref="BeginUpdate"/>の呼び出しによって適用された
        /// 再描画処理の無効化のロック処理を解除します。
        /// <para>
        /// 持ちうるべきロック数より大きく解除した場合、ロック数は変更せず連続エラーとはしません。
        /// </para>
        /// <para>例:持ちうるロックが1で解除数が2の場合、ロック数は1のまま無効ロック情報としても処理しません</para>
        /// </summary>
        public void EndUpdate()
        {
            // すでに描画が再開されている場合はそのまま抜ける
            if (_lockCount == 0)
            {
                // An EndUpdate with no lock held is ignored, so the count never goes below zero
                // and a later BeginUpdate still starts a real lock.
                return;
            }

            _lockCount--;

            // Remove the last lock
            if (_lockCount == 0)
            {
                // Resumes in the reverse order of BeginUpdate: row synchronization first, then
                // painting.
                base.ResumeRowSynchronization();

                base.EndUpdate();
            }
        }

        /// <summary>
        /// このメソッドはドロップダウンリストのアイテムの高さを<see cref="DefaultListItemHeight"/>に設定します。
        /// </summary>
        public void SetAllValueListHeight()
        {
            // Only columns with one of the three drop-down styles are considered. A column whose
            // list is not a ValueList is dropped by the as cast and the null check that follows,
            // so its list height is left unchanged.
            this.GetColumns()
                .Where(c =>
                    c.Style == ColumnStyle.DropDownList
                    || c.Style == ColumnStyle.DropDownValidate
                    || c.Style == ColumnStyle.DropDown)
                .Select(c => c.ValueList as ValueList)
                .Where(v => v != null)
                .Iterate(v =>
                {
                    v.ItemHeight = DefaultListItemHeight;
                });
        }

        /// <summary>
        /// このメソッドは指定したドロップダウンリストのアイテムの高さを<see cref="DefaultListItemHeight"/>に設定します。
        /// </summary>
        public void SetValueListHeight(ValueList valueList)
        {
            // Throws NullReferenceException when valueList is null, because there is no check
            // before the property is set.
            valueList.ItemHeight = DefaultListItemHeight;
        }

        /// <summary>
        /// 静的キャスト処理によるValueList.ValueListItem.DataValueの変換を行います。
        /// </summary>
        /// <typeparam name="T">変換型</typeparam>
        /// <param name="columnIndex">動作対象列番号</param>
        public void SetValueListType<T>(int columnIndex) where T : struct
        {
            // If the column's list is not a ValueList, the cast gives null and the private
            // overload returns without doing anything.
            SetValueListType<T>(GetEnumValueList<T>(GetColumn(columnIndex)));
        }

        /// <summary>
        /// 静的キャスト処理によるValueList.ValueListItem.DataValueの変換を行います。
        /// </summary>
        /// <typeparam name="T">変換型</typeparam>
        /// <param name="columnKey">動作対象列キー</param>
        public void SetValueListType<T>(string columnKey) where T : struct
        {
            // Works like the index overload but finds the column by key. GetEnumValueList runs
            // first, so for an enum T a column without a list gets one before the DataValue
            // conversion.
            SetValueListType<T>(GetEnumValueList<T>(GetColumn(columnKey)));
        }

        /// <summary>
        /// 列のドロップダウンリストを取得します。The designers hold no lists, so an enum column
        /// without one gets a list of every value of the enum, shown by name.
        /// </summary>
        private ValueList GetEnumValueList<T>(UltraGridColumn column) where T : struct
        {
            // Only a column with no list at all gets a new one. An existing list is kept even if
            // it is empty, and for a T that is not an enum nothing is created.
            if (column.ValueList == null && typeof(T).IsEnum)
            {
                var list = new ValueList();
                // The new list gets DefaultListItemHeight before any items are added.
                SetValueListHeight(list);
                // Each item's data value is the boxed enum value and its display text is the
                // member name; for an enum with members A = 0 and B = 1, the items are (A, "A")
                // and (B, "B").
                list.ValueListItems.AddRange(Enum.GetValues(typeof(T)).Cast<object>().Select(v => new ValueListItem(v, v.ToString())).ToArray());
                column.ValueList = list;
            }

            // Returns null when the column's list is not a ValueList, and the private
            // SetValueListType treats null as nothing to do.
            return column.ValueList as ValueList;
        }

        /// <summary>
        /// 再度DataBindしているかを判定した上でテーブルデータをグリッドへ構築して表示します。
        /// </summary>
        /// <param name="source">画面表示データ</param>
        public void SetDataSource(object source)
        {
            // Setting the same reference again is handled by calling DataBind, so the grid is
            // rebuilt from that source. A different reference is assigned as the new DataSource.
            if (DataSource == source)
            {
                DataBind();
            }
            else
            {
                DataSource = source;
            }
        }

        /// <summary>
        /// このメソッドは現在の<see cref="UltraGrid.ActiveRow"/>だけを選択済みにします。
        /// </summary>
        public void SetSelectedActiveRow()
        {
            // With no active row, the current row selection is left as it is.
            if (ActiveRow != null)
            {
                Selected.Rows.Clear();
                ActiveRow.Selected = true;
            }
        }

        /// <summary>
        /// 表示可能なセルを持つ最初の可視行の表示可能なセルをアクティブセルにします。
        /// </summary>
        public void SetActiveFirstCell()
        {
            // GetDataRows(true) skips rows whose HiddenResolved is true, so this is the first
            // visible data row. With no such row, the method returns before the cell selection is
            // cleared.
            var row = GetDataRows(true).FirstOrDefault();

            if (row == null)
            {
                return;
            }

            Selected.Cells.Clear();

            // If every cell in that row is hidden or IsDisabled, FirstOrDefault returns null and
            // ActiveCell is set to null.
            ActiveCell = row.Cells.OfType<UltraGridCell>()
                .FirstOrDefault(c => !c.Hidden && !c.IsDisabled());
        }

        /// <summary>
        /// This Method clear Columns, Rows and Cells from collection of Selected.
        /// </summary>
        public void ClearAllSelected()
        {
            Selected.Columns.Clear();
            Selected.Rows.Clear();
            Selected.Cells.Clear();
        }

        /// <summary>
        /// 指定したキーのグループを取得します。
        /// </summary>
        /// <param name="key">キー</param>
        /// <returns>グループ</returns>
        public UltraGridGroup GetGroup(string key)
        {
            return BaseBand.Groups[key];
        }

        /// <summary>
        /// 指定したインデックスのカラムを取得します。
        /// </summary>
        public UltraGridColumn GetColumn(int index)
        {
            return BaseBand.Columns[index];
        }

        /// <summary>
        /// 指定したキーのカラムを取得します。
        /// </summary>
        public UltraGridColumn GetColumn(string key)
        {
            return BaseBand.Columns[key];
        }

        /// <summary>
        /// カラムを取得します。
        /// </summary>
        public IEnumerable<UltraGridColumn> GetColumns(bool onlyVisible = false)
        {
            // OfType turns the non-generic column collection into a lazy sequence, so the Hidden
            // filter is applied each time the result is enumerated. Columns come in collection
            // order.
            IEnumerable<UltraGridColumn> cols = BaseBand.Columns.OfType<UltraGridColumn>();

            if (!onlyVisible)
            {
                return cols;
            }

            return cols.Where(c => !c.Hidden);
        }

        /// <summary>
        /// このメソッドは<see cref="RowsCollection.GetRowEnumerator"/>メソッドを使用して
        /// データ行を取得します。
        /// <para>他の行の種類は全て無視されます。</para>
        /// </summary>
        public IEnumerable<UltraGridRow> GetDataRows(bool onlyVisible = false)
        {
            IEnumerable<UltraGridRow> rows;
            // Asks the enumerator for data rows only, so group-by rows and other kinds of row are
            // left out.
            rows = Rows.GetRowEnumerator(GridRowType.DataRow, null, null).OfType<UltraGridRow>();

            if (!onlyVisible)
            {
                return rows;
            }

            // HiddenResolved is used rather than Hidden, so a row hidden for any reason, such as a
            // row filter, is also skipped.
            return rows.Where(r => !r.HiddenResolved);
        }

        /// <summary>
        /// このメソッドは選択済みの行を取得します。
        /// </summary>
        /// <remarks>
        /// 各行の<see cref="UltraGridRow.Index"/>に基づいて
        /// 昇順にソートされたすべての選択済み行を返します。
        /// </remarks>
        public IEnumerable<UltraGridRow> GetSelectedRows(bool sorted = false)
        {
            // Unsorted rows come in the order of the Selected collection. With sorted set to true
            // they are ordered by Index, so rows selected as 5, 2, 7 come back as 2, 5, 7.
            if (!sorted)
            {
                return Selected.Rows.OfType<UltraGridRow>();
            }

            IEnumerable<UltraGridRow> result =
                Selected.Rows.OfType<UltraGridRow>().OrderBy(r => r.Index);

            return result;
        }

        /// <summary>
        /// このメソッドは選択済みのセルを取得します。
        /// </summary>
        public IEnumerable<UltraGridCell> GetSelectedCells()
        {
            return Selected.Cells.OfType<UltraGridCell>();
        }

        /// <summary>
        /// このメソッドは操作不可セルを持つ選択済みセルが
        /// 存在するかを判定します。
        /// </summary>
        public bool HasSelectedReadOnlyCell()
        {
            // 行で選択されているすべてのセルを取得
            if (!GetSelectedRows().SelectMany(r => r.Cells.OfType<UltraGridCell>())
                .Any(c => !c.Hidden && !c.IsAllowEdit()))
            {
                // Reached when no visible cell of any selected row fails IsAllowEdit. The answer
                // then depends on the individually selected cells, and hidden cells are not
                // excluded here.
                return GetSelectedCells().Any(c => !c.IsAllowEdit());
            }
            // One visible cell in a selected row that fails IsAllowEdit is enough to return true,
            // without checking the cell selection.
            return true;
        }

        /// <summary>
        /// このメソッドはドロップダウンリストを除いた編集可能な選択済みのセルをインクリメントしていきます。
        /// </summary>
        public void Increment()
        {
            // The try/finally pairs BeginUpdate with EndUpdate, so painting resumes even if
            // IncrementString or a value assignment throws part way through the selection.
            try
            {
                BeginUpdate();

                // Only cells that pass IsAllowEdit and whose resolved style is not DropDownList
                // are changed; cells with the DropDown and DropDownValidate styles are still
                // included.
                GetSelectedCells().Where(c => c.IsAllowEdit() && !(c.StyleResolved == ColumnStyle.DropDownList))
                    .Iterate(c =>
                    {
                        // Convert.ToString turns null or DBNull into an empty string, which is
                        // then treated as "0" before incrementing.
                        string text = Convert.ToString(c.Value);
                        if (string.IsNullOrEmpty(text))
                        {
                            text = "0";
                        }

                        // インクリメント処理を行う
                        text = StringUtils.IncrementString(text);

                        //　インクリメントした文字を代入
                        c.Value = text;
                    });
            }
            finally
            {
                EndUpdate();
            }
        }

        /// <summary>
        /// このメソッドはドロップダウンリストを除いた編集可能な選択済みのセルをデクリメントしていきます。
        /// </summary>
        public void Decrement()
        {
            try
            {
                BeginUpdate();

                // Uses the same filter, empty-to-"0" rule and lock pairing as Increment, but takes
                // DecrementString from StringUtility in another namespace.
                GetSelectedCells().Where(c => c.IsAllowEdit() && !(c.StyleResolved == ColumnStyle.DropDownList))
                    .Iterate(c =>
                    {
                        string text = Convert.ToString(c.Value);
                        if (string.IsNullOrEmpty(text))
                        {
                            text = "0";
                        }

                        // デクリメント処理を行う
                        text = Midarel.SFC.Utility.StringUtility.DecrementString(text);

                        //　デクリメントした文字を代入
                        c.Value = text;
                    });
            }
            finally
            {
                EndUpdate();
            }
        }

        /// <summary>
        /// アクティブセルのテキスト長をフィールドの長さに収めて補正します。
        /// </summary>
        public void CorrectTextLength()
        {
            // The null-conditional makes a missing active cell compare as null, which is not Edit,
            // so the method also returns when no cell is active.
            if (ActiveCell?.StyleResolved != ColumnStyle.Edit)
            {
                // エディットでない場合終了
                return;
            }

            // While the cell is being edited, the editor's value is replaced so the shortened text
            // appears in the open editor. Otherwise the cell value is written directly. Both use
            // AdjustMaxByte with the column's MaxLength.
            if (ActiveCell.IsInEditMode)
            {
                ActiveCell.EditorResolved.Value =
                    ActiveCell.Text.AdjustMaxByte(ActiveCell.Column.MaxLength);
            }
            else
            {
                ActiveCell.Value =
                    ActiveCell.Text.AdjustMaxByte(ActiveCell.Column.MaxLength);
            }
        }

        /// <summary>
        /// このメソッドは<see cref="Infragistics.Win.ValueListItem.DataValue"/>を
        /// 指定した型へ静的キャストを行い変換します。
        /// </summary>
        private void SetValueListType<T>(ValueList valueList) where T : struct
        {
            // A null list, as GetEnumValueList returns for a column whose list is not a ValueList,
            // ends the call with no change.
            if (valueList == null)
            {
                return;
            }

            valueList.ValueListItems.OfType<ValueListItem>()
                .Iterate(v =>
                {
                    // This is an unboxing cast. A boxed int can be unboxed to an enum T whose
                    // underlying type is int, so such items become enum values. A null DataValue
                    // or a boxed value of another type throws, and any items before it stay
                    // converted.
                    v.DataValue = (T)v.DataValue;
                });
        }

        /// <summary>
        /// Enterで行う編集確定処理
        /// </summary>
        private void UltraGrid_KeyDown(object sender, KeyEventArgs e)
        {
            switch (e.KeyCode)
            {
                case Keys.Return:
                    // The row is committed and the key marked handled only while a cell is being
                    // edited; otherwise Enter keeps the grid's normal behaviour.
                    if (HasInEditCell)
                    {
                        // The two false arguments give the shift and control key states for the
                        // action.
                        PerformAction(UltraGridAction.CommitRow, false, false);
                        e.Handled = true;
                    }
                    break;
            }
        }

        /// <summary>
        /// ダブルクリックで行う編集開始・ドロップダウンを開く処理
        /// </summary>
        private void UltraGrid_DoubleClickCell(object sender, DoubleClickCellEventArgs e)
        {
            // Cells already in edit mode, or whose resolved activation is not AllowEdit, are left
            // alone, so read-only and disabled cells do not open on double-click.
            if (e.Cell.IsInEditMode
                || e.Cell.ActivationResolved != Activation.AllowEdit)
            {
                return;
            }

            // A DropDownList cell toggles its list; a cell of any other style enters edit mode.
            UltraGridAction action =
                e.Cell.StyleResolved == ColumnStyle.DropDownList ?
                UltraGridAction.ToggleDropdown : UltraGridAction.EnterEditMode;

            // The cell is made active and the grid is focused before the action, because
            // PerformAction works on the active cell.
            ActiveCell = e.Cell;
            Focus();
            PerformAction(action);
        }

        /// <summary>
        /// CheckBox選択時に更新が走らないので強制的に値更新処理
        /// </summary>
        private void UltraGrid_CellChange(object sender, CellEventArgs e)
        {
            // Commits the row on each checkbox change, so the new checked state is written without
            // leaving the cell.
            if (e.Cell.StyleResolved == ColumnStyle.CheckBox)
            {
                PerformAction(UltraGridAction.CommitRow);
            }
        }

        /// <summary>
        /// <see cref="BasicGrid"/> 動的ドロップダウンリスト操作設定後更新
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BasicGrid_AfterCellListCloseUp(object sender, CellEventArgs e)
        {
            // Commits only when closing the list left the cell's value changed; closing the list
            // without a new choice commits nothing.
            if (e.Cell.DataChanged)
            {
                PerformAction(UltraGridAction.CommitRow);
            }
        }
    }
}
