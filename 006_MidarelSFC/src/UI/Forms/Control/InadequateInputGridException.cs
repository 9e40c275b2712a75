using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// コントロール部品チェック例外実装クラス
    /// </summary>
    public class InadequateInputGridException : Exception
    {
        #region プロパティー

        /// <summary>
        /// エラーとなったコントロール
        /// </summary>
        public BasicGrid Grid { get; private set; }

        /// <summary>
        /// 発生環境を通知するメッセージID
        /// </summary>
        public int MessageID { get; private set; } = -1;

        /// <summary>
        /// 列
        /// </summary>
        public int Column { get; private set; } = -1;

        /// <summary>
        /// 行
        /// </summary>
        public int Row { get; private set; } = -1;

        /// <summary>
        /// メッセージはあるか
        /// </summary>
        public bool HasMessage => this.Message.IsNotEmpty(false);

        /// <summary>
        /// メッセージIDが設定されてあるか
        /// </summary>
        public bool HasMessageID => this.MessageID > -1;

        #endregion

        #region コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="grid">グリッド</param>
        /// <param name="column">列index</param>
        /// <param name="row">行index</param>
        public InadequateInputGridException(SFC.MessageID messageID, BasicGrid grid, int column, int row) : this(Convert.ToInt32(messageID), grid, column, row) { }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="grid">グリッド</param>
        /// <param name="columnKey">列キー</param>
        /// <param name="row">行index</param>
        public InadequateInputGridException(SFC.MessageID messageID, BasicGrid grid, string columnKey, int row) : this(Convert.ToInt32(messageID), grid, grid.GetColumn(columnKey).Index, row) { }

        /// <summary>
        /// コンストラクタ (the first row of a grid that holds one row)
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="grid">グリッド</param>
        /// <param name="columnKey">列キー</param>
        public InadequateInputGridException(SFC.MessageID messageID, BasicGrid grid, string columnKey) : this(messageID, grid, columnKey, 0) { }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="message">エラーの詳細情報</param>
        /// <param name="grid">グリッド</param>
        /// <param name="columnKey">列キー</param>
        /// <param name="row">行index</param>
        public InadequateInputGridException(string message, BasicGrid grid, string columnKey, int row) : this(message, grid, grid.GetColumn(columnKey).Index, row) { }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="grid">グリッド</param>
        /// <param name="column">列index</param>
        /// <param name="row">行index</param>
        public InadequateInputGridException(int messageID, BasicGrid grid, int column, int row) : base(string.Empty)
        {
            // Only the numeric message ID constructor sets MessageID, and it passes an empty
            // message to the base. The string constructors leave MessageID at -1, so HasMessageID
            // is false for them.
            this.MessageID = messageID;
            this.Grid = grid;
            this.Column = column;
            this.Row = row;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="message">エラーの詳細情報</param>
        /// <param name="grid">グリッド</param>
        /// <param name="column">列index</param>
        /// <param name="row">行index</param>
        public InadequateInputGridException(string message, BasicGrid grid, int column, int row) : base(message)
        {
            // MessageID keeps its default of -1 here, so callers tell the two kinds apart through
            // HasMessageID and HasMessage.
            this.Grid = grid;
            this.Column = column;
            this.Row = row;
        }

        #endregion

        /// <summary>
        /// エラーとなった行をアクティブにする
        /// </summary>
        public void SetActiveErrorRow() => this.Grid.ActiveRow = this.Grid.Rows.GetRowAtVisibleIndex(this.Row);

        /// <summary>
        /// エラーとなったセルをアクティブにする
        /// </summary>
        public void SetActiveErrorCell() => this.Grid.ActiveCell = this.Grid.Rows.GetRowAtVisibleIndex(this.Row).Cells[this.Column];
    }
}
