using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    #region AbstractGroupBox クラス
    /// <summary>
    /// 基本実装を表すグループボックスを表すコンポーネントです。
    /// </summary>
    [ToolboxBitmap(typeof(GroupBox))]
    [Serializable]
    public abstract class AbstractGroupBox : GroupBox, IControl
    {
        #region コンストラクタ(Constructor)
        /// <summary>
        /// 継承クラスに公開するインスタンス初期化メソッドです。
        /// </summary>
        protected AbstractGroupBox()
        {
        }
        #endregion
    }
    #endregion

    #region BasicGroupBox クラス
    /// <summary>
    /// 基本実装を表したグループボックスクラスです。
    /// </summary>
    public class BasicGroupBox : AbstractGroupBox
    {
        #region コンストラクタ(Constructor)
        /// <summary>
        /// BasicGroupBoxクラスの新しいインスタンスを初期化します。
        /// </summary>
        public BasicGroupBox()
        {
        }
        #endregion
    }
    #endregion
}
