/*
 * Starts from a settings object that passes the system checker and breaks one field per case, then
 * reads which column of the single grid row the checker flags. Valid pairs an indoor unit count of
 * 1 with exactly one zone entry, so raising the count alone is enough to make the two disagree.
 */
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Checker;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The system checker of a BACnet interface, through the system grid view (one settings row).
	/// </summary>
	[Collection("WinForms")]
	public class SystemCheckerTests : IClassFixture<GridsData>
	{
		private static Settings Valid()
		{
			var settings = GridsData.NewSettings(SystemTypes.BACnet, ServerTypes.Stbn10);
			settings.SystemSetting.BuildingName = "Tower";
			settings.SystemSetting.IndoorUnitCount = 1;
			settings.SystemSetting.DeviceObjectNameSetting = "BACnet-IF";
			settings.ZoneSetting.Add(new IndoorSetting { InterfaceNo = 1, LineAddress = 1, ModelNo = 1 });
			return settings;
		}

		private static string ErrorColumn(Settings settings)
		{
			var view = GridsData.Show(new SystemGridView(), settings);
			var error = Record.Exception(() => new SystemChecker(view, settings).InputCheck());
			if (error == null) return null;
			var input = Assert.IsType<InadequateInputGridException>(error);
			// Every failure the system grid reports must be on row 0, so a test fails if the
			// checker points anywhere else.
			Assert.Equal(0, input.Row);
			return input.Grid.GetColumn(input.Column).Key;
		}

		[Fact]
		public void TheBuildingNameIsRequiredAndFreeOfExcludedCharacters()
		{
			Assert.Null(ErrorColumn(Valid()));

			var settings = Valid();
			settings.SystemSetting.BuildingName = string.Empty;
			Assert.Equal("BuildingName", ErrorColumn(settings));

			settings = Valid();
			// The space is the only change from the valid name, so it is the character the checker
			// rejects here.
			settings.SystemSetting.BuildingName = "Tower 1";
			Assert.Equal("BuildingName", ErrorColumn(settings));
		}

		[Fact]
		public void TheIndoorCountMustMatchTheIndoorUnits()
		{
			var settings = Valid();
			settings.SystemSetting.IndoorUnitCount = 2;

			Assert.Equal("IndoorUnitCount", ErrorColumn(settings));
		}

		[Fact]
		public void TheDeviceObjectNameIsRequiredInHalfWidthCharacters()
		{
			var settings = Valid();
			// These are full-width letters, so the field is filled but still flagged.
			settings.SystemSetting.DeviceObjectNameSetting = "ＢＡＣｎｅｔ";

			Assert.Equal("DeviceObjectNameSetting", ErrorColumn(settings));
		}
	}
}
