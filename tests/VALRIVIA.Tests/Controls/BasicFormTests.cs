/*
 * Checks that a BasicForm subclass takes its caption, control texts, enabled state, combo items,
 * status-bar hints, numbered messages and font face from culture.xml and style.xml. The test
 * writes those files into the config folder before the form is created and shown. The constructor
 * creates that folder and Dispose deletes it with its contents, so each test reads only the files
 * it wrote itself. Entries are keyed by form name and control name, so the Name values set in
 * CultureForm must match the strings used in the resource and style entities. A last test checks
 * that a CommandLinkButton ends a modal dialog with its DialogResult.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.Serialization;
using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Util;
using Xunit;

namespace VALRIVIA.Tests.Controls
{
	/// <summary>
	/// Joins the "WinForms" collection, whose definition turns off parallel runs, because this
	/// class writes into the application folder that other window tests share.
	/// </summary>
	[Collection("WinForms")]
	public class BasicFormTests : IDisposable
	{
		/// <summary>
		/// Sits under the application path rather than a temporary folder, since the test places
		/// culture.xml and style.xml where the form is expected to read them.
		/// </summary>
		private readonly string _configFolder = Path.Combine(AppUtils.GetAppPath(), "config");

		private class CultureForm : BasicForm
		{
			public readonly BasicLabel TitleLabel = new BasicLabel { Name = "TitleLabel", TabIndex = 0 };
			public readonly BasicButton OkButton = new BasicButton { Name = "OkButton", TabIndex = 1 };
			public readonly BasicComboBox KindComboBox = new BasicComboBox { Name = "KindComboBox", TabIndex = 2 };
			public readonly BasicTextBox NameTextBox = new BasicTextBox { Name = "NameTextBox", TabIndex = 3 };
			/// <summary>
			/// The test reads the text of this status-bar label to see which hint is currently
			/// shown.
			/// </summary>
			public readonly ToolStripStatusLabel HintLabel = new ToolStripStatusLabel { Name = "HintLabel" };

			public CultureForm()
			{
				Name = "CultureForm";
				ShowInTaskbar = false;
				var status = new BasicStatusBar { Name = "StatusBar", TabIndex = 4 };
				status.Items.Add(HintLabel);
				Controls.AddRange(new System.Windows.Forms.Control[] { TitleLabel, OkButton, KindComboBox, NameTextBox, status });
			}

			/// <summary>
			/// Gives the test access to the static MessageManager.GetMessage, which the asserts
			/// expect to resolve numbers against the culture file loaded for the form.
			/// </summary>
			public string Message(int no, params object[] args)
			{
				return MessageManager.GetMessage(no, args);
			}
		}

		public BasicFormTests()
		{
			// CreateDirectory does nothing when the folder already exists, so a folder left behind
			// by an earlier run does not make the constructor fail.
			Directory.CreateDirectory(_configFolder);
		}

		public void Dispose()
		{
			// Deletes recursively, so the XML files written by the test go with the folder.
			Directory.Delete(_configFolder, true);
		}

		[Fact]
		public void LoadsTextsItemsMessagesAndStylesFromTheConfigFolder()
		{
			var culture = new CultureEntity { Name = "en" };
			// An entry whose control name is the form's own name sets the form's caption.
			culture.ControlResource.Add(new ResourceEntity("CultureForm", "CultureForm") { Text = "Settings" });
			culture.ControlResource.Add(new ResourceEntity("CultureForm", "TitleLabel") { Text = "Server address" });
			culture.ControlResource.Add(new ResourceEntity("CultureForm", "OkButton") { Text = "Apply", Enabled = false });
			var kinds = new ResourceEntity("CultureForm", "KindComboBox");
			kinds.Items.Add(new ResourceItem("FTP", string.Empty, 1));
			kinds.Items.Add(new ResourceItem("SFTP", string.Empty, 2));
			culture.ControlResource.Add(kinds);
			culture.StatusBarResource.Add(new ResourceEntity("CultureForm", "NameTextBox") { Text = "Enter the user name." });
			// The "*" entry is the form-wide hint, shown when the focused control has no hint
			// entry of its own.
			culture.StatusBarResource.Add(new ResourceEntity("CultureForm", "*") { Text = "Ready" });
			// Message 702 is added before 701, and both numbers are still found by the asserts
			// below.
			culture.MessageResource.Add(new ResourceEntity(702) { Text = "{0} is not a valid address." });
			culture.MessageResource.Add(new ResourceEntity(701) { Text = "Saved." });
			// Written before the form is created, so the file is already in place when the form
			// loads.
			new XmlFileSerializer<CultureEntity>().Serialize(Path.Combine(_configFolder, "culture.xml"), culture);

			// A generic face is used because it exists on any machine that runs the test.
			string face = FontFamily.GenericMonospace.Name;
			var style = new StyleCollection();
			// An empty control name applies the style to the form itself.
			style.Add(new StyleEntity("CultureForm", string.Empty) { FontName = face });
			new XmlFileSerializer<StyleCollection>().Serialize(Path.Combine(_configFolder, "style.xml"), style);

			using (var form = new CultureForm())
			{
				form.Show();

				Assert.Equal("Settings", form.Text);
				Assert.Equal("Server address", form.TitleLabel.Text);
				Assert.Equal("Apply", form.OkButton.Text);
				Assert.False(form.OkButton.Enabled);
				// The items are bound as a List<ResourceItem>. FTP with value 1 comes first, so
				// the initial selection gives the text "FTP" and SelectedValue 1.
				Assert.IsType<List<ResourceItem>>(form.KindComboBox.DataSource);
				Assert.Equal(2, form.KindComboBox.Items.Count);
				Assert.Equal("FTP", form.KindComboBox.Text);
				Assert.Equal(1, form.KindComboBox.SelectedValue);

				// The status bar shows the hint of the focused control, and the form's default after.
				form.NameTextBox.Focus();
				// DoEvents lets the focus events run, so the status bar can change its text before
				// the assert.
				Application.DoEvents();
				Assert.Equal("Enter the user name.", form.HintLabel.Text);
				form.KindComboBox.Focus();
				Application.DoEvents();
				Assert.Equal("Ready", form.HintLabel.Text);

				Assert.Equal("Saved.", form.Message(701));
				Assert.Equal("1.2.3 is not a valid address.", form.Message(702, "1.2.3"));
				// An unknown number yields an empty string rather than throwing.
				Assert.Equal(string.Empty, form.Message(999));

				// The form's face reaches the controls that keep the ambient font.
				Assert.Equal(face, form.Font.Name);
				// TitleLabel sets no font of its own, so its font name follows the form's.
				Assert.Equal(face, form.TitleLabel.Font.Name);
			}
		}

		[Fact]
		public void AGridThatTheAddOnDoesNotTakeLeavesTheTextsAndMessages()
		{
			// The ElTabelle add-on beside the program takes sheets only; 006's grid views are UltraGrids.
			var culture = new CultureEntity { Name = "en" };
			culture.ControlResource.Add(new ResourceEntity("CultureForm", "CultureForm") { Text = "Indoor units" });
			culture.MessageResource.Add(new ResourceEntity(701) { Text = "Saved." });
			new XmlFileSerializer<CultureEntity>().Serialize(Path.Combine(_configFolder, "culture.xml"), culture);

			using (var form = new CultureForm())
			{
				// The grid is added after construction but before Show, so it is present while the
				// form loads its resources.
				form.Controls.Add(new Infragistics.Win.UltraWinGrid.UltraGrid { Name = "Grid" });
				form.Show();

				Assert.Equal("Indoor units", form.Text);
				Assert.Equal("Saved.", form.Message(701));
			}
		}

		[Fact]
		public void ACommandLinkButtonClosesTheDialogWithItsResult()
		{
			// A plain Form, not a BasicForm, so only the button's own behaviour is under test.
			using (var form = new Form { ShowInTaskbar = false })
			using (var timer = new Timer { Interval = 5000 })
			{
				var ok = new CommandLinkButton { Name = "OkButton", HeaderText = "OK", DialogResult = DialogResult.OK };
				form.Controls.Add(ok);
				form.AcceptButton = ok;
				// The form presses its accept button as it does on the Enter key; the timer only ends
				// a dialog that stays open.
				timer.Tick += (sender, e) => { timer.Stop(); form.Close(); };
				// The timer starts before the click. If the click leaves the dialog open, the tick
				// closes it after 5 seconds, and ShowDialog returns Cancel rather than hanging,
				// which fails the assert.
				form.Shown += (sender, e) => { timer.Start(); ok.PerformClick(); };

				Assert.Equal(DialogResult.OK, form.ShowDialog());
			}
		}
	}
}
