/*
 * True when the text box holds at least one character.
 */
using System.Windows.Forms;
namespace Midarel.SFC.Extensions {
	public static class TextBoxExtensions {
		public static bool HasText(this TextBox self) {
			return self.TextLength  >0;
		}
	}
}
