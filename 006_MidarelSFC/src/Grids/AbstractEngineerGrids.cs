/*
 * Shared base for the editable settings grids. The constructor wires grid events that flag unsaved
 * edits, block forbidden characters when a text cell leaves edit mode, handle bad cell data and
 * turn cleared numeric cells into zero. Subclasses fill the grid in SetValue, reset it in
 * SetDefault, check it in Validate and copy it back in Save. They reuse the helpers here for
 * batched redraws, confirmations and message boxes. Validation problems travel as
 * ApplicationException and are shown as warnings, while other exceptions are logged and shown as
 * errors.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinMaskedEdit;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using ApplicationException = System.ApplicationException;
using Trace = Midarel.Common.Trace;

namespace Midarel.SFC.Grids {

    /// <summary>
    /// 技術員設定ファイル作成ソフトのグリッドの共通クラス
    /// </summary>
    public abstract class AbstractEngineerGrids {

        /// <summary>
        /// 入力項目を表示します。
        /// </summary>
        public abstract void SetValue();

        /// <summary>
        /// 初期化します。
        /// </summary>
        public abstract void SetDefault();

        /// <summary>
        /// 保存時の妥当性チェックを行います。
        /// </summary>
        public abstract void Validate();

        /// <summary>
        /// 保存データを作成します。
        /// </summary>
        public abstract void Save();

        /// <summary>
        /// 入力禁止文字
        /// </summary>
        private string _exclusionCharacter = "<>\"&':;,#\t";

        /// <summary>
        /// グリッド取得
        /// </summary>
        public BasicGrid BaseGrid { get; private set; }

        /// <summary>
        /// メッセージ設定
        /// </summary>
        public MessageManager Message { get; private set; }

        /// <summary>
        /// 初期化
        /// </summary>
        /// <param name="grid">グリッド</param>
        /// <param name="message">メッセージ</param>
        public AbstractEngineerGrids(BasicGrid grid, MessageManager message) {
            // A null grid is allowed: both references are kept but no events are wired, so any
            // later member that touches BaseGrid still needs a grid.
            BaseGrid = grid;
            Message = message;
            if (BaseGrid == null) return;

            // A cell enters edit mode as soon as it becomes active, without an extra click or key
            // press.
            BaseGrid.DisplayLayout.Override.AutoEditMode = DefaultableBoolean.True;
            BaseGrid.AfterCellUpdate += BaseGrid_AfterCellUpdate;
            BaseGrid.BeforeExitEditMode += BaseGrid_BeforeExitEditMode;
            BaseGrid.CellDataError += BaseGrid_CellDataError;
            BaseGrid.CellChange += BaseGrid_CellChange;
        }

        /// <summary>
        /// 保存していないデータを含む場合、発生するイベント
        /// </summary>
        public event EventHandler Edited;

        /// <summary>
        /// 保存していないデータを含む場合、発生するイベント
        /// </summary>
        /// <param name="e">イベントコンテキスト</param>
        protected virtual void OnEdited(EventArgs e) {
            Edited?.Invoke(this, e);
        }

        protected virtual void BaseGrid_AfterCellUpdate(object sender, CellEventArgs e) {
            // Every committed cell change reports the grid as holding unsaved data; the method is
            // virtual so a subclass can narrow or extend this.
            OnEdited(new EventArgs());
        }

        /// <summary>
        /// 上下行移動を行います。
        /// </summary>
        /// <param name="sender">送信端末</param>
        /// <param name="e">イベントコンテキスト</param>
        protected void BaseGrid_KeyDownForRowMove(object sender, KeyEventArgs e) {
            try {
                // While a cell is being edited, the arrow keys stay with the cell editor.
                if (BaseGrid.HasInEditCell) return;
                // Only Up and Down map to a grid action; any other key yields null, and the key is
                // left to the grid's normal handling.
                var actionKey = e.KeyCode switch {
                    Keys.Up => UltraGridAction.AboveCell,
                    Keys.Down => UltraGridAction.BelowCell,
                    _ => default(UltraGridAction?)
                };
                if (actionKey == null) return;
                // -1 stands for no active cell, so there is no column to keep after the move.
                var column = BaseGrid.ActiveCell.GetOrDefault(x => x.Column.Index, -1);
                if (column < 0) return;

                // Moving and reselecting run inside one update so the grid repaints only once.
                TryBeginUpdate(() => {
                    BaseGrid.PerformAction(actionKey.Value, false, false);
                    // The grid action changes the active row, and the saved column index puts the
                    // active cell back in the same column; for example, moving down from column 2
                    // of row 4 activates column 2 of row 5.
                    BaseGrid.ActiveCell = BaseGrid.ActiveRow.Cells[column];
                    BaseGrid.ActiveCell.Selected = true;
                    // Marking the key handled stops the grid from applying its own arrow-key
                    // movement on top of this one.
                    e.Handled = true;
                }); 
            } catch (Exception ex) {
                ShowException(ex);
            }

        }

        /// <summary>
        /// グリッドの更新を開始し、グリッドの更新を停止するまで、グリッドを再描画しません。
        /// </summary>
        /// <param name="action">処理</param>
        protected void TryBeginUpdate(Action action) {
            try {
                // EndUpdate sits in finally so the grid resumes painting even when the action
                // throws; the exception still reaches the caller.
                BaseGrid.BeginUpdate();

                action.Invoke();
            } finally {
                BaseGrid.EndUpdate();
            }
        }

        /// <summary>
        /// 初期化の確認を取ります。
        /// </summary>
        /// <returns>True：ＯＫ/False：Cancel</returns>
        protected bool ConfirmSetDefault() {
            // Only OK counts as consent; Cancel returns false.
            return ShowConfirmMessage(MessageID.CSFC_USER_QUESTION_002, MessageBoxIcon.Question) == DialogResult.OK;
        }

        /// <summary>
        /// クラス32BitNameの禁則文字をチェックします。
        /// </summary>
        /// <param name="text">クラス32BitName</param>
        protected void ValidateExclusionChar(string text) {
            // The text is checked against the forbidden set (angle brackets, double and single
            // quote, ampersand, colon, semicolon, comma, hash and tab). The character the
            // extension reports goes into the message, and the ApplicationException thrown here is
            // what Validate callers and the edit-mode check show as a warning.
            if (text.HasExclusionChar(_exclusionCharacter.ToCharArray(), out var wrongChar)) {
                throw new ApplicationException(Message.GetMessage(MessageID.CSFC_USER_ERROR_002, wrongChar));
            }
        }

        /// <summary>
        /// メッセージを表示します。
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="args">引数</param>
        protected void ShowMessage(MessageID messageID, MessageBoxIcon icons, params object[] args) {
            // The parent control is both the owner window and the caption source; with no parent,
            // the caption is null.
            MessageBox.Show(BaseGrid.Parent, Message.GetMessage(messageID, args), BaseGrid.Parent?.Text, MessageBoxButtons.OK, icons);
        }

        /// <summary>
        /// 確認のメッセージを表示します。
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="args">引数</param>
        /// <returns>ダイアログの戻り値</returns>
        protected DialogResult ShowConfirmMessage(MessageID messageID, MessageBoxIcon icons, params object[] args) {
            return MessageBox.Show(BaseGrid.Parent, Message.GetMessage(messageID, args), BaseGrid.Parent?.Text,
                MessageBoxButtons.OKCancel, icons);
        }

        /// <summary>
        /// 存在チェックエラーを表示します。
        /// </summary>
        /// <param name="ex">例外クラス</param>
        protected void ShowApplicationException(Exception ex) {
            MessageBox.Show(BaseGrid.Parent, ex.Message, BaseGrid.Parent?.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        /// <summary>
        /// 例外エラーを表示します。
        /// </summary>
        /// <param name="ex">例外クラス</param>
        protected void ShowException(Exception ex) {
            // The exception is logged before the box is shown, and the exception's own message is
            // used when the message table has no text for this ID.
            Trace.Write(ex, true);
            var message = Message.GetMessage(MessageID.CSFC_FILE_ERROR_001);
            if (string.IsNullOrEmpty(message)) {
                message = ex.Message;
            }

            MessageBox.Show(BaseGrid.Parent, message,
                BaseGrid.Parent?.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// 編集状態を終了する前に発生します。
        /// </summary>
        /// <param name="sender">送信端末</param>
        /// <param name="e">イベントコンテキスト</param>
        private void BaseGrid_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e) {
            try {
                // A cancelled edit restores the old value, so there is nothing to check.
                if (e.CancellingEditOperation) return;

                // 入力禁止文字のチェック
                var cell = BaseGrid.ActiveCell;
                // Only plain text-edit cells are checked. A null active cell also returns here,
                // because the null-conditional gives null, which is not Edit.
                if (cell?.StyleResolved != ColumnStyle.Edit) {
                    return;
                }
                BaseGrid.CorrectTextLength();
                // The active cell's text is read after CorrectTextLength has run, so the check
                // sees the corrected text.
                ValidateExclusionChar(BaseGrid.ActiveCell.Text);
            } catch (ApplicationException ex) {
                ShowApplicationException(ex);
                e.Cancel = true;
            } catch (Exception ex) {
                ShowException(ex);
            }
        }

        /// <summary>
        /// セルのデータエラー発生時に呼び出されます。
        /// </summary>
        /// <param name="sender">送信端末</param>
        /// <param name="e">イベントコンテキスト</param>
        private void BaseGrid_CellDataError(object sender, CellDataErrorEventArgs e) {
            try {
                // When the grid is forced out of edit mode, no question is asked.
                if (e.ForceExit) return;

                if (ShowConfirmMessage(MessageID.CSFC_FILE_ERROR_011, MessageBoxIcon.Question) != DialogResult.OK) {
                    // Answering OK keeps the user editing; any other answer lets the cell leave
                    // edit mode.
                    e.StayInEditMode = false;
                }
                // Turning off the grid's own error event means only the confirmation above is
                // shown.
                e.RaiseErrorEvent = false;
            } catch (Exception ex) {
                ShowException(ex);
            }
        }

        private void BaseGrid_CellChange(object sender, CellEventArgs e) {
            try {
                var cellStyle = e.Cell.StyleResolved;
                // The pattern depends on ColumnStyle ordering: every value between Double and
                // DoublePositiveWithSpin, or between Integer and IntegerPositiveWithSpin, counts
                // as numeric.
                if (cellStyle is >= ColumnStyle.Double and <= ColumnStyle.DoublePositiveWithSpin or
                    >= ColumnStyle.Integer and <= ColumnStyle.IntegerPositiveWithSpin) {
                    if (string.IsNullOrWhiteSpace(e.Cell.GetText(MaskMode.Raw))) {
                        // Raw text leaves out mask literals. A numeric cell cleared to blank
                        // therefore gets 0 instead of an empty value; for example, deleting "12"
                        // leaves 0.
                        e.Cell.EditorResolved.Value = 0;
                    }
                }
            } catch (Exception ex) {
                ShowException(ex);
            }
        }
    }
}
