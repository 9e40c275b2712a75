/*
 * Checks that NetworkBox shows a dotted address in four field text boxes, and that an empty box
 * reads "...". Setting Text fills the fields without raising FieldChanged. Editing a single field
 * raises FieldChanged with that field's index and its value capped at 255.
 */
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class NetworkBoxTests
	{
		[Fact]
		public void HoldsADottedAddressInFourFields()
		{
			using (var box = new NetworkBox())
			{
				NetworkBoxFieldChangedEventArgs last = null;
				int changes = 0;
				box.FieldChanged += (sender, e) => { changes++; last = e; };
				Assert.Equal("...", box.Text);

				box.Text = "192.168.0.1";
				Assert.Equal("192.168.0.1", box.Text);
				// Controls[1] is the second field, so it holds the second octet, 168.
				Assert.Equal("168", box.Controls[1].Text);
				// Setting the whole Text raises no FieldChanged.
				Assert.Equal(0, changes);

				// An edit in a field is reported with its index; a value over 255 is cut back.
				((TextBox)box.Controls[2]).Text = "300";
				Assert.Equal("192.168.255.1", box.Text);
				Assert.Equal(2, last.FieldIndex);
				Assert.Equal("255", last.Value);

				// Setting "..." clears all four fields.
				box.Text = "...";
				Assert.Equal("...", box.Text);
			}
		}
	}
}
