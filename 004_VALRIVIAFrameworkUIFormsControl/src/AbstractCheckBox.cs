using System;
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control {
    /// <summary>
    /// 拡張性を考慮してチェックボックスを抽象クラスとして実装する
    /// </summary>
    [System.Drawing.ToolboxBitmap(typeof(CheckBox))]
    [Serializable]
    [ValidationProperty("Checked")]
    public abstract class AbstractCheckBox : CheckBox, IControl {
    }
}
