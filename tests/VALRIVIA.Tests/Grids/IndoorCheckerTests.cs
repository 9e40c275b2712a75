/*
 * Builds BACnet settings with indoor units and runs IndoorChecker directly against a shown indoor
 * grid view. The equipment list holds one four-way model with one capacity. Check returns null
 * when the checker passes and the grid exception when it fails, so one test can check both
 * outcomes. Key turns the column index of the exception into the column key.
 */
using System.Linq;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Checker;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The indoor checker of a BACnet interface (its model requires the central address), through
	/// the indoor grid view.
	/// </summary>
	[Collection("WinForms")]
	public class IndoorCheckerTests : IClassFixture<GridsData>
	{
		private static EquipmentEntity Equipment()
		{
			var equipment = new EquipmentEntity(60);
			var model = new IndoorModel { No = (int)ModelTypes.FourWay, Name = "4-way" };
			// Capacity 10 named "MMU-AP0091" is the only known model, and the units use exactly
			// this pair so that they pass.
			model.Capacity.Add(new IndoorCapacity { No = 10, Name = "MMU-AP0091" });
			equipment.Indoor.Add(model);
			return equipment;
		}

		private static IndoorSetting Indoor(int modelNo, int parentID = 0)
		{
			// modelNo serves as the central address, the unit number and part of the name, so each
			// call with a new number gives a distinct unit; parentID 0 marks a unit without a
			// parent.
			return new IndoorSetting
			{
				InterfaceNo = 1, CentralAddress = modelNo, LineAddress = 1, ModelNo = modelNo, ParentID = parentID,
				ModelType = ModelTypes.FourWay, CapacityNo = 10, ModelName = "MMU-AP0091", UnitName = "Room" + modelNo,
			};
		}

		private static Settings With(params IndoorSetting[] indoors)
		{
			var settings = GridsData.NewSettings(SystemTypes.BACnet, ServerTypes.Stbn10);
			foreach (var indoor in indoors) settings.ZoneSetting.Add(indoor);
			return settings;
		}

		private static InadequateInputGridException Check(Settings settings)
		{
			var view = GridsData.Show(new IndoorGridView(), settings, Equipment());
			// Record.Exception catches any exception, so an exception of the wrong type fails in
			// IsType instead of escaping the test.
			var error = Record.Exception(() => new IndoorChecker(view, settings, Equipment()).InputCheck());
			return error == null ? null : Assert.IsType<InadequateInputGridException>(error);
		}

		private static string Key(InadequateInputGridException error)
		{
			return error.Grid.GetColumn(error.Column).Key;
		}

		[Fact]
		public void EachUnitNeedsItsAddressesModelAndName()
		{
			Assert.Null(Check(With(Indoor(1), Indoor(2))));

			var missing = Indoor(2);
			missing.InterfaceNo = 0;
			var error = Check(With(Indoor(1), missing));
			Assert.Equal("Address", Key(error));
			Assert.Equal(1, error.Row);

			missing = Indoor(2);
			missing.CentralAddress = 0;
			// A central address of 0 is refused because this model requires one.
			Assert.Equal("CentralAddress", Key(Check(With(Indoor(1), missing))));

			missing = Indoor(2);
			missing.UnitName = "Room 2";
			// The space in "Room 2" makes the name fail, while "Room2" passes.
			Assert.Equal("UnitName", Key(Check(With(Indoor(1), missing))));
		}

		[Fact]
		public void AUnitWhoseModelIsNotInTheModelListIsRefused()
		{
			var unknown = Indoor(2);
			// Capacity 11 isn't in the equipment list, so the model name column of row 1 is
			// reported.
			unknown.CapacityNo = 11;

			var error = Check(With(Indoor(1), unknown));

			Assert.Equal("ModelName", Key(error));
			Assert.Equal(1, error.Row);
		}

		[Fact]
		public void TwoUnitsOnALineMayNotShareTheirUnitNumber()
		{
			// The third unit repeats unit number 2 on the same line, and row 1, the first unit
			// holding that number, is reported.
			var error = Check(With(Indoor(1), Indoor(2), Indoor(2)));

			Assert.Equal("ModelNo", Key(error));
			Assert.Equal(1, error.Row);
		}

		[Fact]
		public void AFamilyHoldsAtMostEightUnits()
		{
			// Unit 1 plus units 2 to 8 with parent 1 make a family of eight, which passes. Adding
			// unit 9 makes nine, which is reported on the parent's row 0.
			var family = new[] { Indoor(1) }.Concat(Enumerable.Range(2, 7).Select(n => Indoor(n, 1))).ToList();
			Assert.Null(Check(With(family.ToArray())));

			family.Add(Indoor(9, 1));
			var error = Check(With(family.ToArray()));

			Assert.Equal("ParentID", Key(error));
			Assert.Equal(0, error.Row);
		}

		[Fact]
		public void DetailedBACnetSettingsNeedAnIndoorUnit()
		{
			var settings = With();
			// Detail mode with no indoor units is reported at row 0, column 0, because there is no
			// unit row to point at.
			settings.SystemSetting.DetailSettingMode = SettingModeType.Detail;

			var error = Check(settings);

			Assert.Equal(0, error.Column);
			Assert.Equal(0, error.Row);
		}
	}
}
