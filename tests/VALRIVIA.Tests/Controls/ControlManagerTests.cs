/*
 * Round-trips a form's localisable state through a ResourceCollection. ControlManager.Save reads
 * the caption, a label's text, a context-menu item's text and the combo items from one EditForm.
 * ControlManager.Load then writes them into a second, fresh EditForm. Both copies use the same
 * control names, so the saved entries find their controls by name.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	[Collection("WinForms")]
	public class ControlManagerTests
	{
		private class EditForm : BasicForm
		{
			public readonly BasicLabel NameLabel = new BasicLabel { Name = "NameLabel", TabIndex = 0 };
			public readonly BasicComboBox KindComboBox = new BasicComboBox { Name = "KindComboBox", TabIndex = 1 };
			public readonly BasicTextBox NoteTextBox = new BasicTextBox { Name = "NoteTextBox", TabIndex = 2 };
			/// <summary>
			/// CopyItem is reachable only through the text box's context menu, so it checks that
			/// Save and Load get to menu items through the control that owns the menu.
			/// </summary>
			public readonly ToolStripMenuItem CopyItem = new ToolStripMenuItem { Name = "CopyItem" };

			public EditForm()
			{
				Name = "EditForm";
				// A control with a context menu is localised through its menu items.
				NoteTextBox.ContextMenuStrip = new ContextMenuStrip();
				NoteTextBox.ContextMenuStrip.Items.Add(CopyItem);
				Controls.AddRange(new System.Windows.Forms.Control[] { NameLabel, KindComboBox, NoteTextBox });
			}
		}

		[Fact]
		public void SavedTextsAndItemsLoadIntoAnotherCopyOfTheForm()
		{
			var resource = new ResourceCollection();
			using (var source = new EditForm())
			{
				source.Text = "Edit server";
				source.NameLabel.Text = "Server name";
				source.CopyItem.Text = "Copy";
				// The items are plain strings here, yet after Load the target gets them back as
				// ResourceItem objects bound as its DataSource.
				source.KindComboBox.Items.AddRange(new object[] { "FTP", "SFTP" });
				// Save fills the collection given to the constructor. The source form is disposed
				// next, so from then on only the collection carries the data.
				new ControlManager(source.ChildControls, resource).Save();
			}

			using (var target = new EditForm())
			{
				// Here the collection is passed through the Resource property instead of the
				// constructor.
				new ControlManager(target.ChildControls) { Resource = resource }.Load();

				Assert.Equal("Edit server", target.Text);
				Assert.Equal("Server name", target.NameLabel.Text);
				Assert.Equal("Copy", target.CopyItem.Text);
				var items = Assert.IsType<List<ResourceItem>>(target.KindComboBox.DataSource);
				Assert.Equal(new[] { "FTP", "SFTP" }, items.ConvertAll(i => i.Content));
			}
		}
	}
}
