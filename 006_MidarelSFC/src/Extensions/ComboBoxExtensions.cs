using System;
using System.Linq;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
namespace Midarel.SFC.Extensions {
	public static class ComboBoxExtensions {
		/// <summary>
		/// Widens or narrows the combo box so that its longest item text fits inside, counting at
		/// most maxTextLength characters of each text, with room for the drop-down button.
		/// </summary>
		public static void SetWidthInnerMaxText(this BasicComboBox self, int maxTextLength) {
			var widest = self.Items.Cast<object>()
				.Select(item => self.GetItemText(item) ?? string.Empty)
				.Select(text => text.Length > maxTextLength ? text.Substring(0, maxTextLength) : text)
				.Select(text => TextRenderer.MeasureText(text, self.Font).Width)
				.DefaultIfEmpty(0)
				.Max();
			self.Width = widest + SystemInformation.VerticalScrollBarWidth + 8;
		}
	}
}
