/*
 * Shows the value left-padded with zeros to PadLeftLength characters, so with a length of 3 the
 * text "7" becomes "007".
 */
using System.ComponentModel;
using System.Windows.Forms;
namespace Midarel.SFC.UI.Forms.Control {
	internal class FormattedNumericUpDown : NumericUpDown {
		public int PadLeftLength {
			set;
			get;
		} = 1;
		[Browsable(false)]
		public override string Text {
			set {
				base.Text = value.ToString().PadLeft(this.PadLeftLength, '0');
			}
			get {
				return base.Text;
			}
		}
	}
}
