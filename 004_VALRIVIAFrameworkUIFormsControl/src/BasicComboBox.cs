using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control {
    /// <summary>
    /// FrameWorkでデフォルトで使用するコンボボックス
    /// </summary>
    public class BasicComboBox : AbstractComboBox {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public BasicComboBox() : base() {
        }
    }
}
