/*
 * Runs the digital IO equipment checker of the 128 touch screen against a shown grid view through
 * GridsData. When the check fails, the tests check the row and the column key of the
 * InadequateInputGridException it throws. The helpers build settings from equipments that each
 * have a name, a channel and floor, tenant and area 1. Each test then changes only the field it
 * tests.
 */
using Midarel;
using Midarel.Entity;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The digital IO equipment checker of the 128 touch screen, through the equipment grid view:
	/// numbering, required inputs and channels used twice.
	/// </summary>
	[Collection("WinForms")]
	public class DigitalIOEquipmentCheckerTests : IClassFixture<GridsData>
	{
		private static Settings WithEquipments(params DigitalIOEquipmentSetting[] equipments)
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen128, ServerTypes.TouchScreenTypeCT128);
			settings.DigitalIOEquipmentSettings.AddRange(equipments);
			return settings;
		}

		private static DigitalIOEquipmentSetting Equipment(string name, int channel)
		{
			// Every zone number is 1, so the one field a test changes decides the outcome.
			return new DigitalIOEquipmentSetting { EquipmentName = name, DeviceOperationMonitoringChannel = channel, FloorNo = 1, TenantNo = 1, AreaNo = 1 };
		}

		private static InadequateInputGridException Check(Settings settings)
		{
			var view = GridsData.Show(new DigitalIOEquipmentGridView(), settings);
			// The checker is created by name through GridsData.InputCheck, which throws the inner
			// exception again so that Assert.Throws sees the checker's own exception type.
			return Assert.Throws<InadequateInputGridException>(() => GridsData.InputCheck("DigitalIOEquipmentChecker", view, settings));
		}

		[Fact]
		public void EquipmentsWithoutANumberAreNumberedFrom10001()
		{
			var settings = WithEquipments(Equipment("Pump", 7), Equipment("Fan", 8));
			var view = GridsData.Show(new DigitalIOEquipmentGridView(), settings);

			// A passing check writes equipment numbers back into the settings, starting at 10001
			// and following the list order.
			GridsData.InputCheck("DigitalIOEquipmentChecker", view, settings);

			Assert.Equal(10001, settings.DigitalIOEquipmentSettings[0].EquipmentNumber);
			Assert.Equal(10002, settings.DigitalIOEquipmentSettings[1].EquipmentNumber);
		}

		[Fact]
		public void AnEquipmentNeedsAChannelANameAndItsZones()
		{
			// Channel 0 counts as missing, and the error points at the second row (index 1) and
			// the channel column.
			var error = Check(WithEquipments(Equipment("Pump", 7), Equipment("Fan", 0)));
			Assert.Equal("DeviceOperationMonitoringChannel", error.Grid.GetColumn(error.Column).Key);
			Assert.Equal(1, error.Row);

			var missingFloor = Equipment("Fan", 8);
			missingFloor.FloorNo = 0;
			error = Check(WithEquipments(Equipment("Pump", 7), missingFloor));
			Assert.Equal("FloorNo", error.Grid.GetColumn(error.Column).Key);
			Assert.Equal(1, error.Row);
		}

		[Fact]
		public void AChannelUsedByTwoEquipmentsIsReportedOnTheFirst()
		{
			// Pump and Light share channel 9, and the error points at row 0, the first of the
			// pair, not at row 2.
			var error = Check(WithEquipments(Equipment("Pump", 9), Equipment("Fan", 7), Equipment("Light", 9)));

			Assert.Equal("DeviceOperationMonitoringChannel", error.Grid.GetColumn(error.Column).Key);
			Assert.Equal(0, error.Row);
		}
	}
}
