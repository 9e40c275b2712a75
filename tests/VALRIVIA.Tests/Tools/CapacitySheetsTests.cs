/*
 * Checks OutdoorCapacitySheets and IndoorCapacitySheets on ModelSheet controls loaded with designs
 * from the Midarel.SFC resources, and that sheet and model change together. Each test loads a
 * sheet with Sheet, fills it with SetValue, and then acts as the user would through Add, Copy,
 * Remove or Type. It then asserts on both the model's Capacity list and the sheet cells.
 */
using System.Linq;
using System.Resources;
using GrapeCity.Win.ElTabelleSheet;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Sheets;
using Midarel.SFC.UI.Forms.Control;
using VALRIVIA.Framework.UI.Forms.Control;
using Xunit;
using Range = GrapeCity.Win.ElTabelleSheet.Range;

namespace VALRIVIA.Tests.Tools
{
	/// <summary>
	/// The model editor's capacity sheets (jobs M2, M3, M5, M6) through OutdoorCapacitySheets and
	/// IndoorCapacitySheets on a ModelSheet with the tool's own sheet design.
	/// </summary>
	[Collection("WinForms")]
	public class CapacitySheetsTests
	{
		private static ModelSheet Sheet(string design)
		{
			// The designs are embedded in the assembly that holds ModelSheet, under this resource
			// name.
			var resources = new ResourceManager("Midarel.SFC.Properties.Resources", typeof(ModelSheet).Assembly);
			var sheet = new ModelSheet();
			sheet.LoadDesign((byte[])resources.GetObject(design));
			return sheet;
		}

		private static OutdoorModel Outdoor()
		{
			// Band 10 is a standard one and 50001 a user one; they fill rows 0 and 1.
			var model = new OutdoorModel { No = 2 };
			model.Capacity.Add(new OutdoorCapacity { No = 10, Name = "MMY-STD", HorsePower = 8 });
			model.Capacity.Add(new OutdoorCapacity { No = 50001, Name = "USER-1", HorsePower = 10 });
			return model;
		}

		/// <summary>Types into a cell as the user does: edit, text, leave.</summary>
		private static void Type(ModelSheet sheet, int column, int row, string text)
		{
			// ActivePosition takes the column first, and turning EditState off ends the edit as
			// leaving the cell does.
			sheet.ActivePosition = new Position(column, row);
			sheet.EditState = true;
			sheet.ActiveCell.Text = text;
			sheet.EditState = false;
		}

		[Fact]
		public void AddedAndCopiedOutdoorBandsTakeFreeUserNumbersAndStayEditable()
		{
			using (var sheet = Sheet("OutdoorCapacitySheet"))
			{
				var model = Outdoor();
				var sheets = new OutdoorCapacitySheets(sheet, new MessageManager(), model);
				sheets.SetValue();
				// Row 0 holds the standard band and is locked; the user band in row 1 can be
				// edited.
				Assert.False(sheet.Rows[0].Enabled);
				Assert.True(sheet.Rows[1].Enabled);

				sheets.Add();
				sheet.UIReSelection(new Range("2:2"));
				// Range strings count rows from 1, so "2:2" selects the second row.
				sheets.Copy(2);

				// Add takes 50002, and the two rows the copy adds take 50003 and 50004, the next
				// free user numbers.
				Assert.Equal(new[] { 10, 50001, 50002, 50003, 50004 }, model.Capacity.Select(c => c.No));
				Assert.Equal(new[] { "USER-2", "USER-3" }, model.Capacity.Skip(3).Select(c => c.Name));
				Assert.Equal("50003", sheet.GetText(0, 3));
				Assert.Equal("USER-3", sheet.GetText(1, 4));

				// Shown again, as when the sheet is reopened, the user's bands can still be edited.
				sheets.SetValue();
				Assert.True(Enumerable.Range(1, 4).All(r => sheet.Rows[r].Enabled));
			}
		}

		[Fact]
		public void DeleteRemovesTheSelectedBandsFromSheetAndModel()
		{
			using (var sheet = Sheet("IndoorCapacitySheet"))
			{
				var model = new IndoorModel();
				model.Capacity.Add(new IndoorCapacity { No = 50001, Name = "A" });
				model.Capacity.Add(new IndoorCapacity { No = 50002, Name = "B" });
				model.Capacity.Add(new IndoorCapacity { No = 50003, Name = "C" });
				var sheets = new IndoorCapacitySheets(sheet, new MessageManager(), model);
				sheets.SetValue();

				// "1:2" covers the first two rows, so A and B go and C moves up to row 0.
				sheet.UIReSelection(new Range("1:2"));
				sheets.Remove();

				Assert.Equal(new[] { "C" }, model.Capacity.Select(c => c.Name));
				Assert.Equal(1, sheet.MaxRows);
				Assert.Equal("C", sheet.GetText(1, 0));
			}
		}

		[Fact]
		public void TypedNumbersMustBeFreeUserNumbers()
		{
			using (var sheet = Sheet("OutdoorCapacitySheet"))
			{
				var model = Outdoor();
				var sheets = new OutdoorCapacitySheets(sheet, new MessageManager(), model);
				sheets.SetValue();
				sheets.Add();

				// Neither 11, 90001 nor the taken 50001 is accepted, so the added band keeps
				// 50002.
				Type(sheet, 0, 2, "11");
				Type(sheet, 0, 2, "90001");
				Type(sheet, 0, 2, "50001");
				Assert.Equal(50002, model.Capacity[2].No);

				// 50010 is free and is taken, and the name in column 1 goes to the model as typed.
				Type(sheet, 0, 2, "50010");
				Type(sheet, 1, 2, "USER-10");
				Assert.Equal(50010, model.Capacity[2].No);
				Assert.Equal("USER-10", model.Capacity[2].Name);
			}
		}
	}
}
