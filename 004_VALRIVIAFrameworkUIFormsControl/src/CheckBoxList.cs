/*
 * Shows each ListItem as a BasicCheckBox, stacked and selected by AbstractListControl.
 */
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// CheckBoxListコントロールの簡易表現クラス
	/// </summary>
	[ToolboxBitmap(typeof(CheckedListBox))]
	public class CheckBoxList : AbstractListControl
	{
		public CheckBoxList() : base()
		{
		}

		internal override void AddControl(ListItem item)
		{
			BasicCheckBox cb = new BasicCheckBox();

			cb.Text     = item.Text;
			cb.Enabled  = item.Enabled;
			// The Tag is how AbstractListControl finds the item for a clicked child.
			cb.Tag      = item;

			this.Controls.Add(cb);
		}
	}
}
