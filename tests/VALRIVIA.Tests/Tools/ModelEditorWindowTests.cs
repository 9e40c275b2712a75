/*
 * Drives the model editor's main window through its tree, sheet and menu items, then checks what
 * results: which edit commands are enabled, what the sheet cells and the row Tag objects hold, and
 * which modal boxes appear. Each test starts a fresh window with Start, opens a model node with
 * Open and finds that child's sheet with Sheet. It then acts through Click, the sheet's UI methods
 * or PerformClick on named items. Modal boxes are answered through ToolWindows.Answer, which runs
 * the action and responds to the box from a timer. The tests share the clipboard and the config
 * and model list files, and being in the WinForms collection keeps them from running in parallel
 * with other tests of that collection.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using GrapeCity.Win.ElTabelleSheet;
using Midarel.Entity;
using Midarel.SFC;
using Midarel.SFC.UI.Forms.Control;
using Xunit;
using Range = GrapeCity.Win.ElTabelleSheet.Range;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// The model editor's window jobs (M2, M4, M7, M8, M9, M11, M12, M13) through
	/// ModelEditorMainWindow and its sheets, on the model list the tool ships.
	/// </summary>
	[Collection("WinForms")]
	public class ModelEditorWindowTests : IDisposable
	{
		/// <summary>
		/// xUnit builds a new instance for each test, so each test gets a fresh copy of the culture
		/// file and of the shipped model list, and changes one test writes do not reach the next.
		/// </summary>
		public ModelEditorWindowTests()
		{
			ToolWindows.InstallCulture();
			ToolWindows.InstallModelList();
		}

		/// <summary>
		/// Only the config folder is removed; the model list copy stays until the next constructor
		/// overwrites it.
		/// </summary>
		public void Dispose()
		{
			ToolWindows.RemoveCulture();
		}

		private static ModelEditorMainWindow Start()
		{
			var window = new ModelEditorMainWindow();
			window.Show();
			// Two passes of the message loop let the work queued by showing the window, reading
			// the model list among it, finish before a test looks at the tree.
			Application.DoEvents();
			Application.DoEvents();
			return window;
		}

		/// <summary>Double-clicks the model node of that name.</summary>
		private static ModelEditorChildWindow Open(ModelEditorMainWindow window, string node)
		{
			var tree = ToolWindows.Control<TreeView>(window, "ModelTreeView");
			// Nodes.Find matches the node key, not its displayed text, at every level; Single
			// throws when the key is missing or occurs more than once.
			tree.SelectedNode = tree.Nodes.Find(node, true).Single();
			// OnDoubleClick is protected on Control, so it is invoked by reflection; the window
			// then opens the model's child, or returns the one already open, as the first test
			// checks.
			ToolWindows.Raise(tree, typeof(Control), "OnDoubleClick", EventArgs.Empty);
			Application.DoEvents();
			return (ModelEditorChildWindow)window.ActiveMdiChild;
		}

		private static ModelSheet Sheet(Form child)
		{
			return child.Controls.OfType<ModelSheet>().Single();
		}

		/// <summary>Clicks a cell, or with <paramref name="select"/> clicks into that selected block.</summary>
		private static void Click(ModelSheet sheet, int column, int row, Range? select = null)
		{
			// With a block, the selection is set first and the click event still reports column
			// and row, so the pair should lie inside the block, as (1, 2) does with the row range
			// "3:3".
			if (select.HasValue)
			{
				sheet.UIReSelection(select.Value);
			}
			else
			{
				sheet.ActivePosition = new Position(column, row);
			}
			// The flags search only non-public instance constructors for the one taking column and
			// row.
			var e = Activator.CreateInstance(typeof(ClickEventArgs), BindingFlags.Instance | BindingFlags.NonPublic, null, new object[] { column, row }, null);
			// The handler runs as if the sheet itself had been clicked, and that is what updates
			// the window's command states.
			ToolWindows.Raise(sheet, typeof(Sheet), "OnCellClick", (EventArgs)e);
		}

		private static bool[] Enabled(Form window, params string[] items)
		{
			// Flags come back in the order of the names given, so an expected array is compared
			// position by position.
			return items.Select(i => ToolWindows.Item(window, i).Enabled).ToArray();
		}

		/// <summary>
		/// This order fixes what each position of the expected arrays means: add, delete, row copy,
		/// cut, copy, paste, increment, decrement.
		/// </summary>
		private static readonly string[] Commands = { "EditAddtoolStripMenuItem", "EditDeleteToolStripMenuItem", "EditRowCopyToolStripMenuItem",
			"EditCutToolStripMenuItem", "EditCopyToolStripMenuItem", "EditPasteToolStripMenuItem", "EditIncrementToolStripMenuItem", "EditDecrementToolStripMenuItem" };

		[Fact]
		public void AModelOpensOnceInItsSheetAndTheEditCommandsFollowTheSelection()
		{
			using (var window = Start())
			{
				// Rows 0 and 1 hold the standard bands of this model, and row 2 holds the user's
				// band MMY-180.
				var child = Open(window, "Outdoor50STDModelNo2");
				var sheet = Sheet(child);
				Assert.Equal("Outdoor units 50Hz/STD: SMMS", child.Text);
				Assert.Equal(new[] { "MMY-080", "MMY-100", "MMY-180" }, Enumerable.Range(0, sheet.MaxRows).Select(r => sheet.GetText(1, r)));
				// Opening the same node again returns the same child instead of a second window.
				Assert.Same(child, Open(window, "Outdoor50STDModelNo2"));
				Assert.Equal(1, window.ChildWindowCount);

				// A cell of the user's band: add and the cell commands.
				Click(sheet, 1, 2);
				Assert.Equal(new[] { true, false, false, true, true, true, true, true }, Enabled(window, Commands));
				// The user's band as a row: add, delete and copy it; the cell commands are off.
				Click(sheet, 1, 2, new Range("3:3"));
				Assert.Equal(new[] { true, true, true, false, false, false, false, false }, Enabled(window, Commands));
				// Add gives the sheet a fourth row, index 3, which the later paste tests find
				// blank, and it enables Save.
				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();
				Assert.Equal(4, sheet.MaxRows);
				Assert.True(ToolWindows.Item(window, "FileSaveToolStripMenuItem").Enabled);
				// Two user bands: add and delete, no copy.
				Click(sheet, 1, 3, new Range("3:4"));
				Assert.Equal(new[] { true, true, false, false, false, false, false, false }, Enabled(window, Commands));
				// A standard band cannot be changed.
				Click(sheet, 1, 0);
				// new bool[8] is eight false values: no command applies to a standard band.
				Assert.Equal(new bool[8], Enabled(window, Commands));

				// A user cell is selected again so the commands are on before the child closes;
				// once it is closed they must all be off, with no sheet left.
				Click(sheet, 1, 2);
				child.Close();
				Application.DoEvents();
				Assert.Equal(0, window.ChildWindowCount);
				Assert.Equal(new bool[8], Enabled(window, Commands));
			}
		}

		[Fact]
		public void RowMultiCopyCopiesTheBandAsOftenAsTheCountDialogSays()
		{
			using (var window = Start())
			{
				var child = Open(window, "Indoor60STDModelNo1");
				var sheet = Sheet(child);
				Click(sheet, 1, 2, new Range("3:3"));
				string corrected = null;

				Form dialog = ToolWindows.Answer(() => ToolWindows.Item(window, "EditRowMultiCopyToolStripMenuItem").PerformClick(), d =>
				{
					var count = (NumericUpDown)d.Controls.Find("UnitCountNumericUpDown", true).Single();
					// Typed beyond the maximum, then spun down to two; Enter is OK.
					count.Text = "1500";
					// The control clamps the typed 1500 to its maximum, so the text read back is
					// "999".
					corrected = count.Text;
					count.Value = 2;
					// Enter in the count box accepts the dialog, as an OK click would.
					ToolWindows.Raise(count, typeof(Control), "OnKeyDown", new KeyEventArgs(Keys.Enter));
				});

				Assert.IsType<UnitCountDialog>(dialog);
				Assert.Equal("999", corrected);
				// Two copies of MMU-USER-1 are added, named by counting on from it, after the
				// three original rows.
				Assert.Equal(new[] { "MMU-AP0071", "MMU-AP0091", "MMU-USER-1", "MMU-USER-2", "MMU-USER-3" },
					Enumerable.Range(0, sheet.MaxRows).Select(r => sheet.GetText(1, r)));
			}
		}

		[Fact]
		public void IncrementAndDecrementChangeTheUnlockedSelectedCells()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Outdoor50STDModelNo2"));
				// Columns 1 and 2 of row 2 are selected: the user band's name and the cell beside
				// it.
				sheet.UIReSelection(new Range(1, 2, 2, 2));

				sheet.Increment();
				// Each unlocked selected cell steps by one, the number at the end of the name
				// included: MMY-180 becomes MMY-181 and 18 becomes 19.
				Assert.Equal(new[] { "MMY-181", "19" }, new[] { sheet.GetText(1, 2), sheet.GetText(2, 2) });
				sheet.Decrement();
				sheet.Decrement();
				// Two decrements from 181 and 19 give 179 and 17.
				Assert.Equal(new[] { "MMY-179", "17" }, new[] { sheet.GetText(1, 2), sheet.GetText(2, 2) });
			}
		}

		[Fact]
		public void IncrementReachesTheModelAndAPastedNameInUseIsRefused()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Indoor60STDModelNo1"));
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditIncrementToolStripMenuItem").PerformClick();
				// The increment reaches the IndoorCapacity held in the row's Tag, not only the
				// cell text: MMU-USER-1 becomes MMU-USER-2.
				Assert.Equal("MMU-USER-2", ((IndoorCapacity)sheet.Rows[2].Tag).Name);
				Assert.True(ToolWindows.Item(window, "FileSaveToolStripMenuItem").Enabled);

				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditCopyToolStripMenuItem").PerformClick();
				Click(sheet, 1, 3);
				// Pasting MMU-USER-2 into the new row 3 names a model already in the list, so a
				// message box appears, and it is answered with OK.
				Form box = ToolWindows.Answer(() => ToolWindows.Item(window, "EditPasteToolStripMenuItem").PerformClick(), b => b.DialogResult = DialogResult.OK);
				Assert.Contains("This model name is already used.", ToolWindows.Texts(box));
				// The refused paste leaves both the cell and the row's model name empty.
				Assert.Equal("", sheet.GetText(1, 3));
				Assert.Equal("", ((IndoorCapacity)sheet.Rows[3].Tag).Name);
			}
		}

		[Fact]
		public void CopiedCellsArePastedIntoTheSelectionAndCutCellsAreEmptiedByThePaste()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Outdoor50STDModelNo2"));
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();

				// Columns 3 and 4 of row 2 are copied, then pasted with one cell selected, which
				// takes the whole copied block.
				sheet.UIReSelection(new Range(3, 2, 4, 2));
				sheet.UICopy();
				sheet.UIReSelection(new Range(3, 3, 3, 3));
				sheet.UIPaste();
				Assert.Equal(new[] { "MMY-080", "MMY-100" }, new[] { sheet.GetText(3, 3), sheet.GetText(4, 3) });

				// The cut takes both pasted cells, so the paste left its whole block selected;
				// pasting at column 5 empties columns 3 and 4 and fills columns 5 and 6.
				sheet.UICut();
				sheet.UIReSelection(new Range(5, 3, 5, 3));
				sheet.UIPaste();
				Assert.Equal(new[] { "", "", "MMY-080", "MMY-100" }, Enumerable.Range(3, 4).Select(c => sheet.GetText(c, 3)));
				// The source row of the copy is untouched.
				Assert.Equal("MMY-080", sheet.GetText(3, 2));

				// A name moved by cut and paste is not refused as in use by the cell it comes from.
				sheet.UIReSelection(new Range(1, 2, 1, 2));
				sheet.UICut();
				sheet.UIReSelection(new Range(1, 3, 1, 3));
				// Answer returns null when no modal window appeared, so no in-use box was shown.
				Assert.Null(ToolWindows.Answer(sheet.UIPaste, box => box.DialogResult = DialogResult.OK));
				// The name left row 2's model and now belongs to row 3's model.
				Assert.Equal(new[] { "", "MMY-180" }, new[] { 2, 3 }.Select(r => ((OutdoorCapacity)sheet.Rows[r].Tag).Name));
			}
		}

		[Fact]
		public void ASheetRowCopiedWithBlankCellsAtItsEndIsPasted()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Outdoor50STDModelNo2"));
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();
				// From a sheet, a blank cell has no Cell element: the row holds one Cell of two.
				const string xml = "<?xml version=\"1.0\"?><Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\">"
					+ "<Styles><Style ss:ID=\"Default\"/></Styles><Worksheet ss:Name=\"Sheet1\"><Table ss:ExpandedColumnCount=\"2\" ss:ExpandedRowCount=\"1\">"
					+ "<Row><Cell><Data ss:Type=\"String\">MMY-080</Data></Cell></Row></Table></Worksheet></Workbook>";
				var data = new DataObject();
				// The clipboard carries the text and the XML Spreadsheet form together, and
				// ExpandedColumnCount gives two columns though the row holds one Cell.
				data.SetData(DataFormats.UnicodeText, "MMY-080\t\r\n");
				data.SetData("XML Spreadsheet", new MemoryStream(Encoding.UTF8.GetBytes(xml)));
				// Passing true keeps the data on the clipboard after the application exits.
				Clipboard.SetDataObject(data, true);

				sheet.UIReSelection(new Range(3, 3, 3, 3));
				sheet.UIPaste();

				// The missing second cell is pasted as an empty column 4.
				Assert.Equal(new[] { "MMY-080", "" }, new[] { sheet.GetText(3, 3), sheet.GetText(4, 3) });
			}
		}

		[Fact]
		public void ACellAfterAnOmittedBlankCellIsPastedInTheColumnOfItsIndex()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Outdoor50STDModelNo2"));
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();
				const string xml = "<?xml version=\"1.0\"?><Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\">"
					+ "<Styles><Style ss:ID=\"Default\"/></Styles><Worksheet ss:Name=\"Sheet1\"><Table ss:ExpandedColumnCount=\"3\" ss:ExpandedRowCount=\"1\">"
					+ "<Row><Cell><Data ss:Type=\"String\">MMY-080</Data></Cell><Cell ss:Index=\"3\"><Data ss:Type=\"String\">MMY-100</Data></Cell></Row></Table></Worksheet></Workbook>";
				var data = new DataObject();
				// The text form holds an empty field between the two names, while the XML omits
				// that cell and places MMY-100 with ss:Index 3.
				data.SetData(DataFormats.UnicodeText, "MMY-080\t\tMMY-100\r\n");
				data.SetData("XML Spreadsheet", new MemoryStream(Encoding.UTF8.GetBytes(xml)));
				Clipboard.SetDataObject(data, true);

				sheet.UIReSelection(new Range(3, 3, 3, 3));
				sheet.UIPaste();

				// Counted from paste column 3, index 1 lands in column 3, the omitted index 2
				// leaves column 4 empty, and index 3 lands in column 5.
				Assert.Equal(new[] { "MMY-080", "", "MMY-100" }, new[] { sheet.GetText(3, 3), sheet.GetText(4, 3), sheet.GetText(5, 3) });
			}
		}

		[Fact]
		public void PlainTextFromAnotherApplicationIsPasted()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Outdoor50STDModelNo2"));
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();
				// Only the text form is given: a tab separates columns and CR LF ends the row.
				Clipboard.SetDataObject(new DataObject(DataFormats.UnicodeText, "MMY-080\tMMY-100\r\n"), true);

				sheet.UIReSelection(new Range(3, 3, 3, 3));
				sheet.UIPaste();

				Assert.Equal(new[] { "MMY-080", "MMY-100" }, new[] { sheet.GetText(3, 3), sheet.GetText(4, 3) });
			}
		}

		[Fact]
		public void ClosingWithChangesAsksFirstAndNoKeepsTheWindow()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Outdoor50STDModelNo2"));
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();

				// No keeps the window open, and the box's caption is the window title.
				Form question = ToolWindows.Answer(window.Close, box => box.DialogResult = DialogResult.No);
				Assert.Equal("Model list editor", question.Text);
				Assert.False(window.IsDisposed);

				// Yes lets the close go on, and the window is disposed.
				ToolWindows.Answer(window.Close, box => box.DialogResult = DialogResult.Yes);
				Assert.True(window.IsDisposed);
			}
		}

		[Fact]
		public void ADialogLeavesTheChangesUnsavedAndCloseStillAsks()
		{
			using (var window = Start())
			{
				var sheet = Sheet(Open(window, "Outdoor50STDModelNo2"));
				Click(sheet, 1, 2);
				ToolWindows.Item(window, "EditAddtoolStripMenuItem").PerformClick();

				// The modal box disables the tool strip; that is not written back into the menu items.
				ToolWindows.Answer(() => ToolWindows.Item(window, "HelpVersionToolStripMenuItem").PerformClick(),
					box => ToolWindows.Raise(box, typeof(Form), "OnClick", EventArgs.Empty));
				// Save stays enabled on both the menu item and the tool button after the about box
				// closes.
				Assert.Equal(new[] { true, true }, Enabled(window, "FileSaveToolStripMenuItem", "SaveToolStripButton"));

				// The changes are still unsaved, so Close asks again.
				Assert.NotNull(ToolWindows.Answer(window.Close, box => box.DialogResult = DialogResult.No));
				Assert.False(window.IsDisposed);
			}
		}

		[Fact]
		public void VersionShowsTheAboutBoxThatAClickCloses()
		{
			using (var window = Start())
			{
				string product = null, version = null;
				Form about = ToolWindows.Answer(() => ToolWindows.Item(window, "HelpVersionToolStripMenuItem").PerformClick(), box =>
				{
					product = box.Controls.Find("ProductNameLabel", true).Single().Text;
					version = box.Controls.Find("VersionLabel", true).Single().Text;
					// A click on the about box closes it, which the IsDisposed check below
					// confirms.
					ToolWindows.Raise(box, typeof(Form), "OnClick", EventArgs.Empty);
				});

				Assert.IsType<SplashWindow>(about);
				Assert.Equal("Setting File Creation Software", product);
				// Only the prefix is checked, so any version number passes.
				Assert.StartsWith("Version ", version);
				Assert.True(about.IsDisposed);
			}
		}
	}
}
