using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// FrameWorkでデフォルトで使用するCheckBox
    /// </summary>
    public class BasicCheckBox : AbstractCheckBox
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public BasicCheckBox()
        {
        }

    }
}
