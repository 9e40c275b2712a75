/*
 * Checks that NumericTextBox, BasicTextBox and BasicLabel show their text through a formatter,
 * under en-US so the separators are fixed. For example, 1234.5 shows as "1,234.5", the pattern
 * "Port {0}" turns 110 into "Port 110", and a label formats its kept Value again when it gets a
 * new formatter.
 */
using VALRIVIA.Framework.Globalization.Formatter;
using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Tests.Framework;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class FormattingTests
	{
		[Fact]
		public void TextBoxesAndLabelsShowTextThroughTheirFormatter()
		{
			using (new CultureScope("en-US"))
			using (var numeric = new NumericTextBox())
			using (var basic = new BasicTextBox())
			using (var label = new BasicLabel())
			{
				numeric.Text = "1234.5";
				Assert.Equal("1,234.5", numeric.Text);

				basic.CustomFormatter = new CustomFormatter { FormatPattern = "Port {0}" };
				basic.Text = "110";
				Assert.Equal("Port 110", basic.Text);

				// The label keeps its value and formats it again when the formatter changes.
				label.Value = "0.5";
				// With "0.00", the kept value 0.5 is padded to two decimals, giving "0.50".
				label.CustomFormatter = new CustomFormatter { FormatPattern = "0.00" };
				Assert.Equal("0.50", label.Text);
				Assert.Equal("0.5", label.Value);
			}
		}
	}
}
