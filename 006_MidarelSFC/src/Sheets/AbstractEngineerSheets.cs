/*
 * Provides the shared base for editable settings sheets. It wraps a ModelSheet grid and a
 * MessageManager, hooks the grid's value, key and edit-end events, and leaves SetValue,
 * SetDefault, Validate and Save to subclasses. Every value change is relayed as the Edited event.
 * Leaving a text cell adjusts its length and rejects forbidden characters, and on failure the user
 * is kept in the cell. Helpers for vertical merging, row tags and message boxes are offered to
 * subclasses. The registered country is read once and cached in a static field that every sheet
 * shares.
 */
namespace Midarel.SFC.Sheets {
    using System;
    using System.Windows.Forms;
    using GrapeCity.Win.ElTabelleSheet;
    using GrapeCity.Win.ElTabelleSheet.Editors;
    using VALRIVIA.Framework.UI.Forms.Control;
    using Midarel.SFC.Manager;
    using Midarel.SFC.UI.Forms.Control;
    using Midarel.SFC.Extensions;

    /// <summary>
    /// 技コン出力設定シートオーバーライド用クラス
    /// </summary>
    public abstract class AbstractEngineerSheets {

        /// <summary>
        /// Cache behind CurrentCountry; it is static, so the first read by any sheet instance fixes
        /// the value for all later instances in the process.
        /// </summary>
        private static CountryTypes? _currentCountry;

        /// <summary>
        /// 基底シート 取得
        /// </summary>
        public ModelSheet BaseSheet { get; private set; }

        /// <summary>
        /// メッセージ 取得
        /// </summary>
        public MessageManager Message { get; private set; }

        /// <summary>
        /// 編集イベント ※メソッド/フィールド参照用
        /// </summary>
        public event EventHandler Edited;

        /// <summary>
        /// 現在登録国 取得
        /// </summary>
        protected static CountryTypes CurrentCountry {
            get {
                // Only the first access reads the correspondence model; later calls reuse the
                // cached value without reading it again.
                if (!_currentCountry.HasValue) {
                    var manager = new CorrespondenceModelManager();
                    _currentCountry = manager.Read().CountryType;
                }

                return _currentCountry.Value;
            }
        }

        /// <summary>
        /// 禁止文字
        /// </summary>
        private string _exclusionCharacter = "<>\"&':;,#\t";

        /// <summary>
        /// Both references are stored before the null check, so a sheet built with no grid still
        /// exposes Message but gets no event handlers and no sorting change.
        /// </summary>
        public AbstractEngineerSheets(ModelSheet sheet, MessageManager message) {
            this.BaseSheet = sheet;
            this.Message = message;

            if (this.BaseSheet == null) {
                return;
            }

            // Sorting stays off so row indices keep matching the order rows were filled in, which
            // GetRowTag and the subclasses' index loops rely on.
            this.BaseSheet.SortEnabled = false;
            this.BaseSheet.ValueChanged += this.BaseSheet_ValueChanged;
            this.BaseSheet.CellNotify += this.BaseSheet_CellNotify;
            this.BaseSheet.LeaveEdit += this.BaseSheet_LeaveEdit;
        }

        /// <summary>
        /// 編集時実行イベント
        /// </summary>
        /// <param name="e">イベント引数</param>
        protected virtual void OnEdited(EventArgs e) {
            this.Edited?.Invoke(this, e);
        }

        /// <summary>
        /// 編集時イベント
        /// </summary>
        /// <param name="sender">コントロール</param>
        /// <param name="e">イベント引数</param>
        private void BaseSheet_ValueChanged(object sender, ValueChangedEventArgs e) {
            // Every cell value change, whatever its source, is reported as one Edited notification
            // with empty arguments.
            this.OnEdited(new EventArgs());
        }

        /// <summary>
        /// キーアップ後イベント
        /// </summary>
        /// <param name="sender">コントロール</param>
        /// <param name="e">イベント引数</param>
        private void BaseSheet_CellNotify(object sender, CellNotifyEventArgs e) {
            try {
                // ダイレクト編集入力制御対応
                if (e.Name != CellNotifyEvents.DirectEditKeyDown && e.Name != CellNotifyEvents.KeyUp) {
                    return;
                }

                // For direct-edit key presses and key-ups, the edit state is cleared inside an
                // update bracket; EndUpdate in finally closes the bracket even if clearing throws.
                this.BaseSheet.BeginUpdate();

                // セル編集状態
                this.BaseSheet.EditState = false;
            } catch (Exception ex) {
                this.ShowException(ex);
            } finally {
                this.BaseSheet.EndUpdate();
            }
        }

        /// <summary>
        /// セル編集終了時イベント
        /// </summary>
        /// <param name="sender">コントロール</param>
        /// <param name="e">イベント引数</param>
        private void BaseSheet_LeaveEdit(object sender, LeaveEditEventArgs e) {
            try {
                // Only text-editor cells are adjusted and checked; a cell with any other editor
                // finishes editing untouched.
                if (this.BaseSheet.GetEditor<TextEditor>(this.BaseSheet.ActivePosition) == null) {
                    return;
                }

                // 文字列超過時対応
                this.CorrectTextLength();

                // 入力文字に禁止文字が含有していないか検証
                this.ValidateExclusionChar(this.BaseSheet.ActiveCell.Text);
            } catch (ApplicationException ex) {
                // A forbidden-character ApplicationException is shown as a warning and cancels the
                // edit end, so focus stays in the cell for correction; any other exception is
                // shown as an error and editing ends normally.
                this.ShowApplicationException(ex);
                e.Cancel = true;
            } catch (Exception ex) {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// セルの行を結合します。
        /// </summary>
        /// <param name="column">列番号</param>
        protected void MergeCellVertical(int column) {

            // start and end bound the current run of equal texts. For column texts A, A, B, C, C:
            // rows 0-1 merge when B is reached, B alone is skipped because start equals end, and
            // rows 3-4 merge after the loop. With zero or one row the loop never runs and nothing
            // merges.
            var start = 0;
            var end = 0;

            // 列処理
            for (int i = 0; i < this.BaseSheet.MaxRows - 1; i++) {
                var currentText = this.BaseSheet[column, i].Text;
                var nextText = this.BaseSheet[column, i + 1].Text;

                // テキストが同一
                if (string.Equals(currentText, nextText)) {
                    end = i + 1;
                    continue;
                }

                // テキスト不一致の場合も同じセルの場合は結合しない
                if (start != end) {
                    this.BaseSheet.Merge(new Range(column, start, column, end));
                }

                start = i + 1;
                end = start;
            }

            // 列のデータが終わる時にセルの結合が終わらなければ最後で結合する。
            if (start != end) {
                this.BaseSheet.Merge(new Range(column, start, column, end));
            }
        }

        /// <summary>
        /// セット済みのデフォルト値の変更確認
        /// </summary>
        /// <returns>ダイアログ押下種類</returns>
        protected bool ConfirmSetDefault() {
            // True only when the user picks OK in the OK/Cancel box; Cancel or closing the box
            // returns false.
            return this.ShowConfirmMessage(MessageID.QCNC2408, MessageBoxIcon.Question) == DialogResult.OK;
        }

        /// <summary>
        /// 文字列超過時対応
        /// </summary>
        protected void CorrectTextLength() {
            // No active cell means nothing is being edited, so there is nothing to adjust.
            if (this.BaseSheet.ActiveCell == null) {
                return;
            }

            var editor = this.BaseSheet.GetEditor<TextEditor>(this.BaseSheet.ActivePosition);
            if (editor == null) {
                return;
            }

            // The cell text is replaced with AdjustMaxByte's result for the editor's MaxLength.
            // BaseSheet_LeaveEdit calls this before the forbidden-character check, so the check
            // sees the adjusted text.
            this.BaseSheet.ActiveCell.Text = this.BaseSheet.ActiveCell.Text.AdjustMaxByte(editor.MaxLength);
        }

        /// <summary>
        /// テキストに禁止文字が含有していないか検証
        /// </summary>
        /// <param name="text">テキスト</param>
        protected void ValidateExclusionChar(string text) {
            char exclusionText;
            // The forbidden set holds angle brackets, double and single quotes, ampersand, colon,
            // semicolon, comma, hash and tab. The character reported by HasExclusionChar goes into
            // message QCNC2410. Throwing lets LeaveEdit cancel the edit and makes a subclass
            // Validate stop at the first bad row.
            if (text.HasExclusionChar(this._exclusionCharacter.ToCharArray(), out exclusionText)) {
                throw new ApplicationException(MessageManagerExtensions.GetMessage(this.Message, MessageID.QCNC2410, exclusionText));
            }
        }

        /// <summary>
        /// 行のタグ返却
        /// </summary>
        /// <typeparam name="T">タグ格納オブジェクト型</typeparam>
        /// <param name="row">行番号</param>
        /// <returns>行のタグ格納データ</returns>
        protected T GetRowTag<T>(int row) where T : class {
            // The as cast returns null when the row's tag is missing or is not a T, so callers
            // need SetValue to have tagged every row first.
            return this.BaseSheet.Rows[row].Tag as T;
        }

        #region オーバーライド定義
        /// <summary>
        /// 値設定処理
        /// </summary>
        public abstract void SetValue();

        /// <summary>
        /// セット済みのデフォルト値を変更します。
        /// </summary>
        public abstract void SetDefault();

        /// <summary>
        /// シートが持つ値の妥当性を評価し、異常があれば例外を発行します。
        /// </summary>
        public abstract void Validate();

        /// <summary>
        /// 保存データの格納を行います。
        /// </summary>
        public abstract void Save();

        #endregion

        #region シート内部処理
        /// <summary>
        /// メッセージ枠表示
        /// </summary>
        /// <param name="messageID">メッセージ定数</param>
        /// <param name="icons">メッセージ枠アイコン</param>
        /// <param name="args">置換文字配列</param>
        protected void ShowMessage(MessageID messageID, MessageBoxIcon icons, params object[] args) {
            // The sheet's parent control owns the box and its text becomes the caption; a sheet
            // with no parent gets a null caption.
            System.Windows.Forms.MessageBox.Show(this.BaseSheet.Parent,
                this.Message.GetMessage(messageID, args),
                this.BaseSheet.Parent?.Text,
                MessageBoxButtons.OK,
                icons);
        }

        /// <summary>
        /// 確認メッセージ枠表示
        /// </summary>
        /// <param name="messageID">メッセージ定数</param>
        /// <param name="icons">メッセージ枠アイコン</param>
        /// <param name="args">置換文字配列</param>
        /// <returns>ダイアログ押下種類</returns>
        protected DialogResult ShowConfirmMessage(MessageID messageID, MessageBoxIcon icons, params object[] args) {
            return System.Windows.Forms.MessageBox.Show(this.BaseSheet.Parent,
                this.Message.GetMessage(messageID, args),
                this.BaseSheet.Parent?.Text,
                MessageBoxButtons.OKCancel,
                icons);
        }

        /// <summary>
        /// システム例外表示
        /// </summary>
        /// <param name="ex">例外</param>
        protected void ShowApplicationException(Exception ex) {
            System.Windows.Forms.MessageBox.Show(this.BaseSheet.Parent,
                ex.Message,
                this.BaseSheet.Parent?.Text,
                MessageBoxButtons.OK,
                MessageBoxIcon.Warning);
        }

        /// <summary>
        /// 例外表示
        /// </summary>
        /// <param name="ex">例外</param>
        protected void ShowException(Exception ex) {
            // The exception is written to the trace before the box appears, so it is recorded even
            // though the user may see only the generic message text.
            Common.Trace.Write(ex);

            // SF10036「操作に失敗しました。」メッセージ表示
            var message = this.Message.GetMessage(MessageID.SF10036);
            // Falls back to the exception's own message when SF10036 yields no text.
            if (string.IsNullOrEmpty(message)) {
                message = ex.Message;
            }

            System.Windows.Forms.MessageBox.Show(this.BaseSheet.Parent,
                message,
                this.BaseSheet.Parent?.Text,
                MessageBoxButtons.OK,
                MessageBoxIcon.Error);
        }
        #endregion
    }
}
