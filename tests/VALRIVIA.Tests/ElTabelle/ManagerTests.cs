/*
 * Checks ControlManager, StatusStripManager and StyleManager on a form holding a BasicSheet. Sheet
 * entries are ResourceEntity objects keyed by a column and a row string. Keys starting with H
 * address header cells, "*" stands for a whole column or row, and plain numbers address a cell, as
 * the asserts map them. The tests cover captions, column state and combo items, number separators
 * from the culture, the hint for the active cell, and the styled font.
 */
using System.Drawing;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using GrapeCity.Win.ElTabelleSheet;
using GrapeCity.Win.ElTabelleSheet.Editors;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.ElTabelle
{
	/// <summary>
	/// The 004 form managers handing a sheet to the 005 add-on (loaded by its assembly name), which
	/// puts the culture texts and styles on the sheet.
	/// </summary>
	[Collection("WinForms")]
	public class ManagerTests
	{
		private class SheetForm : BasicForm
		{
			public readonly BasicSheet Sheet = new BasicSheet { Name = "Sheet", TabIndex = 0, MaxColumns = 2, MaxRows = 3 };
			/// <summary>
			/// The status-strip manager writes the hint for the active cell into this label.
			/// </summary>
			public readonly ToolStripStatusLabel Hint = new ToolStripStatusLabel();

			public SheetForm()
			{
				Name = "SheetForm";
				// A second header row exists so the entry for header row 1 has a cell to land on.
				Sheet.ColumnHeaders.MaxRows = 2;
				var strip = new StatusStrip { Name = "Strip", TabIndex = 1 };
				strip.Items.Add(Hint);
				Controls.Add(Sheet);
				Controls.Add(strip);
			}
		}

		/// <summary>
		/// Builds a SheetForm entry for the sheet cell or header named by the column and row keys.
		/// </summary>
		private static ResourceEntity Text(string column, string row, string text)
		{
			return new ResourceEntity("SheetForm", "Sheet", column, row) { Text = text };
		}

		[Fact]
		public void ControlManagerPutsTheCultureTextsOnHeadersColumnsAndNumberCells()
		{
			CultureInfo culture = Thread.CurrentThread.CurrentCulture;
			try
			{
				// de-DE uses a comma for decimals and a dot for grouping, and the last two asserts
				// read both back.
				Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
				using (var form = new SheetForm())
				{
					BasicSheet sheet = form.Sheet;
					sheet.Columns[0].Editor = new NumberEditor();
					sheet.Columns[1].Editor = new ComboBoxEditor();
					// The "*" row key makes this a whole-column entry: it disables column 1 and
					// gives its combo the two items.
					var comboEntry = new ResourceEntity("SheetForm", "Sheet", "1", "*") { Enabled = false };
					comboEntry.Items.Add(new ResourceItem("Kühlen"));
					comboEntry.Items.Add(new ResourceItem("Heizen"));
					var german = new CultureEntity { Name = "de" };
					german.ControlResource.AddRange(new[]
					{
						Text("H0", "H0", "Nr."),
						Text("H0", "1", "Gerät"),
						Text("H1", "0", "Betrieb"),
						Text("0", "H2", "Summe"),
						comboEntry,
					});

					new ControlManager(form.ChildControls) { Resource = german.ControlResource }.Load();

					Assert.Equal("Nr.", sheet.CornerHeaders[0, 0].Caption);
					Assert.Equal("Gerät", sheet.ColumnHeaders[0, 1].Caption);
					Assert.Equal("Betrieb", sheet.ColumnHeaders[1, 0].Caption);
					Assert.Equal("Summe", sheet.RowHeaders[0, 2].Caption);
					// A header cell with no entry of its own has an empty caption after the load.
					Assert.Equal(string.Empty, sheet.ColumnHeaders[0, 0].Caption);
					Assert.False(sheet.Columns[1].Enabled);
					Assert.Equal(new[] { "Kühlen", "Heizen" }, ((ComboBoxEditor)sheet.Columns[1].Editor).Items);
					// Number cells take the culture's separators.
					sheet.SetValue(0, 2, 1234.5m);
					// 1234.5 shows with the German decimal comma and without a group separator in
					// the text.
					Assert.Equal("1234,5", sheet.GetText(0, 2));
					Assert.Equal('.', ((NumberEditor)sheet[0, 2].Editor).Separator);
				}
			}
			finally
			{
				Thread.CurrentThread.CurrentCulture = culture;
			}
		}

		[Fact]
		public void ControlManagerKeepsTheCaptionOfAColumnEntryWithoutText()
		{
			using (var form = new SheetForm())
			{
				form.Sheet.Columns[0].Editor = new LabelEditor { Text = "Gerät" };
				// The entry sets only Visible, so with no Text given the load must leave the
				// editor's text as it was.
				var resource = new ResourceCollection { new ResourceEntity("SheetForm", "Sheet", "0", "*") { Visible = false } };

				new ControlManager(form.ChildControls) { Resource = resource }.Load();

				Assert.True(form.Sheet.Columns[0].Hidden);
				Assert.Equal("Gerät", ((LabelEditor)form.Sheet.Columns[0].Editor).Text);
			}
		}

		[Fact]
		public void ControlManagerSavesEachRowEntryOnce()
		{
			using (var form = new SheetForm())
			{
				// Only row 1 has an editor of its own, so Save has a row entry keyed "*" and "1"
				// to write.
				form.Sheet.Rows[1].Editor = new LabelEditor { Text = "Summe" };
				var resource = new ResourceCollection();

				new ControlManager(form.ChildControls) { Resource = resource }.Save();

				// Assert.Single fails on a duplicate entry as well as on a missing one.
				Assert.Single(resource, e => e.Control == "Sheet" && e.Column == "*" && e.Row == "1");
			}
		}

		[Fact]
		public void StatusStripManagerShowsTheHintOfTheActiveCell()
		{
			using (var form = new SheetForm())
			{
				var resource = new ResourceCollection
				{
					Text("1", "1", "Betriebsart wählen"),
					new ResourceEntity("SheetForm", "*") { Text = "Bereit" },
				};
				resource.Sort();

				// The controls and the collection go in through the constructor here, and through
				// properties in the next test.
				new StatusStripManager(form.ChildControls, resource).Load();

				// Setting the active cell alone changes the hint, with no focus change and no
				// DoEvents.
				form.Sheet.ActivePosition = new Position(1, 1);
				Assert.Equal("Betriebsart wählen", form.Hint.Text);
				// A cell without a hint shows the form-wide text.
				form.Sheet.ActivePosition = new Position(0, 2);
				Assert.Equal("Bereit", form.Hint.Text);
			}
		}

		[Fact]
		public void StatusStripManagerGivenItsControlsLaterShowsTheCellHint()
		{
			using (var form = new SheetForm())
			{
				var resource = new ResourceCollection { Text("1", "1", "Betriebsart wählen") };

				new StatusStripManager { Controls = form.ChildControls, Resource = resource }.Load();

				form.Sheet.ActivePosition = new Position(1, 1);
				Assert.Equal("Betriebsart wählen", form.Hint.Text);
			}
		}

		[Fact]
		public void StyleManagerGivesTheSheetAndItsHeadersTheStyledFace()
		{
			using (var form = new SheetForm())
			{
				// Window and Control select the sheet on SheetForm. Only FontName is set, so the
				// size must stay as it was.
				var styles = new StyleCollection { new StyleEntity { Window = "SheetForm", Control = "Sheet", FontName = FontFamily.GenericMonospace.Name } };
				float size = form.Sheet.Font.Size;

				new StyleManager(form.ChildControls, styles).Load();

				Assert.Equal(FontFamily.GenericMonospace.Name, form.Sheet.Font.Name);
				Assert.Equal(size, form.Sheet.Font.Size);
				// Assert.Same requires the headers to hold the very same Font object as the sheet,
				// not an equal copy.
				Assert.Same(form.Sheet.Font, form.Sheet.ColumnHeaders.Font);
				Assert.Same(form.Sheet.Font, form.Sheet.RowHeaders.Font);
			}
		}
	}
}
