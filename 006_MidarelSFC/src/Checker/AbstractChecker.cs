/*
 * Provides a base for screen input checks on a grid. A subclass gets a grid view and user settings
 * in its constructor and implements InputCheck. Grid and SystemDefault are read through those two
 * references on every access rather than cached, so they follow the grid view's current grid and
 * the current settings. Message text comes from the grid view. ShowMessage shows it in a message
 * box owned by the form that holds the grid, with that form's caption as the title.
 */
namespace Midarel.SFC.Checker
{
    using Infragistics.Win.UltraWinGrid;
    using System.Windows.Forms;
    using Midarel.SFC.Entity;
    using Midarel.SFC.Extensions;
    using Midarel.SFC.Models;
    using Midarel.SFC.UI.Forms.Control;

    /// <summary>
    /// 画面入力チェックを抽象クラスです。
    /// </summary>
    public abstract class AbstractChecker
    {
        #region Property

        /// <summary>
        /// 画面入力を管理するクラスを取得します。
        /// </summary>
        protected AbstractGridView GridView { get; }

        /// <summary>
        /// ユーザー設定を取得します。
        /// </summary>
        protected Midarel.Entity.Settings Settings { get; }

        /// <summary>
        /// 入力チェックの対象となるグリッドを取得します。
        /// </summary>
        protected BasicGrid Grid => this.GridView.Grid;

        /// <summary>
        /// シスデフを取得します。
        /// </summary>
        protected SystemModelDefault SystemDefault => this.Settings.SystemDefault();

        #endregion Property

        #region Constructor

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="gridView">入力チェックの対象となるグリッドを管理するクラス</param>
        public AbstractChecker(AbstractGridView gridView, Midarel.Entity.Settings settings)
        {
            // Both references are stored without a check. Grid, SystemDefault and both GetMessage
            // overloads dereference them, so a null here only fails later, when a check uses them.
            this.GridView = gridView;
            this.Settings = settings;
        }

        #endregion Constructor

        #region Method

        /// <summary>
        /// 入力チェックを行います。
        /// </summary>
        public abstract void InputCheck();

        /// <summary>
        /// メッセージを取得します。
        /// </summary>
        /// <param name="messageID">メッセージ番号</param>
        /// <returns>メッセージ</returns>
        protected string GetMessage(MessageID messageID)
        {
            // Message lookup goes through the grid view, so checks and the grid share one message
            // source.
            return this.GridView.GetMessage(messageID);
        }

        /// <summary>
        /// メッセージを取得します。
        /// </summary>
        /// <param name="messageID">メッセージ番号</param>
        /// <param name="array">フォーマットに渡すオブジェクトのリスト</param>
        /// <returns>メッセージ</returns>
        protected string GetMessage(MessageID messageID, params object[] array)
        {
            // The extra arguments are passed on as the format arguments of the message text.
            return this.GridView.GetMessage(messageID, array);
        }

        /// <summary>
        /// メッセージボックスを表示します。
        /// </summary>
        /// <param name="messageID">メッセージ番号</param>
        /// <param name="buttons">ボタンの種類</param>
        /// <param name="icon">アイコン</param>
        /// <returns></returns>
        protected DialogResult ShowMessage(MessageID messageID,
                                           MessageBoxButtons buttons,
                                           MessageBoxIcon icon)
        {
            // FindForm is called twice, once for the owner window and once for the caption. If the
            // grid is not on a form, the owner is null and ?. makes the caption null instead of
            // throwing.
            return MessageBox.Show(this.Grid.FindForm(), this.GetMessage(messageID), this.Grid.FindForm()?.Text, buttons, icon);
        }

        #endregion Method
    }
}
