/*
 * Shows each ListItem as a BasicRadioButton, stacked and selected by AbstractListControl.
 */
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// RadioButtonListコントロールの簡易表現クラス
	/// </summary>
	public class RadioButtonList : AbstractListControl
	{
		public RadioButtonList() : base()
		{}

		internal override void AddControl(ListItem item)
		{
			BasicRadioButton rb = new BasicRadioButton();

			rb.Text     = item.Text;
			rb.Enabled  = item.Enabled;
			// The Tag ties the button to its item for the selection logic in the base class.
			rb.Tag      = item;

			this.Controls.Add(rb);
		}
	}
}
