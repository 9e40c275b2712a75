/*
 * Checks MessageManager. Show looks up a numbered message, shows it in a modal box captioned with
 * the owner form's title, and returns the button chosen. GetMessage finds an entry in a collection
 * that is not sorted by number. Show blocks until the box closes, so the first test answers the
 * box from a timer.
 */
using System.Linq;
using System.Windows.Forms;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class MessageManagerTests
	{
		[Fact]
		public void ShowsTheNumberedMessageOverItsOwnerAndReturnsTheAnswer()
		{
			using (var owner = new Form { Text = "Mail settings", ShowInTaskbar = false })
			using (var timer = new Timer { Interval = 50 })
			{
				owner.Show();
				var resource = new ResourceCollection();
				resource.Add(new ResourceEntity(703) { Text = "Overwrite the file?" });
				var manager = new MessageManager(owner, resource);

				Form box = null;
				timer.Tick += (sender, e) =>
				{
					// Any open form other than the owner is taken to be the message box.
					box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f != owner);
					if (box != null)
					{
						timer.Stop();
						// Answers the box as a user pressing No would.
						box.DialogResult = DialogResult.No;
					}
				};
				// The timer starts before Show, since no code after it runs until the box closes.
				timer.Start();

				DialogResult result = manager.Show(703, MessageBoxButtons.YesNo, MessageBoxIcon.Question);

				Assert.Equal(DialogResult.No, result);
				Assert.NotNull(box);
				Assert.Equal("Mail settings", box.Text);
				Assert.Contains("Overwrite the file?", Tools.ToolWindows.Texts(box));
			}
		}

		[Fact]
		public void FindsTheMessageInAnUnsortedCollection()
		{
			var resource = new ResourceCollection
			{
				new ResourceEntity(702) { Text = "Delete the file?" },
				new ResourceEntity(701) { Text = "Enter a user name." },
			};

			// GetMessage works here without any owner form.
			Assert.Equal("Enter a user name.", new MessageManager(null, resource).GetMessage(701));
		}
	}
}
