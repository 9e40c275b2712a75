using System;
using System.Linq;
using System.Windows.Forms;
using Midarel.SFC;
using Xunit;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// The start of each tool: its main window made as the tool's Main makes it, with the texts of
	/// the tools' culture.xml and the data the tools ship.
	/// </summary>
	[Collection("WinForms")]
	public class ToolStartTests : IDisposable
	{
		public ToolStartTests()
		{
			ToolWindows.InstallCulture();
			ToolWindows.InstallModelList();
		}

		public void Dispose()
		{
			ToolWindows.RemoveCulture();
		}

		private static string[] Texts(ToolStripItemCollection items)
		{
			return items.Cast<ToolStripItem>().Select(i => i.Text).ToArray();
		}

		private static string[] Texts(TreeNodeCollection nodes)
		{
			return nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
		}

		[Fact]
		public void EngineerFileToolShowsItsTextsMenusAndTheFilesOfItsCountry()
		{
			using (var window = new EngineerFileMainWindow())
			{
				window.Show();
				Application.DoEvents();

				Assert.Equal("Engineer file tool", window.Text);
				Assert.Equal(new[] { "&File", "&Project" }, Texts(window.Controls.OfType<MenuStrip>().Single().Items));
				Assert.Equal("&Import setting file...", ToolWindows.Item(window, "FileImportToolStripMenuItem").Text);
				// Without a project only a new or an existing one can be opened.
				Assert.True(ToolWindows.Item(window, "FileNewToolStripMenuItem").Enabled);
				Assert.True(ToolWindows.Item(window, "FileOpenToolStripMenuItem").Enabled);
				Assert.False(ToolWindows.Item(window, "FileSaveToolStripMenuItem").Enabled);
				Assert.False(ToolWindows.Item(window, "FileImportToolStripMenuItem").Enabled);
				Assert.False(ToolWindows.Item(window, "FileOutputToolStripMenuItem").Enabled);
				// The shipped correspondence models are outside Japan: the four EDE files, no Ieiej file.
				var tabs = ToolWindows.Control<TabControl>(window, "CsvFileTabControl");
				Assert.Equal(new[] { "ObjTypes", "Units", "StateTexts", "EDE" }, tabs.TabPages.Cast<TabPage>().Select(t => t.Text));
				window.Close();
			}
		}

		[Fact]
		public void ModelEditorShowsItsTextsMenusAndTheModelList()
		{
			using (var window = new ModelEditorMainWindow())
			{
				window.Show();
				// The list is read when the window has been shown.
				Application.DoEvents();
				Application.DoEvents();

				Assert.Equal("Model list editor", window.Text);
				Assert.Equal(new[] { "&File", "&Edit", "&Help" }, Texts(window.Controls.OfType<MenuStrip>().Single().Items));
				Assert.Equal("Copy row &several times...", ToolWindows.Item(window, "EditRowMultiCopyToolStripMenuItem").Text);
				// Nothing to save yet, and no sheet to edit.
				Assert.False(ToolWindows.Item(window, "FileSaveToolStripMenuItem").Enabled);
				Assert.False(ToolWindows.Item(window, "EditAddtoolStripMenuItem").Enabled);

				TreeNode top = Assert.Single(ToolWindows.Control<TreeView>(window, "ModelTreeView").Nodes.Cast<TreeNode>());
				Assert.Equal("Model list", top.Text);
				Assert.Equal(new[] { "50Hz/STD", "60Hz/STD" }, Texts(top.Nodes));
				Assert.Equal(new[] { "Outdoor units", "Indoor units" }, Texts(top.Nodes[0].Nodes));
				Assert.Equal(new[] { "Mini-SMMS", "SMMS" }, Texts(top.Nodes[0].Nodes[0].Nodes));
				Assert.Equal(new[] { "4-way cassette", "Ceiling duct" }, Texts(top.Nodes[1].Nodes[1].Nodes));
				window.Close();
			}
		}
	}
}
