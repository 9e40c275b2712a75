/*
 * Checks BasicSheet on ElTabelle types. It covers values and texts passing through column editors,
 * selection and Clear, and sorting by header click or by Sort, with equal cells keeping their
 * order and empty cells going last. It also checks that Clone copies layout, editors, hidden rows,
 * cell state and values. Rows carry their first index in Tag, so a sort is checked by where whole
 * rows ended up. Only the header-click test gives its sheet a size.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GrapeCity.Win.ElTabelleSheet;
using GrapeCity.Win.ElTabelleSheet.Editors;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;
using Range = GrapeCity.Win.ElTabelleSheet.Range;
using SortOrder = GrapeCity.Win.ElTabelleSheet.SortOrder;

namespace VALRIVIA.Tests.ElTabelle
{
	/// <summary>
	/// What the 005 sheet classes (AbstractSheet, BasicSheet, ColumnCompare) do on the ElTabelle stand-in.
	/// </summary>
	[Collection("WinForms")]
	public class AbstractSheetTests
	{
		/// <summary>
		/// Numbered to match the combo item values 1 and 2 used by ModeCombo.
		/// </summary>
		private enum Mode
		{
			Cool = 1,
			Heat = 2,
		}

		/// <summary>A sheet whose column headers can be clicked as the user would.</summary>
		private class ClickableSheet : BasicSheet
		{
			/// <summary>
			/// Feeds a mouse down and up through the protected handlers, as a real header click
			/// would arrive. For example, column 0 and headerRow 1 give x = 40 + 0 + 40 = 80, the
			/// middle of column 0, and y = 20 + 10 = 30, the middle of the second header row.
			/// </summary>
			public void ClickColumnHeader(int column, int headerRow)
			{
				// Default sizes: row headers 40 px wide, columns 80 px, header rows 20 px.
				var args = new MouseEventArgs(MouseButtons.Left, 1, 40 + 80 * column + 40, 20 * headerRow + 10, 0);
				OnMouseDown(args);
				OnMouseUp(args);
			}
		}

		/// <summary>
		/// With ValueAsIndex false the cell value is the item's value (1 or 2), as the asserts on
		/// GetValue show.
		/// </summary>
		private static SuperiorComboEditor ModeCombo()
		{
			var combo = new SuperiorComboEditor { ValueAsIndex = false };
			combo.Items.Add(new ComboItem(0, null, "Cool", null, 1));
			combo.Items.Add(new ComboItem(0, null, "Heat", null, 2));
			return combo;
		}

		[Fact]
		public void ValuesAndTextsGoThroughTheCellEditors()
		{
			var sheet = new BasicSheet { MaxColumns = 2, MaxRows = 2 };
			sheet.Columns[0].Editor = new NumberEditor();
			sheet.Columns[1].Editor = ModeCombo();

			// An enum goes into a superior-combo cell as its number; the text is the item's content.
			sheet.SetValue(1, 0, Mode.Heat);
			Assert.Equal(2, sheet.GetValue(1, 0));
			Assert.Equal("Heat", sheet.GetText(1, 0));
			// Setting the text "Cool" picks the item by its content, so the cell's value becomes
			// 1.
			sheet.SetText(new Position(1, 1), "Cool");
			Assert.Equal(1, sheet.GetValue(new Position(1, 1)));

			sheet.SetValue(0, 0, 12.5m);
			Assert.Equal("12.5", sheet.GetText(0, 0));
			// Text put into a number-editor cell comes back as the decimal 7m.
			sheet.SetText(0, 1, "7");
			Assert.Equal(7m, sheet.GetValue(0, 1));
		}

		[Fact]
		public void SelectionGivesItsBlocksRowsAndColumnsAndClearEmptiesOnlyIt()
		{
			var sheet = new BasicSheet { MaxColumns = 3, MaxRows = 5 };
			for (int c = 0; c < 3; c++)
				for (int r = 0; r < 5; r++)
					sheet.SetValue(c, r, c * 10 + r);

			// The arguments are left column, top row, right column and bottom row, in the order
			// the assert below reads them back.
			sheet.UIReSelection(new Range(1, 1, 2, 3));

			Range block = Assert.Single(sheet.GetSelection());
			Assert.Equal(new[] { 1, 1, 2, 3 }, new[] { block.LeftColumn, block.TopRow, block.RightColumn, block.BottomRow });
			// A block that spans neither whole rows nor whole columns yields no selected rows or
			// columns.
			Assert.Empty(sheet.GetSelectedRows());
			Assert.Empty(sheet.GetSelectedColumns());
			// The active cell becomes the block's top-left corner.
			Assert.Equal(new Position(1, 1), sheet.ActivePosition);

			// Clear empties only the selected block, columns 1 to 2 and rows 1 to 3, and every
			// cell outside it keeps its value.
			sheet.Clear();

			Assert.Null(sheet.GetValue(1, 1));
			Assert.Null(sheet.GetValue(2, 3));
			Assert.Equal(0, sheet.GetValue(0, 0));
			Assert.Equal(14, sheet.GetValue(1, 4));
			Assert.Equal(20, sheet.GetValue(2, 0));
		}

		[Fact]
		public void HeaderClicksSortRowsUpThenDownAndKeepMergedHeaders()
		{
			var sheet = new ClickableSheet { Size = new Size(400, 300), MaxColumns = 2, MaxRows = 4 };
			sheet.ColumnHeaders.MaxRows = 2;
			// The first header row is merged across both columns, while the clicks target the
			// second header row, which is not merged.
			sheet.ColumnHeaders.Merge(new Range(0, 0, 1, 0));
			// Since each row's Tag is its first index, the ascending result {2, 0, 3, 1} means
			// rows a, b and c, then the empty one.
			string[] names = { "b", null, "a", "c" };
			for (int r = 0; r < names.Length; r++)
			{
				sheet.SetValue(0, r, names[r]);
				sheet.Rows[r].Tag = r;
			}

			sheet.ClickColumnHeader(0, 1);

			Assert.Equal(0, sheet.SortKey);
			Assert.Equal(SortOrder.Asc, sheet.SortKeyOrder);
			// Rows move whole; an empty cell sorts last.
			Assert.Equal(new object[] { 2, 0, 3, 1 }, sheet.Rows.Select(r => r.Tag).ToArray());
			Assert.Equal(new object[] { "a", "b", "c", null }, Enumerable.Range(0, 4).Select(r => sheet.GetValue(0, r)).ToArray());
			Assert.Single(sheet.ColumnHeaders.GetMergeBlocks());

			// A second click on the same column reverses the order, and the empty cell then comes
			// first.
			sheet.ClickColumnHeader(0, 1);

			Assert.Equal(SortOrder.Desc, sheet.SortKeyOrder);
			Assert.Equal(new object[] { null, "c", "b", "a" }, Enumerable.Range(0, 4).Select(r => sheet.GetValue(0, r)).ToArray());

			sheet.SortEnabled = false;
			// With sorting off, a click leaves the rows as the descending sort left them: null, c,
			// b and a have the Tags 1, 3, 0 and 2.
			sheet.ClickColumnHeader(0, 1);
			Assert.Equal(new object[] { 1, 3, 0, 2 }, sheet.Rows.Select(r => r.Tag).ToArray());
		}

		[Fact]
		public void SortKeepsTheOrderOfEqualAndEmptyCells()
		{
			var sheet = new BasicSheet { MaxColumns = 1, MaxRows = 5 };
			// Ascending gives 1 (row 3), then both 3s in their first order (rows 1 and 4), then
			// both empties in their first order (rows 0 and 2), which makes 3, 1, 4, 0, 2.
			object[] values = { null, 3, null, 1, 3 };
			for (int r = 0; r < values.Length; r++)
			{
				sheet.SetValue(0, r, values[r]);
				sheet.Rows[r].Tag = r;
			}
			sheet.SortKey = 0;
			sheet.SortKeyOrder = SortOrder.Ascending;

			sheet.Sort();

			Assert.Equal(new object[] { 3, 1, 4, 0, 2 }, sheet.Rows.Select(r => r.Tag).ToArray());
			// Two empty cells compare equal, as an IComparer must have it.
			Assert.Equal(0, new ColumnCompare().Compare(null, null));
		}

		[Fact]
		public void SortOrdersDecimalValuesByNumber()
		{
			var sheet = new BasicSheet { MaxColumns = 1, MaxRows = 3 };
			// Compared as text, "10" would come before "2.5" and "9"; compared by number the order
			// is 2.5, 9, 10.
			object[] values = { 10m, 9m, 2.5m };
			for (int r = 0; r < values.Length; r++)
				sheet.SetValue(0, r, values[r]);
			sheet.SortKey = 0;
			sheet.SortKeyOrder = SortOrder.Ascending;

			sheet.Sort();

			Assert.Equal(new object[] { 2.5m, 9m, 10m }, Enumerable.Range(0, 3).Select(r => sheet.GetValue(0, r)).ToArray());
		}

		[Fact]
		public void CloneCarriesTheSheetDesignAndValues()
		{
			var sheet = new BasicSheet { MaxColumns = 2, MaxRows = 3 };
			sheet.ColumnHeaders.MaxRows = 2;
			// The quotes in the caption check that Clone keeps the text exactly as it was.
			sheet.ColumnHeaders[0, 0].Caption = "Unit \"No\"";
			sheet.ColumnHeaders.Merge(new Range(0, 0, 1, 0));
			sheet.RowHeaders[0, 2].Caption = "last";
			sheet.Columns[0].Width = 55;
			sheet.Columns[0].Editor = new NumberEditor { MinValue = 1, MaxValue = 99 };
			sheet.Columns[1].Editor = ModeCombo();
			sheet.Rows[1].Hidden = true;
			sheet.SetValue(0, 2, 42);
			sheet.SetValue(1, 0, Mode.Cool);
			// A single disabled cell checks that settings on one cell are copied, not only those
			// on columns and rows.
			sheet[1, 2].Enabled = false;

			// Everything asserted below was set on the source before this call.
			BasicSheet copy = sheet.Clone();

			Assert.Equal(2, copy.MaxColumns);
			Assert.Equal(3, copy.MaxRows);
			Assert.Equal("Unit \"No\"", copy.ColumnHeaders[0, 0].Caption);
			Assert.Single(copy.ColumnHeaders.GetMergeBlocks());
			Assert.Equal("last", copy.RowHeaders[0, 2].Caption);
			Assert.Equal(55, copy.Columns[0].Width);
			Assert.Equal(99m, Assert.IsType<NumberEditor>(copy.Columns[0].Editor).MaxValue);
			Assert.True(copy.Rows[1].Hidden);
			Assert.Equal(42, copy.GetValue(0, 2));
			Assert.Equal("Cool", copy.GetText(1, 0));
			Assert.False(copy[1, 2].Enabled);
		}
	}
}
