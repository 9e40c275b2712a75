/*
 * Checks that CheckBoxList and RadioButtonList keep exactly one child button per item. Adding,
 * inserting or removing an item adds or removes its button, and the buttons are stacked downward
 * in item order. Each button's Tag holds its item, and selection by value and removal by text are
 * checked on top of that.
 */
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class ListControlTests
	{
		[Fact]
		public void ListItemsBecomeStackedChildButtons()
		{
			using (var list = new CheckBoxList())
			{
				list.Items.Add(new ListItem("FTP", 1));
				// The third argument, false, makes this item's button disabled, as the assert
				// below shows.
				list.Items.Add(new ListItem("SFTP", 2, false));

				Assert.Equal(2, list.Controls.Count);
				var second = Assert.IsType<BasicCheckBox>(list.Controls[1]);
				Assert.Equal("SFTP", second.Text);
				Assert.False(second.Enabled);
				// The Tag holds the very same ListItem instance, not a copy.
				Assert.Same(list.Items[1], second.Tag);
				Assert.True(second.Top > list.Controls[0].Top);

				// Setting SelectedValue to 2 selects the item whose value is 2, which is SFTP.
				list.SelectedValue = 2;
				Assert.Same(list.Items[1], list.SelectedItem);

				// Removing an item removes its button and restacks the rest from the top.
				list.Items.RemoveAt(0);
				Assert.Equal(1, list.Controls.Count);
				Assert.Equal(0, list.Controls[0].Top);
				// Removing a different item leaves the selection where it was.
				Assert.Equal(2, list.SelectedValue);
			}

			using (var list = new RadioButtonList())
			{
				// A plain string is accepted as an item and shown as the button's text.
				list.Items.Add("Yes");
				var button = Assert.IsType<BasicRadioButton>(list.Controls[0]);
				Assert.Equal("Yes", button.Text);
				// Adding an item does not select it.
				Assert.Null(list.SelectedItem);
			}
		}

		[Fact]
		public void RangeAndInsertedItemsGetTheirButtonsInListOrder()
		{
			using (var list = new CheckBoxList())
			{
				list.Items.AddRange(new[] { new ListItem("FTP", 1), new ListItem("SFTP", 2) });
				// Inserting at 0 puts Telnet's button first, so the buttons follow list order
				// (Telnet, FTP, SFTP) rather than the order in which they were added.
				list.Items.Insert(0, new ListItem("Telnet", 3));

				Assert.Equal(3, list.Controls.Count);
				for (int i = 0; i < 3; i++)
					Assert.Same(list.Items[i], list.Controls[i].Tag);
				Assert.True(list.Controls[0].Top < list.Controls[1].Top);
				Assert.True(list.Controls[1].Top < list.Controls[2].Top);
			}
		}

		[Fact]
		public void AnItemIsRemovedByItsText()
		{
			using (var list = new CheckBoxList())
			{
				list.Items.Add("FTP");
				list.Items.Add("SFTP");

				// The items added as strings are stored as ListItem objects, so Remove with a
				// string matches an item by its Text.
				list.Items.Remove("FTP");

				Assert.Equal(1, list.Items.Count);
				Assert.Equal("SFTP", ((ListItem)list.Items[0]).Text);
				Assert.Equal(1, list.Controls.Count);
			}
		}
	}
}
