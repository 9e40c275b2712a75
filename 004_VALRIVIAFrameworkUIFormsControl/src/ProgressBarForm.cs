/*
 * Declares a progress display form that derives from AbstractForm and adds no members, fields or
 * behaviour of its own.
 */
using System.Drawing.Design;
using System.Windows.Forms;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    #region ProgressBarForm クラス
    /// <summary>
    /// 進行状況表示フォームを表すコンポーネントです。
    /// </summary>
    public class ProgressBarForm : AbstractForm
    {
        #region コンストラクタ(Constructor)
        public ProgressBarForm()
        {
        }
        #endregion
    }
    #endregion
}
