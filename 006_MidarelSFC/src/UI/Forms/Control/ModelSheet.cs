/*
 * Adds clipboard, keyboard and editing behaviour to an ElTabelle sheet. Cut only marks a range.
 * The paste that follows empties the cut cells, then writes the clipboard's "XML Spreadsheet" data
 * cell by cell from the top-left of the active selection. That XML is parsed as plain text into a
 * grid of strings sized from the Table tag, using one of several strategies depending on how many
 * Data elements it holds. BeginUpdate and EndUpdate share a nesting counter, so bulk edits inside
 * one another switch redraw and recalculation back on only once, when the outermost EndUpdate
 * runs. Other members handle Enter key shortcuts, newline handling in text editors, locking of the
 * first column and selection queries.
 */
namespace Midarel.SFC.UI.Forms.Control
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.IO;
    using System.Linq;
    using System.Windows.Forms;
    using System.Xml;
    using global::GrapeCity.Win.ElTabelleSheet;
    using global::GrapeCity.Win.ElTabelleSheet.Editors;
    using VALRIVIA.Framework.UI.Forms.Control;
    using Midarel.Common.Util;
    using Midarel.SFC.Extensions;
    using Midarel.SFC.Utility;

    /// <summary>
    /// モデルシートコントローラです。
    /// </summary>
    [LicenseProvider(typeof(LicenseProvider))]
    public class ModelSheet : BasicSheet
    {
        /// <summary>
        /// 既定の行高
        /// </summary>
        private const int DefaultRowHeight = 24;

        /// <summary>
        /// セル位置フォーマット
        /// </summary>
        private const string CellPositionFormat = "{0}{1}";

        /// <summary>
        /// セル範囲フォーマット
        /// </summary>
        private const string SelectRangeFormat = "R{0} x C{1}";

        /// <summary>
        /// 表開始タグ
        /// </summary>
        private const string TableStartTag = "<Table";

        /// <summary>
        /// 行開始タグ
        /// </summary>
        private const string RowStartTag = "<Row";

        /// <summary>
        /// 行終了タグ
        /// </summary>
        private const string RowEndTag = "</Row>";

        /// <summary>
        /// セル開始タグ
        /// </summary>
        private const string CellStartTag = "<Cell";

        /// <summary>
        /// データ終了タグ
        /// </summary>
        private const string DataEndTag = "</Data>";

        /// <summary>
        /// XML内Indexの値
        /// </summary>
        private const string XmlIndexValue = "Index=";

        /// <summary>
        /// タグ終了
        /// </summary>
        private const string TagEnd = ">";

        /// <summary>
        /// 切取フラグ
        /// </summary>
        private bool _isCut;

        /// <summary>
        /// 切取範囲
        /// </summary>
        private Range _cutRange;

        /// <summary>
        /// UpdateLockのカウント
        /// </summary>
        private int _lockCount;

        /// <summary>
        /// シートキーを取得または設定します。
        /// </summary>
        public string SheetKey { get; set; }

        /// <summary>
        /// ModelSheet_ClippingDataイベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">データ</param>
        private void ModelSheet_ClippingData(object sender, ClippingDataEventArgs e)
        {
            // Handles Cut, Copy and Paste. Setting e.Cancel stops the sheet's own action, and
            // leaving it unset lets that action run.
            switch (e.ClippingAction)
            {
                case ClippingAction.Cut:
                    //----
                    // 切取
                    //----

                    if (e.Data == null && EditState)
                    {
                        // While a cell is being edited and there is no clipboard data, the cut
                        // goes to the cell's text or number editor. The cut flag is not set, so a
                        // later paste clears nothing.
                        this.ClippingDataIsEdit(e);
                        return;
                    }

                    // それ以外

                    // 切取フラグをON
                    _isCut = true;

                    // 切取範囲を取得
                    _cutRange = this.GetActiveSelection();
                    // Nothing is removed here. The flag and the range stay until the next XML
                    // paste, which empties the range in ClearCutRange.
                    break;
                case ClippingAction.Copy:
                    //----
                    // コピー
                    //----
                    if (EditState)
                    {
                        // During editing, the editor copies its own text and cancels the event.
                        // Otherwise the event stays uncancelled and the sheet's default copy runs.
                        this.ClippingDataIsEdit(e);
                    }

                    // それ以外

                    // そのまま処理を続行
                    break;
                // Only clipboard data holding the "XML Spreadsheet" format takes the custom path
                // below. Any other data is left to the active editor or to the default paste.
                case ClippingAction.Paste:
                    //----
                    // 貼付
                    //----

                    if (e.Data == null || !e.Data.GetDataPresent("XML Spreadsheet"))
                    {
                        if (EditState)
                        {
                            this.ClippingDataIsEdit(e);
                        }

                        // Returns without setting e.Cancel when not editing, so the sheet's
                        // built-in paste handles plain data.
                        return;
                    }

                    // それ以外
                    // 標準の貼付を「キャンセル」
                    e.Cancel = true;

                    // XML文字列を取得
                    var reader = new XmlTextReader((MemoryStream)e.Data.GetData("XML Spreadsheet"));
                    // With no resolver, the reader does not fetch any external resource that the
                    // clipboard XML refers to.
                    reader.XmlResolver = null;
                    reader.MoveToContent();
                    // The root element's inner markup is kept as a raw string. All later parsing
                    // runs on this string with IndexOf and Substring, not on an XML tree.
                    var xml = reader.ReadInnerXml();

                    // コピー元がExcelかそうでないか判定
                    var isExcel = false;
                    // The source counts as Excel only when the markup contains the Excel office
                    // namespace URN. This choice later picks the gap handling path and the newline
                    // conversion.
                    if (xml.Contains("urn:schemas-microsoft-com:office:excel"))
                    {
                        isExcel = true;
                    }

                    // 貼り付けテキスト情報を作成
                    var pasteData = this.CreatePasteData(xml, isExcel);

                    // 貼り付け範囲を取得
                    var selectRange = this.GetActiveSelection();

                    // 切取貼付時を行う: the cut cells are emptied before the paste, so a moved
                    // name is not refused as already used by the cell it comes from.
                    if (_isCut)
                    {
                        // 切取対象を空白にする
                        this.ClearCutRange();

                        // 切取フラグをOFF
                        _isCut = false;
                    }

                    // 文字列を貼り付け
                    this.PasteText(selectRange, pasteData, isExcel);

                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// ModelSheet_EnterEditイベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">データ</param>
        private void ModelSheet_EnterEdit(object sender, EnterEditEventArgs e)
        {
            // Puts the caret at the end of the current text when editing starts, so typing appends
            // instead of replacing. Editors other than TextEditor are left as they are.
            if (this.ActiveCell.Editor is TextEditor)
            {
                var editor = (TextEditor)this.ActiveCell.Editor;

                // 編集開始時にカーソルを末尾に移動する様にする
                editor.CursorPosition = ActiveCell.Text.Length;
                ActiveCell.Editor = editor;
            }
        }

        /// <summary>
        /// ModelSheet_KeyDownイベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">データ</param>
        private void ModelSheet_KeyDown(object sender, KeyEventArgs e)
        {
            // Alt+Enter in a multi-line TextEditor being edited inserts a line break at the caret.
            // All other keys pass through unchanged.
            switch (e.KeyCode)
            {
                case Keys.Enter:
                    // Enterキー
                    if (e.Modifiers == Keys.Alt)
                    {
                        // Altキー
                        if (this.EditState && ActiveCell.Editor is TextEditor)
                        {
                            if (((TextEditor)ActiveCell.Editor).MultiLine)
                            {
                                // 複数行のエディタが利用されている場合、改行する
                                var editor = (TextEditor)ActiveCell.Editor;
                                var cursorPos = editor.CursorPosition;
                                // Example: text "ab" with the caret at 1 becomes "a" + NewLine +
                                // "b". The caret moves to 1 + NewLine.Length, which puts it just
                                // after the break.
                                ActiveCell.Text = ActiveCell.Text.Insert(editor.CursorPosition, Environment.NewLine);
                                editor.CursorPosition = cursorPos + Environment.NewLine.Length;

                                // Suppressing the key press keeps Enter from also reaching the
                                // sheet, so the edit does not end and the caret does not move to
                                // another cell.
                                e.SuppressKeyPress = true;
                            }
                        }
                    }

                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// TextEditorのときにエディットバーの改行文字を削除する
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">データ</param>
        private void ModelSheet_LeaveEdit(object sender, LeaveEditEventArgs e)
        {
            // アクティブセルの取得
            base.CellPosition = base.ActivePosition;
            // CellPosition is set to the active cell first, so GetCellInfo reads that cell's
            // editor.
            var cell = base.GetCellInfo(this.CellPosition, CellInfo.Editor);
            if (!(cell is TextEditor))
            {
                return;
            }

            if (!((TextEditor)cell).MultiLine)
            {
                // 改行文字を削除
                string text = base.ActiveCell.Text;
                // Single-line text editors drop CR and LF. For example, pasted "a\r\nb" is stored
                // as "ab". Multi-line editors keep their breaks.
                text = text.Replace("\r", string.Empty).Replace("\n", string.Empty);
                base.ActiveCell.Text = text;
            }
        }

        /// <summary>
        /// ショートカット_最終行のEnterキーを判定するイベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">e</param>
        private void ModelSheet_ShortCutNotifyEnter(object sender, ShortCutNotifyEventArgs e)
        {
            // 最終行の場合
            if (this.ActivePosition.Row == this.MaxRows - 1)
            {
                // 下セルへ移動をしない
                this.EditState = false;
            }
        }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        protected override void Initialize()
        {
            // Runs after base initialization, so the combo item height is computed from the rows
            // and columns the sheet has at that point. The four handlers are then attached.
            base.Initialize();

            // コンボボックスの高さ設定
            this.SetSuperiorComboHeight();

            // セル編集を終了したときのイベント
            base.LeaveEdit += new LeaveEditEventHandler(this.ModelSheet_LeaveEdit);

            // KeyboardDownのイベント
            base.KeyDown += new KeyEventHandler(this.ModelSheet_KeyDown);

            // EnterEdit時のイベント
            base.EnterEdit += new EnterEditEventHandler(this.ModelSheet_EnterEdit);

            // Clippingイベント
            base.ClippingData += this.ModelSheet_ClippingData;
        }

        /// <summary>
        /// シートの再描画と再計算を無効にします。
        /// </summary>
        public void BeginUpdate()
        {
            // Only the first call of a nested series turns off redraw and auto calculation. Later
            // calls only raise the count. For example, an outer BeginUpdate makes it 1 and
            // Increment's own call makes it 2.
            if (_lockCount == 0)
            {
                this.Redraw = false;
                this.AutoCalculate = false;
            }

            _lockCount++;
        }

        /// <summary>
        /// シートの再描画と再計算を有効にします。
        /// </summary>
        public void EndUpdate()
        {
            // An EndUpdate with no matching BeginUpdate does nothing, so the count never goes
            // below zero.
            if (_lockCount == 0)
            {
                return;
            }

            _lockCount--;
            // Redraw and calculation come back only when the outermost caller ends. In the example
            // above, Increment's EndUpdate only brings the count back to 1.
            if (_lockCount == 0)
            {
                this.Redraw = true;
                this.AutoCalculate = true;
            }
        }

        /// <summary>
        /// 選択行情報を取得します。
        /// </summary>
        /// <param name="onlyEnabled">有効のみかどうか</param>
        /// <returns>選択行情報</returns>
        public Row[] GetSelectedRowItems(bool onlyEnabled = false)
        {
            // Keyed by row index, so the result is sorted ascending with no duplicates. Selected
            // blocks for rows 5-6 and 2-5 give rows 2, 3, 4, 5 and 6.
            var rowItems = new SortedDictionary<int, Row>();
            this.GetSelectedRows().Iterate(r =>
            {
                for (int rs = r.TopRow; rs <= r.BottomRow; rs++)
                {
                    Row row = this.Rows[rs];
                    if (onlyEnabled)
                    {
                        // When onlyEnabled is true, disabled rows are left out of the result.
                        if (!row.Enabled)
                        {
                            continue;
                        }
                    }

                    // A row that is covered by more than one selected block is added only once.
                    if (!rowItems.ContainsKey(rs))
                    {
                        rowItems.Add(rs, row);
                    }
                }
            });

            return rowItems.Values.ToArray();
        }

        /// <summary>
        /// 選択されているセルの上位置アクティブ行index
        /// </summary>
        /// <returns>上位置アクティブ行index</returns>
        public int GetSelectedTopRow()
        {
            // Reads the first selection block, while GetActiveSelection reads the last one.
            // Returns -1 when there is no block or the block is empty.
            Range[] blocks = this.GetBlocks(BlocksType.Selection);
            if (blocks.Length == 0)
            {
                return -1;
            }

            if (blocks[0].IsEmpty)
            {
                return -1;
            }

            return blocks[0].TopRow;
        }

        /// <summary>
        /// 選択されているセルの一番下の行index
        /// </summary>
        /// <returns>一番下の行index</returns>
        public int GetSelectedBottomRow()
        {
            // Like GetSelectedTopRow, this reads only the first selection block and returns -1
            // when none is usable.
            Range[] blocks = this.GetBlocks(BlocksType.Selection);
            if (blocks.Length == 0)
            {
                return -1;
            }

            if (blocks[0].IsEmpty)
            {
                return -1;
            }

            return blocks[0].BottomRow;
        }

        /// <summary>
        /// シートのショートカットを設定する。
        /// </summary>
        public void SetSheetShortCut()
        {
            // Enterキーが押されたかのイベントを定義したショートカットキーをセットする
            var notify = new ShortCut(Keys.Enter, KeyAction.NextRow);
            // Only plain Enter is linked to ModelSheet_ShortCutNotifyEnter. On the last row that
            // handler ends editing.
            notify.ShortCutNotify += this.ModelSheet_ShortCutNotifyEnter;
            this.ShortCuts.Add(notify);

            // ShiftキーとEnterキーの組合せのキーと処理制御
            this.ShortCuts.Add(Keys.Shift | Keys.Enter, KeyAction.PrevRow);

            // CtrlキーとEnterキーの組合せのキーと処理制御
            this.ShortCuts.Add(Keys.Control | Keys.Enter, KeyAction.EditLeave);

            // F2キーと処理制御
            this.ShortCuts.Add(Keys.F2, KeyAction.EditEnter);
        }

        /// <summary>
        /// 参照用数式を取得する。
        /// </summary>
        /// <returns>数式文字列</returns>
        public string GetReferenceFormulaActivePosition()
        {
            string str = string.Empty;
            if (this.MaxRows > 0)
            {
                // Builds a cell reference with a 1-based column turned to letters and a 1-based
                // row. Active column 2 and row 4 give ToAlphabet(3) followed by "5". A sheet with
                // no rows gives an empty string.
                str = string.Format(CellPositionFormat, VALRIVIA.Framework.Util.StringUtils.ToAlphabet(this.ActivePosition.Column + 1), this.ActivePosition.Row + 1);
            }

            return str;
        }

        /// <summary>
        /// 選択範囲の情報を選択している行数、列数を文字列整形した文を返す。
        /// </summary>
        /// <returns>選択範囲の行数、列数を整形した文字列</returns>
        public string GetSelectedRowColumnCount()
        {
            Range[] range = this.GetBlocks(BlocksType.Selection);
            // Uses the last selection block. A block of 3 rows by 2 columns gives "R3 x C2". At
            // least one block must exist, or the index is out of range.
            return string.Format(SelectRangeFormat, range[range.Length - 1].RowCount, range[range.Length - 1].ColumnCount);
        }

        /// <summary>
        /// 選択範囲にロックされているセルが含まれるかチェック
        /// </summary>
        /// <returns>含まれているかどうか</returns>
        public bool CheckLockedCell()
        {
            var selection = this.GetSelection();
            foreach (var range in selection)
            {
                for (int c = range.LeftColumn; c <= range.RightColumn; c++)
                {
                    for (int r = range.TopRow; r <= range.BottomRow; r++)
                    {
                        // Stops at the first cell in any selected range that is locked or
                        // disabled.
                        if (this[c, r].Lock || !this[c, r].Enabled)
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// 選択範囲のロックされていないコンボ以外のセルの値をインクリメントする。
        /// </summary>
        public void Increment()
        {
            try
            {
                this.BeginUpdate();

                var selection = this.GetSelection();
                foreach (var range in selection)
                {
                    for (int c = range.LeftColumn; c <= range.RightColumn; c++)
                    {
                        for (int r = range.TopRow; r <= range.BottomRow; r++)
                        {
                            // Skips locked cells and any cell whose editor's ToString contains
                            // "Combo", ignoring case.
                            if (!this[c, r].Lock && this[c, r].Editor.ToString().IndexOf("Combo", StringComparison.OrdinalIgnoreCase) < 0)
                            {
                                string val = Convert.ToString(this[c, r].Value);
                                if (string.IsNullOrEmpty(val))
                                {
                                    // An empty or null value counts as "0" before it is passed to
                                    // the increment helper.
                                    val = "0";
                                }

                                this.SetValue(c, r, StringUtils.IncrementString(val));
                            }
                        }
                    }
                }
            }
            finally
            {
                // The finally block always runs EndUpdate, so an exception during the loop still
                // leaves the update count balanced.
                this.EndUpdate();
            }
        }

        /// <summary>
        /// 選択範囲のロックされていないコンボ以外のセルの値をデクリメントする。
        /// </summary>
        public void Decrement()
        {
            try
            {
                this.BeginUpdate();

                var selection = this.GetSelection();
                foreach (var range in selection)
                {
                    for (int c = range.LeftColumn; c <= range.RightColumn; c++)
                    {
                        for (int r = range.TopRow; r <= range.BottomRow; r++)
                        {
                            // Uses the same filter as Increment: locked cells and combo editors
                            // are skipped.
                            if (!this[c, r].Lock && this[c, r].Editor.ToString().IndexOf("Combo", StringComparison.OrdinalIgnoreCase) < 0)
                            {
                                string val = Convert.ToString(this[c, r].Value);
                                if (string.IsNullOrEmpty(val))
                                {
                                    // An empty value counts as "0", the same as in Increment.
                                    val = "0";
                                }

                                this.SetValue(c, r, StringUtility.DecrementString(val));
                            }
                        }
                    }
                }
            }
            finally
            {
                // Keeps BeginUpdate and EndUpdate balanced even if the decrement fails.
                this.EndUpdate();
            }
        }

        /// <summary>
        /// 列Noセルのロック状態を切替
        /// </summary>
        /// <param name="isEditNo">編集状態</param>
        public void ChangeNoColumnsLock(bool isEditNo)
        {
            // 行数がない場合は何も処理しない
            if (this.MaxRows == 0)
            {
                // With zero rows the range "A1:A0" would not make sense, so the method returns
                // early.
                return;
            }

            // 編集中だと解除できないのでここで解除
            if (this.EditState)
            {
                this.EditState = false;
            }

            if (isEditNo)
            {
                // 編集不可
                this.CellRange = new Range("A1:A" + this.MaxRows);
                // CellRange picks the whole first column, for example "A1:A20" when MaxRows is 20.
                // The CellLock and CellForeColor settings that follow apply to that range.
                this.CellLock = true;
                this.CellForeColor = this.DisabledForeColor;
                this.Protect = true;
                return;
            }

            // 編集可
            this.CellRange = new Range("A1:A" + this.MaxRows);
            this.CellLock = false;
            this.CellForeColor = this.ForeColor;
            this.Protect = false;
        }

        /// <summary>
        /// 列行のEditorを取得する
        /// </summary>
        /// <typeparam name="T">Editorインスタンス</typeparam>
        /// <param name="position">セル位置</param>
        /// <returns>Editor</returns>
        public T GetEditor<T>(Position position) where T : class
        {
            // Passes the position's column and row to the overload below.
            return this.GetEditor<T>(position.Column, position.Row);
        }

        /// <summary>
        /// 列行のEditorを取得する
        /// </summary>
        /// <typeparam name="T">Editorインスタンス</typeparam>
        /// <param name="column">列</param>
        /// <param name="row">行</param>
        /// <returns>Editor</returns>
        public T GetEditor<T>(int column, int row) where T : class
        {
            // Returns null when the cell's editor is not of type T, because of the "as" cast.
            return this[column, row].Editor as T;
        }

        /// <summary>
        /// 画面設計情報読み込み
        /// </summary>
        /// <param name="designData">画面設計情報</param>
        public void LoadDesign(byte[] designData)
        {
            // The byte array is wrapped in a stream that is disposed once Load returns.
            using (var ms = new MemoryStream(designData))
            {
                this.Load(ms);
            }
        }

        /// <summary>
        /// コンボボックスの高さと行の高さを同じにする
        /// </summary>
        private void SetSuperiorComboHeight()
        {
            var height = DefaultRowHeight;
            if (this.Rows.Count > 0)
            {
                // The first row is fitted to its content, and its height becomes the item height.
                // DefaultRowHeight of 24 is used only when there are no rows.
                this.AutofitRowHeight(0);
                height = this.Rows[0].Height;
            }

            for (var i = 0; i <= this.MaxColumns - 1; i++)
            {
                if (this.Columns[i].Editor is SuperiorComboEditor)
                {
                    var edit = (SuperiorComboEditor)this.Columns[i].Editor;
                    edit.ItemHeight = height;
                    // The changed editor is assigned back to the column, the same pattern as
                    // ModelSheet_EnterEdit uses for cell editors.
                    this.Columns[i].Editor = edit;
                }
            }
        }

        /// <summary>
        /// セルの切取範囲を空文字にする
        /// </summary>
        private void ClearCutRange()
        {
            // Called from the paste path before PasteText writes anything, so cells in the cut
            // range that the pasted block covers are written again afterwards.
            try
            {
                this.BeginUpdate();

                // アクティブ範囲の取得
                var acitveRange = this.GetActiveSelection();

                // 切取範囲を空文字にする
                for (var ci = _cutRange.LeftColumn; ci <= _cutRange.RightColumn; ci++)
                {
                    // Cells inside the current selection are skipped. For example, cutting A1:A3
                    // and pasting with A2 selected empties A1 and A3 and leaves A2 to be
                    // overwritten.
                    for (var ri = _cutRange.TopRow; ri <= _cutRange.BottomRow; ri++)
                    {
                        // 貼付範囲内か判定
                        if (ri >= acitveRange.TopRow
                            && ri <= acitveRange.BottomRow
                            && ci >= acitveRange.LeftColumn
                            && ci <= acitveRange.RightColumn)
                        {
                            continue;
                        }

                        this[ci, ri].Text = string.Empty;
                    }
                }
            }
            finally
            {
                this.EndUpdate();
            }
        }

        /// <summary>
        /// テキストを貼り付け
        /// </summary>
        /// <param name="selectRange">貼付範囲</param>
        /// <param name="pasteData">貼付データ</param>
        /// <param name="isExcel">コピー元がExcelならTrue</param>
        private void PasteText(Range selectRange, Collection<List<string>> pasteData, bool isExcel)
        {
            try
            {
                this.BeginUpdate();

                // The paste starts at the selection's top-left cell, whatever the selection's
                // size. Data larger than the selection extends past it.
                Position pastePosition = new Position(selectRange.LeftColumn, selectRange.TopRow);

                // 貼り付けた終了位置を初期化(貼り付け開始位置と同じにする)
                var columnEndPaste = pastePosition.Column;
                var rowEndPaste = pastePosition.Row;

                // Xmlループ数を貼り付け
                for (var r = 0; r <= pasteData.Count - 1; r++)
                {
                    // XmlのColumnループ数を貼り付け
                    for (var c = 0; c <= pasteData[r].Count - 1; c++)
                    {
                        // 貼り付け位置を算出
                        var pastePositinColumn = pastePosition.Column + c;
                        // Row r and column c of the data go to the anchor plus that offset. With
                        // anchor (1,2), data cell [1][0] goes to column 1, row 3.
                        var pastePositinRow = pastePosition.Row + r;

                        // 最大(列数、行数)を超えた場合は貼り付けしない
                        if (pastePositinColumn >= this.MaxColumns || pastePositinRow >= this.MaxRows)
                        {
                            // Cells beyond MaxColumns or MaxRows are skipped, not added. With
                            // anchor column 1, 2 data columns and MaxColumns 2, the second column
                            // is dropped.
                            continue;
                        }

                        // 貼り付けるテキストの取得
                        var pasteText = pasteData[r][c];

                        // EXCELから値として判断されている時は改行処理を行う
                        if (!string.IsNullOrEmpty(pasteText) & isExcel)
                        {
                            // For Excel sources, each LF in the text is turned into CRLF.
                            pasteText = this.LineFeedToNewLine(pasteText);
                        }

                        // 貼り付け
                        this[pastePositinColumn, pastePositinRow].Text = pasteText;

                        // 貼り付け終了位置を更新
                        if (pastePositinColumn > columnEndPaste)
                        {
                            // Tracks the furthest column and row actually written, so the
                            // reselection below covers only cells inside the sheet.
                            columnEndPaste = pastePositinColumn;
                        }

                        if (pastePositinRow > rowEndPaste)
                        {
                            rowEndPaste = pastePositinRow;
                        }
                    }
                }

                // 貼り付けたセル分を反転させる
                this.UIReSelection(new Range(pastePosition.Column, pastePosition.Row, columnEndPaste, rowEndPaste));
            }
            finally
            {
                // Balances the BeginUpdate above, so redraw comes back even if writing a cell
                // throws.
                this.EndUpdate();
            }
        }

        /// <summary>
        /// 貼り付けデータの作成
        /// </summary>
        /// <param name="xml">XML文字列</param>
        /// <param name="isExcel">コピー元がExcelならTrue</param>
        /// <returns>セル配列</returns>
        private Collection<List<string>> CreatePasteData(string xml, bool isExcel)
        {
            // ヘッダを削除、変な数値が入る時があるので削除しています
            var heaeder1 = "</Styles>";
            // Everything up to and including "</Styles>" is cut off. The Table search and the Data
            // count then start after the style definitions.
            xml = xml.Remove(0, xml.IndexOf(heaeder1, StringComparison.Ordinal) + heaeder1.Length);

            // Table要素内を取得
            var tableFirstNumber = xml.IndexOf(TableStartTag, StringComparison.Ordinal);
            // Takes the whole opening Table tag, from "<Table" to its first ">", which holds the
            // expanded row and column count attributes.
            var tableStartTag = xml.Substring(tableFirstNumber, xml.IndexOf(TagEnd, tableFirstNumber, StringComparison.Ordinal) + 1 - tableFirstNumber);

            // 列数(Columns)、行数(Rows)、 取得
            var columns = int.Parse(this.GetXmlSearchTextValue(tableStartTag, "ExpandedColumnCount="));
            // Both count attributes must be present. An absent one gives an empty string, which
            // int.Parse rejects.
            var rows = int.Parse(this.GetXmlSearchTextValue(tableStartTag, "ExpandedRowCount="));
            // Expected cell count. ExpandedColumnCount="2" and ExpandedRowCount="3" give 6.
            var rowCountMax = columns * rows;

            // 貼り付ける文字列を格納するためのコレクションを作成
            // 貼り付ける選択行数分ループ
            var pasteStringArray = new Collection<List<string>>();
            // Makes a rows by columns grid filled with empty strings. Cells that the parsers below
            // do not reach stay empty.
            for (var rc = 0; rc <= rows - 1; rc++)
            {
                // 画面項目行を作成
                var itemStringArray = new List<string>();

                // 画面項目行の列数分ループ
                for (var cc = 0; cc <= columns - 1; cc++)
                {
                    // 画面項目列を空文字で初期化
                    itemStringArray.Add(string.Empty);
                }

                // 画面項目行を追加
                pasteStringArray.Add(itemStringArray);
            }

            // EditTextを数カウント
            var xaxisString = 0;
            // Counts the closing Data tags, which is the number of cells that carry a value.
            var countDataEnd = 0;
            while (true)
            {
                // データ終了タグの位置を取得
                int dataEndNumber = xml.IndexOf(DataEndTag, xaxisString, StringComparison.Ordinal);

                // データ終了タグがない場合
                if (dataEndNumber < 0)
                {
                    break;
                }

                // 文字列のカウントアップ
                countDataEnd++;

                // 次の始め位置を更新
                xaxisString = dataEndNumber + DataEndTag.Length;
            }

            // データ終了タグと行数が合うか
            if (countDataEnd == rowCountMax)
            {
                // 歯抜けのセルなし
                pasteStringArray = this.CreatePasteDataNoBlank(xml, pasteStringArray);
            }
            else if (countDataEnd == 0)
            {
                // 歯抜けのセルのみ
                pasteStringArray = this.CreatePasteDataAllBlank(pasteStringArray);
            }
            else if (countDataEnd < rowCountMax)
            {
                // 歯抜けあり
                if (isExcel)
                {
                    // コピー元がExcelの場合
                    pasteStringArray = this.CreatePasteDataMixedBlankFromExcel(pasteStringArray);
                    // Returns before the entity conversion below, so text taken from the clipboard
                    // is stored as it stands.
                    return pasteStringArray;
                }

                // コピー元がElTabelleの場合
                pasteStringArray = this.CreatePasteDataMixedBlankFromElTabelle(xml, pasteStringArray);
            }

            // 特殊文字変換
            for (int r = 0; r <= pasteStringArray.Count - 1; r++)
            {
                // Applies to the NoBlank, AllBlank and ElTabelle paths. Empty cells are not passed
                // to ConvertSpecialChar.
                for (int c = 0; c <= pasteStringArray[r].Count - 1; c++)
                {
                    string str = pasteStringArray[r][c];

                    if (!string.IsNullOrEmpty(str))
                    {
                        str = this.ConvertSpecialChar(str);
                    }

                    pasteStringArray[r][c] = str;
                }
            }

            return pasteStringArray;
        }

        /// <summary>
        /// コピー範囲内にEditorが設定されていない箇所がない場合の貼り付けデータ
        /// </summary>
        /// <param name="xml">XML文字列</param>
        /// <param name="pasteData">貼付文字列配列</param>
        /// <returns>貼付文字列配列</returns>
        private Collection<List<string>> CreatePasteDataNoBlank(string xml, Collection<List<string>> pasteData)
        {
            // Reads cells in row-major order. Each closing Data tag fills the next grid cell, so
            // this path is valid only when every cell has a Data element.
            var xaxisString = 0;
            for (var r = 0; r <= pasteData.Count - 1; r++)
            {
                for (var c = 0; c <= pasteData[r].Count - 1; c++)
                {
                    // データ終了タグの位置を取得
                    int dataEndNumber = xml.IndexOf(DataEndTag, xaxisString, StringComparison.Ordinal);

                    // データ終了タグがなければ何もしない
                    if (dataEndNumber < 0)
                    {
                        // Reached only if there are fewer Data tags than grid cells. The cell
                        // keeps its empty string.
                        continue;
                    }

                    // データ開始タグの位置を取得
                    int dataStartNumber = xml.LastIndexOf(TagEnd, dataEndNumber, StringComparison.Ordinal);

                    // タグ内の文字列を抽出
                    pasteData[r][c] = xml.Substring(dataStartNumber + 1, dataEndNumber - (dataStartNumber + 1));

                    // 次の始め位置を更新
                    xaxisString = dataEndNumber + DataEndTag.Length;
                }
            }

            // The same collection instance is filled and returned. CreatePasteData reassigns it
            // without copying.
            return pasteData;
        }

        /// <summary>
        /// 歯抜けのセルのみの場合
        /// </summary>
        /// <param name="pasteData">貼付文字列配列</param>
        /// <returns>貼付文字列配列</returns>
        private Collection<List<string>> CreatePasteDataAllBlank(Collection<List<string>> pasteData)
        {
            // Sets every grid cell to empty again. This is the case with no Data element at all.
            for (var r = 0; r <= pasteData.Count - 1; r++)
            {
                for (var c = 0; c <= pasteData[r].Count - 1; c++)
                {
                    pasteData[r][c] = string.Empty;
                }
            }

            return pasteData;
        }

        /// <summary>
        /// コピー元がExcelで範囲内に文字がない場合などは 「<Cell></Cell>」 の表記がない行があり
        /// 位置計算で取得が難しくなるので歯抜けセルの場合はクリップボードのテキスト貼付データを作成
        /// 改行は "\r\n" で判定
        /// </summary>
        /// <param name="pasteData">貼付文字列配列</param>
        /// <returns>Excelから貼り付けた文字列の配列</returns>
        private Collection<List<string>> CreatePasteDataMixedBlankFromExcel(Collection<List<string>> pasteData)
        {
            // クリップボード文字列の取得
            string text = Clipboard.GetText();

            // 改行単位の配列を取得(貼付文字列を取得)
            var lineArrayList = new List<string>();
            // Splits the clipboard text at each CRLF. Text after the last CRLF does not become a
            // row.
            int lineStartNumber = 0;
            while (true)
            {
                int lineNumber = text.IndexOf("\r\n", lineStartNumber, StringComparison.Ordinal);
                if (lineNumber < 0)
                {
                    break;
                }

                // Each line becomes one grid row, and its tab-separated fields fill the columns in
                // order.
                lineArrayList.Add(text.Substring(lineStartNumber, lineNumber - lineStartNumber));

                // 次の始め位置を更新
                lineStartNumber = lineNumber + "\r\n".Length;
            }

            // 縦ループ(貼付行数Select範囲分貼り付け)
            for (int r = 0; r <= lineArrayList.Count - 1; r++)
            {
                // タブ単位の配列を取得(貼付列でSplit分割を行い1つの文字列を取得)
                string[] columnArray = lineArrayList[r].Split('\t');

                // 横ループ(列数Select範囲分貼り付け)
                for (int c = 0; c <= columnArray.Length - 1; c++)
                {
                    // Relies on the clipboard text having no more lines or tab fields than the
                    // XML's row and column counts, since the grid was sized from those.
                    pasteData[r][c] = columnArray[c];
                }
            }

            // AddNewRowのための行を削除
            // 改行文字を入れた際にExcelは「"」で囲い
            // ElTabelleでコピーした時に連結で値を向かえに行くので削除
            for (int r = 0; r <= pasteData.Count - 1; r++)
            {
                for (int c = 0; c <= pasteData[r].Count - 1; c++)
                {
                    string str = pasteData[r][c];

                    // A cell holding a line break has its first and last characters removed, which
                    // are the quotes wrapped around it. The text "x\ny" in quotes becomes x\ny.
                    if (str.Contains("\n"))
                    {
                        // 変換判定を取得
                        str = str.Remove(0, 1);
                        // The second check uses the already trimmed str, so both steps act on the
                        // same text.
                        str = str.Remove(str.Length - 1, 1);

                        // 変換を行う
                        pasteData[r][c] = str;
                    }

                    // Each doubled quote is reduced to one. For example, a""b becomes a"b.
                    if (str.Contains("\"\""))
                    {
                        // ダブルコーテーションを削除
                        int doubleQuotationNumber = 0;
                        while (true)
                        {
                            // Searching resumes one character after the removal point, so the
                            // quote just kept is not matched again.
                            int doubleQuotation = str.IndexOf("\"\"", doubleQuotationNumber, StringComparison.Ordinal);
                            if (doubleQuotation < 0)
                            {
                                break;
                            }

                            // 文字列の削除
                            str = str.Remove(doubleQuotation, 1);

                            // 次の始め位置を更新
                            doubleQuotationNumber = doubleQuotation + 1;
                        }

                        pasteData[r][c] = str;
                    }
                }
            }

            return pasteData;
        }

        /// <summary>
        /// コピー元がElTabelleで範囲内に文字がない場合などは 「＜Cell＞＜/Cell＞」 の表記がない行があり
        /// 位置計算で取得が難しくなるのでElTabelleの時は「Index=」を探しに行き設定して処理を行う
        /// </summary>
        /// <param name="xml">XML文字列</param>
        /// <param name="pasteData">貼り付け行列部分配列</param>
        /// <returns>貼付文字列配列</returns>
        private Collection<List<string>> CreatePasteDataMixedBlankFromElTabelle(string xml, Collection<List<string>> pasteData)
        {
            // 行の単位の配列を取得(列情報を取得)
            var rowArrayList = new List<string>();
            // Cuts the XML into row segments. Each segment runs from "<Row" through its matching
            // "</Row>".
            int rowStartNumber = xml.IndexOf(RowStartTag, StringComparison.Ordinal);
            while (true)
            {
                int rowEndNumber = xml.IndexOf(RowEndTag, rowStartNumber, StringComparison.Ordinal);
                if (rowEndNumber < 0)
                {
                    break;
                }

                // Each segment includes its closing "</Row>", which the cell loop uses as the end
                // bound for the last cell.
                rowArrayList.Add(xml.Substring(rowStartNumber, rowEndNumber + RowEndTag.Length - rowStartNumber));

                // 次の始め位置を更新
                rowStartNumber = rowEndNumber + RowEndTag.Length;
            }

            // 縦ループ(貼付行数Select範囲分貼り付け)
            for (int rc = 0; rc <= rowArrayList.Count - 1; rc++)
            {
                // 1つの行情報を取得
                string rowSplitTarget = rowArrayList[rc];

                // indexCount is the 1-based column of the current cell. It starts at 0 and is
                // raised before each cell is stored.
                int cellStartNumber = 0;
                // Cells are filled in order; a cell after skipped columns names its column with
                // Index= (1-based).
                var indexCount = 0;
                while (true)
                {
                    var indexNumber = rowSplitTarget.IndexOf(CellStartTag, cellStartNumber, StringComparison.Ordinal);
                    int cellEndNumber = 0;

                    // 行情報内にセル情報がない場合
                    if (indexNumber < 0)
                    {
                        break;
                    }

                    // 編集項目(列数)カウント
                    indexCount++;

                    // 「Index=」があればその列へ
                    var cellTag = rowSplitTarget.Substring(indexNumber, rowSplitTarget.IndexOf(TagEnd, indexNumber, StringComparison.Ordinal) + 1 - indexNumber);
                    // Example: with 3 columns, "<Cell><Data>a</Data></Cell><Cell
                    // ss:Index=\"3\"><Data>c</Data></Cell>" puts "a" in column 0 and "c" in column
                    // 2, and column 1 stays empty.
                    var cellIndex = this.GetXmlSearchTextValue(cellTag, XmlIndexValue);
                    if (!string.IsNullOrEmpty(cellIndex))
                    {
                        // Index= resets the running column. Cells without it then continue
                        // counting from this value.
                        indexCount = int.Parse(cellIndex);
                    }

                    // The last expected cell, and a cell that no other Cell tag follows, is
                    // bounded by the Row end tag; earlier cells by the next Cell tag.
                    if (indexCount < pasteData[rc].Count)
                    {
                        // 行内に次のセル情報がある場合
                        cellEndNumber = rowSplitTarget.IndexOf(CellStartTag, indexNumber + CellStartTag.Length, StringComparison.Ordinal);
                    }
                    // IndexOf gives -1 when no further Cell tag exists, and cellEndNumber stays 0
                    // when the branch above was skipped. Both cases fall back to the Row end tag.
                    if (cellEndNumber <= 0)
                    {
                        // 行内に次のセル情報がない場合
                        cellEndNumber = rowSplitTarget.IndexOf(RowEndTag, indexNumber + CellStartTag.Length, StringComparison.Ordinal);
                    }

                    // The Data search is limited to this cell's own span, so a cell with no Data
                    // stores an empty string instead of taking a later cell's value.
                    string tagContentString = string.Empty;

                    // データ終了タグを探す(テキストボックスやコンボボックス設定では 「<Data ss:Type="String">」 となるため)
                    var endDataNumber = rowSplitTarget.IndexOf(DataEndTag, indexNumber, cellEndNumber - indexNumber, StringComparison.Ordinal);

                    // データ終了タグがある場合
                    if (endDataNumber >= 0)
                    {
                        // データ開始タグの位置を取得
                        var startDataNumber = rowSplitTarget.LastIndexOf(TagEnd, endDataNumber, StringComparison.Ordinal);

                        // タグ内の文字列を抽出
                        tagContentString = rowSplitTarget.Substring(startDataNumber + 1, endDataNumber - (startDataNumber + 1));
                    }

                    // 貼り付けデータに値を設定する
                    pasteData[rc][indexCount - 1] = tagContentString;

                    // 次の始め位置を更新
                    cellStartNumber = cellEndNumber;
                }
            }

            return pasteData;
        }

        /// <summary>
        /// XML内にある指定した検索文字の設定値を取得する
        /// </summary>
        /// <param name="xml">XML文字列</param>
        /// <param name="searchText">検索文字列</param>
        /// <returns>文字を取得した場合は文字列 文字がない場合は「String.Empty」</returns>
        private string GetXmlSearchTextValue(string xml, string searchText)
        {
            // 指定配列文字の検索
            var searchTextNumber = xml.IndexOf(searchText, StringComparison.Ordinal);

            // 検索文字が見つからない場合
            if (searchTextNumber < 0)
            {
                // An empty string tells the caller the attribute is absent.
                // CreatePasteDataMixedBlankFromElTabelle uses this to keep its running column
                // count.
                return string.Empty;
            }

            // ダブルクオーテーションの位置を検索
            var doubleQuotationStart = xml.IndexOf("\"", searchTextNumber + searchText.Length, StringComparison.Ordinal);

            // 検索した文字列でダブルクオーテーション囲まれていた文字を切り取る
            return xml.Substring(doubleQuotationStart + 1, xml.IndexOf("\"", doubleQuotationStart + 1, StringComparison.Ordinal) - (doubleQuotationStart + 1));
        }

        /// <summary>
        /// 選択範囲の最後のブロックを取得
        /// </summary>
        /// <returns>選択範囲</returns>
        private Range GetActiveSelection()
        {
            // Uses the last selection block, which is also the block for the cut range and the
            // paste anchor. At least one block must exist.
            Range[] blocks = this.GetBlocks(BlocksType.Selection);
            return blocks[blocks.Length - 1];
        }

        /// <summary>
        /// EditorがNumberとTextの場合
        /// </summary>
        /// <param name="e">ClippingDataEventArgs</param>
        private void ClippingDataIsEdit(ClippingDataEventArgs e)
        {
            // Text and number editors do the action themselves on the text being edited. Editors
            // of any other type leave the event unchanged, so the sheet's default action runs.
            if (this.ActiveCell.Editor is TextEditor)
            {
                var editor = (TextEditor)this.ActiveCell.Editor;
                switch (e.ClippingAction)
                {
                    case ClippingAction.Cut:
                        editor.Cut();
                        break;

                    case ClippingAction.Copy:
                        editor.Copy();
                        break;

                    case ClippingAction.Paste:
                        editor.Paste();
                        break;

                    default:
                        break;
                }

                // Cancelling keeps the sheet from also cutting, copying or pasting the whole cell
                // after the editor has done so.
                e.Cancel = true;
                return;
            }

            if (this.ActiveCell.Editor is NumberEditor)
            {
                var editor = (NumberEditor)this.ActiveCell.Editor;
                switch (e.ClippingAction)
                {
                    case ClippingAction.Cut:
                        editor.Cut();
                        break;

                    case ClippingAction.Copy:
                        editor.Copy();
                        break;

                    case ClippingAction.Paste:
                        editor.Paste();
                        break;

                    default:
                        break;
                }

                // Cancels for the number editor on the same grounds as for the text editor above.
                e.Cancel = true;
            }
        }

        /// <summary>
        /// 画面改行コードをGrapeCity用に変換
        /// </summary>
        /// <param name="targetText">変換文字列</param>
        /// <returns>変換後の文字列</returns>
        private string LineFeedToNewLine(string targetText)
        {
            // Turns each LF into CRLF. For example, "a\nb" becomes "a\r\nb".
            var lineFeedNumber = 0;
            while (true)
            {
                // Searching resumes after the inserted pair, so the same LF is not found again and
                // the loop ends.
                var lineFeed = targetText.IndexOf("\n", lineFeedNumber, StringComparison.OrdinalIgnoreCase);
                if (lineFeed < 0)
                {
                    break;
                }

                // 文字列の削除
                targetText = targetText.Remove(lineFeed, 1);

                // 改行文字
                targetText = targetText.Insert(lineFeed, "\r\n");

                // 次の始め位置を更新
                lineFeedNumber = lineFeed + "\r\n".Length;
            }

            return targetText;
        }

        /// <summary>
        /// 特殊変換文字を適切な特殊文字に変換
        /// </summary>
        /// <param name="targetText">変換文字列</param>
        /// <returns>変換後の文字列</returns>
        private string ConvertSpecialChar(string targetText)
        {
            // &lt;
            if (targetText.Contains("&lt;"))
            {
                targetText = this.ConvertSpecialChar(targetText, "&lt;", "<");
            }

            // &gt;
            if (targetText.Contains("&gt;"))
            {
                targetText = this.ConvertSpecialChar(targetText, "&gt;", ">");
            }

            // &quot;
            if (targetText.Contains("&quot;"))
            {
                targetText = this.ConvertSpecialChar(targetText, "&quot;", "\"");
            }

            // &apos;
            if (targetText.Contains("&apos;"))
            {
                targetText = this.ConvertSpecialChar(targetText, "&apos;", "'");
            }

            // &amp; comes last, so a text such as "&amp;lt;" stays "&lt;"
            if (targetText.Contains("&amp;"))
            {
                targetText = this.ConvertSpecialChar(targetText, "&amp;", "&");
            }

            return targetText;
        }

        /// <summary>
        /// 特殊変換文字列を適切な特殊文字に変換
        /// </summary>
        /// <param name="targetText">変換文字列</param>
        /// <param name="convertBefore">変換前</param>
        /// <param name="convertAfter">変換後</param>
        /// <returns>変換後の文字列</returns>
        private string ConvertSpecialChar(string targetText, string convertBefore, string convertAfter)
        {
            // Replaces every occurrence of convertBefore, left to right. For example, "a&lt;&lt;b"
            // with "&lt;" and "<" becomes "a<<b".
            if (targetText.Contains(convertBefore))
            {
                var convertNumber = 0;
                while (true)
                {
                    // 変換前の検索
                    var convert = targetText.IndexOf(convertBefore, convertNumber, StringComparison.Ordinal);
                    if (convert < 0)
                    {
                        break;
                    }

                    // 文字列の削除
                    targetText = targetText.Remove(convert, convertBefore.Length);

                    // 文字列の挿入
                    targetText = targetText.Insert(convert, convertAfter);

                    // 次の始め位置を更新
                    convertNumber = convert + 1;
                }
            }

            return targetText;
        }
    }
}
