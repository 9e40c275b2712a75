/*
 * Builds BACnet settings with outdoor units and runs OutdoorChecker directly on a shown outdoor
 * grid view. The equipment list holds one single-type model of capacity 5. For each outdoor unit,
 * With adds an indoor unit on the same server, interface and line, so a unit fails only on what a
 * test changes. Units added to OutdoorSettings directly have no such indoor unit.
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
	/// The outdoor checker of a BACnet interface, through the outdoor grid view: each outdoor unit
	/// sits on the edited server with an indoor unit on its line.
	/// </summary>
	[Collection("WinForms")]
	public class OutdoorCheckerTests : IClassFixture<GridsData>
	{
		private static EquipmentEntity Equipment()
		{
			var equipment = new EquipmentEntity(60);
			var model = new OutdoorModel { No = (int)UnitTypes.SingleAce, Name = "Single" };
			model.Capacity.Add(new OutdoorCapacity { No = 5, Name = "ROA-AP0561" });
			equipment.Outdoor.Add(model);
			return equipment;
		}

		private static OutdoorSetting Outdoor(int line)
		{
			// Every unit sits on server 1, interface 1; only the line address and the name built
			// from it differ.
			return new OutdoorSetting
			{
				Server = 1, InterfaceNo = 1, LineAddress = line, ModelNo = 1, UnitType = UnitTypes.SingleAce, CapacityNo = 5,
				CombinatedModel = "ROA-AP0561", ModelName = "ROA-AP0561", UnitName = "Roof" + line,
			};
		}

		private static Settings With(params OutdoorSetting[] outdoors)
		{
			var settings = GridsData.NewSettings(SystemTypes.BACnet, ServerTypes.Stbn10);
			foreach (var outdoor in outdoors)
			{
				settings.OutdoorSettings.Add(outdoor);
				settings.ZoneSetting.Add(new IndoorSetting { Server = 1, InterfaceNo = 1, LineAddress = outdoor.LineAddress, ModelNo = 1 });
			}
			return settings;
		}

		private static InadequateInputGridException Check(Settings settings)
		{
			var view = GridsData.Show(new OutdoorGridView(), settings, Equipment());
			var error = Record.Exception(() => new OutdoorChecker(view, settings, Equipment()).InputCheck());
			return error == null ? null : Assert.IsType<InadequateInputGridException>(error);
		}

		private static string Key(InadequateInputGridException error)
		{
			return error.Grid.GetColumn(error.Column).Key;
		}

		[Fact]
		public void UnitsWithoutALocalNumberAreNumberedAfterTheLastOne()
		{
			var settings = With(Outdoor(1), Outdoor(2), Outdoor(3));
			// Only the middle unit has a local number, and the check is expected to fill in the
			// others so the list reads 1, 2, 3, with 3 as the last entry of LastOutdoorUnitNo.
			settings.OutdoorSettings[1].LocalSerialNo = 2;

			Assert.Null(Check(settings));

			Assert.Equal(new[] { 1, 2, 3 }, settings.OutdoorSettings.Select(o => o.LocalSerialNo));
			Assert.Equal("3", settings.OptionSetting.LastOutdoorUnitNo.Split(',').Last());
		}

		[Fact]
		public void AUnitNeedsANameFreeOfExcludedCharactersAndAKnownModel()
		{
			var unnamed = Outdoor(2);
			// The space in "Roof 2" makes the name fail, and the error points at row 1.
			unnamed.UnitName = "Roof 2";
			var error = Check(With(Outdoor(1), unnamed));
			Assert.Equal("UnitName", Key(error));
			Assert.Equal(1, error.Row);

			var unknown = Outdoor(2);
			// Capacity 6 isn't in the equipment list, so the model name column is reported.
			unknown.CapacityNo = 6;
			Assert.Equal("ModelName", Key(Check(With(Outdoor(1), unknown))));
		}

		[Fact]
		public void AUnitNeedsAnIndoorUnitOnItsLineAndALineOfItsOwn()
		{
			var settings = With(Outdoor(1));
			settings.OutdoorSettings.Add(Outdoor(2));
			var error = Check(settings);
			Assert.Equal("LineAddress", Key(error));
			Assert.Equal(1, error.Row);

			Assert.Equal("Address", Key(Check(With(Outdoor(1), Outdoor(1)))));
		}

		[Fact]
		public void UnitsOnDifferentServersMayHoldTheSameLocalNumber()
		{
			var other = Outdoor(1);
			other.Server = 0;
			var settings = With(Outdoor(1), other);
			settings.ZoneSetting.Add(new IndoorSetting { Server = 0, InterfaceNo = 1, LineAddress = 1, ModelNo = 1 });
			// Both units take local number 1, but one sits on server 0 with its own indoor unit,
			// so the check passes.
			foreach (var outdoor in settings.OutdoorSettings) outdoor.LocalSerialNo = 1;

			Assert.Null(Check(settings));

			// Moving the second unit to server 1, on a new line with its own indoor unit, makes
			// two units of one server share local number 1.
			settings.OutdoorSettings[1].Server = 1;
			settings.OutdoorSettings[1].LineAddress = 2;
			settings.ZoneSetting.Add(new IndoorSetting { Server = 1, InterfaceNo = 1, LineAddress = 2, ModelNo = 1 });
			Assert.Equal("LocalSerialNo", Key(Check(settings)));
		}
	}
}
