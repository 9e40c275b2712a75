/*
 * Base class for sheet wrappers that edit a list of capacity bands in a grid. The constructor
 * keeps the grid and the message manager and hooks the grid's cell notifications. On a mouse down
 * it turns off edit mode, so a click does not start editing before the row's tag can be read.
 * Subclasses fill the grid and implement add, remove and copy. They report problems through the
 * shared dialog helpers here, which all use the grid's parent form as owner and caption.
 */
using GrapeCity.Win.ElTabelleSheet;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Common;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using System;
using System.Windows.Forms;

namespace Midarel.SFC.Sheets
{
    /// <summary>
    /// シートの基本機能を定義した抽象クラス
    /// </summary>
    public abstract class AbstractCapacitySheets
    {
        #region プロパティ

        /// <summary>ベースの表示シート</summary>
        public ModelSheet BaseSheet { get; private set; }

        /// <summary>メッセージマネージャ</summary>
        public MessageManager Message { get; private set; }

        #endregion プロパティ

        #region コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="sheet">容量帯一覧</param>
        /// <param name="message">メッセージマネージャ</param>
        public AbstractCapacitySheets(ModelSheet sheet, MessageManager message)
        {
            this.BaseSheet = sheet;
            this.Message = message;

            // The handler is attached once per instance. Creating two wrappers over the same grid
            // would run it twice for each notification.
            this.BaseSheet.CellNotify += new CellNotifyEventHandler(BaseSheet_CellNotify);
        }

        #endregion コンストラクタ

        #region イベント

        /// <summary>
        /// セル通知のイベント
        /// </summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">イベント引数</param>
        private void BaseSheet_CellNotify(object sender, CellNotifyEventArgs e)
        {
            try
            {
                // Every notification other than a mouse down is ignored.
                if (e.Name != CellNotifyEvents.MouseDown)
                {
                    return;
                }

                // 再描画抑止開始
                this.BaseSheet.BeginUpdate();

                // 先にクリックして、編集状態にしてしまうとセルのタグ情報が更新タイミングによるが取得出来ない為
                this.BaseSheet.EditState = false;
            }
            catch (Exception ex)
            {
                // Any failure while switching edit mode is shown as a stop dialog rather than
                // thrown back into the grid's event code.
                this.ShowException(ex);
            }
            finally
            {
                // 再描画抑止終了
                this.BaseSheet.EndUpdate();
            }
        }

        #endregion イベント

        #region 抽象メソッド

        /// <summary>
        /// コントロールへデータを表示させる
        /// </summary>
        public abstract void SetValue();

        /// <summary>
        /// 指定した行へ、新規の情報を生成してセットする。
        /// </summary>
        public abstract void Add();

        /// <summary>
        /// 対象の容量帯を削除する
        /// </summary>
        public abstract void Remove();

        /// <summary>
        /// 選択したセルの行をシートにコピーする。選択したのは最後尾(下)に挿入する。
        /// </summary>
        /// <param name="count">コピーの繰り返し回数</param>
        public abstract void Copy(int count);

        #endregion 抽象メソッド

        /// <summary>
        /// フィルタを有効にする処理
        /// </summary>
        protected void SetFilter()
        {
            // Header row index 2 of every column gets its own new drop-down with auto-filter on
            // and auto-sort off. Calling this again replaces those drop-downs with fresh ones.
            for (int i = 0; i < this.BaseSheet.MaxColumns; i++)
            {
                HeaderDropDown headerDropDown = new HeaderDropDown();
                headerDropDown.EnableAutoFilter = true;
                headerDropDown.EnableAutoSort = false;
                this.BaseSheet.ColumnHeaders[i, 2].DropDown = headerDropDown;
            }
        }

        /// <summary>
        /// OK・キャンセルの確認
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="icons">アイコン</param>
        /// <param name="args">可変長引数</param>
        /// <returns>OK・キャンセル</returns>
        protected DialogResult ShowConfirmMessage(MessageID messageID, MessageBoxIcon icons, params object[] args)
        {
            // The caption is the parent's text, or null when the grid has no parent. The caller
            // compares the result with DialogResult.OK to decide whether to go ahead.
            return MessageBox.Show(this.BaseSheet.Parent, this.Message.GetMessage(messageID, args), this.BaseSheet.Parent?.Text, MessageBoxButtons.OKCancel, icons);
        }

        /// <summary>
        /// アプリケーションエラー表示と例外出力
        /// </summary>
        /// <param name="ex">例外</param>
        protected void ShowApplicationException(Exception ex)
        {
            // ユーザー操作、確認系
            MessageBox.Show(this.BaseSheet.Parent, ex.Message, this.BaseSheet.Parent?.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        /// <summary>
        /// 例外表示と例外出力
        /// </summary>
        /// <param name="ex">例外</param>
        protected void ShowException(Exception ex)
        {
            Trace.Write(ex);
            var message = MessageManagerExtensions.GetMessage(this.Message, MessageID.Error0101);
            // If message Error0101 resolves to null or empty text, the exception's own message is
            // shown instead.
            message = string.IsNullOrEmpty(message) ? ex.Message : message;
            MessageBox.Show(this.BaseSheet.Parent, message, this.BaseSheet.Parent?.Text, MessageBoxButtons.OK, MessageBoxIcon.Stop);
        }
    }
}
