using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using GrapeCity.Win.ElTabelleSheet;
using GrapeCity.Win.ElTabelleSheet.Editors;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Util;
using Xunit;

namespace VALRIVIA.Tests.ElTabelle
{
	/// <summary>
	/// The 005 managers, created by reflection as the 004 host creates them, applying culture
	/// texts to a sheet.
	/// </summary>
	public class ManagerTests
	{
		private const string AddOn = "sybeVel.UI.Forms.ElTabelle";

		private static ResourceCollection Resource(params ResourceEntity[] entities)
		{
			var resource = new ResourceCollection();
			resource.AddRange(entities);
			resource.Sort();
			return resource;
		}

		private static ResourceEntity Text(string column, string row, string text)
		{
			return new ResourceEntity("TestForm", "sheet", column, row) { Text = text };
		}

		private static BasicSheet SheetOnForm(Form form)
		{
			var sheet = new BasicSheet { Name = "sheet", MaxColumns = 2, MaxRows = 3 };
			sheet.ColumnHeaders.MaxRows = 2;
			form.Name = "TestForm";
			form.Controls.Add(sheet);
			return sheet;
		}

		[Fact]
		public void ControlManagerPutsTheCultureTextsOnHeadersColumnsAndNumberCells()
		{
			CultureInfo culture = Thread.CurrentThread.CurrentCulture;
			using (var form = new Form())
			{
				try
				{
					Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
					BasicSheet sheet = SheetOnForm(form);
					sheet.Columns[0].Editor = new NumberEditor();
					sheet.Columns[1].Editor = new ComboBoxEditor();
					var comboEntry = new ResourceEntity("TestForm", "sheet", "1", "*") { Enabled = false };
					comboEntry.Items.Add(new ResourceItem("Kühlen"));
					comboEntry.Items.Add(new ResourceItem("Heizen"));
					ResourceCollection resource = Resource(
						Text("H0", "H0", "Nr."),
						Text("H0", "1", "Gerät"),
						Text("H1", "0", "Betrieb"),
						Text("0", "H2", "Summe"),
						comboEntry);

					object manager = ReflectionUtils.CreateInstance(AddOn, "VALRIVIA.Framework.UI.Forms.Control.ControlManager", new object[] { resource });
					manager.GetType().GetMethod("Load").Invoke(manager, new object[] { sheet });

					Assert.Equal("Nr.", sheet.CornerHeaders[0, 0].Caption);
					Assert.Equal("Gerät", sheet.ColumnHeaders[0, 1].Caption);
					Assert.Equal("Betrieb", sheet.ColumnHeaders[1, 0].Caption);
					Assert.Equal("Summe", sheet.RowHeaders[0, 2].Caption);
					Assert.Equal(string.Empty, sheet.ColumnHeaders[0, 0].Caption);
					Assert.False(sheet.Columns[1].Enabled);
					Assert.Equal(new[] { "Kühlen", "Heizen" }, ((ComboBoxEditor)sheet.Columns[1].Editor).Items);
					// Number cells take the culture's separators.
					var number = (NumberEditor)sheet[0, 2].Editor;
					Assert.Equal(',', number.DecimalPoint);
					Assert.Equal('.', number.Separator);
					sheet.SetValue(0, 2, 1234.5m);
					Assert.Equal("1234,5", sheet.GetText(0, 2));
				}
				finally
				{
					Thread.CurrentThread.CurrentCulture = culture;
				}
			}
		}

		[Fact]
		public void StatusStripManagerShowsTheCellTextOfTheActiveCell()
		{
			using (var form = new Form())
			{
				BasicSheet sheet = SheetOnForm(form);
				var label = new ToolStripStatusLabel();
				ResourceCollection resource = Resource(
					Text("1", "1", "Betriebsart wählen"),
					new ResourceEntity("TestForm", "*") { Text = "Bereit" });

				object manager = ReflectionUtils.CreateInstance(AddOn, "VALRIVIA.Framework.UI.Forms.Control.StatusStripManager", new object[] { label, resource });
				manager.GetType().GetMethod("Load").Invoke(manager, new object[] { sheet });

				sheet.ActivePosition = new Position(1, 1);
				Assert.Equal("Betriebsart wählen", label.Text);
				sheet.ActivePosition = new Position(0, 2);
				Assert.Equal("Bereit", label.Text);
			}
		}
	}
}
