/*
 * Each test builds touch screen settings holding one floor, monthly report tenant, tenant and
 * area, all numbered 1, breaks one of them, and expects the zone name checker to throw on a named
 * column and row. Check uses Assert.Throws, so a case in which the checker passes fails the test
 * instead of returning null.
 */
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Checker;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The zone name checker on a touch screen's zone names (floors, monthly report tenants, tenants
	/// and areas), through the zone name grid view.
	/// </summary>
	[Collection("WinForms")]
	public class ZoneNameCheckerTests : IClassFixture<GridsData>
	{
		private static InadequateInputGridException Check(Settings settings)
		{
			var view = GridsData.Show(new ZoneNameGridView(), settings);
			return Assert.Throws<InadequateInputGridException>(() => new ZoneNameChecker(view, settings).InputCheck());
		}

		private static Settings WithZones()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			settings.ZoneNameSetting.FloorNames.Add(new ZoneNameEntity(1, "1F", 0));
			settings.ZoneNameSetting.MonthlyReportTenants.Add(new ZoneNameEntity(1, "Shop", 0));
			// The tenant links to monthly report tenant 1 added just above, so the base settings
			// carry no missing link.
			settings.ZoneNameSetting.TenantNames.Add(new ZoneNameEntity(1, "ShopA", 0) { MonthlyReportTenantNo = 1 });
			settings.ZoneNameSetting.AreaNames.Add(new ZoneNameEntity(1, "Hall", 0));
			return settings;
		}

		[Fact]
		public void ANameMustBeGivenAndFreeOfExcludedCharacters()
		{
			var settings = WithZones();
			settings.ZoneNameSetting.FloorNames.Add(new ZoneNameEntity(2, string.Empty, 0));
			var error = Check(settings);
			Assert.Equal("Name", error.Grid.GetColumn(error.Column).Key);
			// The empty floor name was appended second, so it sits on row 1.
			Assert.Equal(1, error.Row);

			settings = WithZones();
			settings.ZoneNameSetting.AreaNames[0].Name = "Hall <1>";
			error = Check(settings);
			Assert.Equal("Name", error.Grid.GetColumn(error.Column).Key);
			// The area name is the one changed, and as the first area it is reported on row 0.
			Assert.Equal(0, error.Row);
		}

		[Fact]
		public void ATenantNeedsItsMonthlyReportTenant()
		{
			var settings = WithZones();
			settings.ZoneNameSetting.TenantNames.Add(new ZoneNameEntity(2, "ShopB", 0));

			var error = Check(settings);

			Assert.Equal("MonthlyReportTenantNo", error.Grid.GetColumn(error.Column).Key);
			// The added tenant sets no monthly report tenant number, unlike ShopA, and as the
			// second tenant it is reported on row 1.
			Assert.Equal(1, error.Row);
		}

		[Fact]
		public void TwoZonesOfOneKindMayNotShareANumber()
		{
			var settings = WithZones();
			settings.ZoneNameSetting.AreaNames.Add(new ZoneNameEntity(1, "Lobby", 0));

			var error = Check(settings);

			Assert.Equal("No", error.Grid.GetColumn(error.Column).Key);
			// Lobby repeats area number 1, and the error points at row 0, the first of the two
			// areas that share it.
			Assert.Equal(0, error.Row);
		}
	}
}
