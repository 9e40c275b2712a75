using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control {
    /// <summary>
    /// An empty Form that serves as a common base for message box dialogs.
    /// </summary>
    public class BasicMessageBox : Form {
        #region フィールド
        #endregion

        #region プロパティ
        #endregion

        #region コンストラクタ
        public BasicMessageBox() {}
        #endregion

        #region イベントハンドラ
        #endregion

        #region メソッド
        #endregion
    }
}
