using System;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// Row operations of the zone name grid view of a touch screen (floors, at most 32).
	/// </summary>
	[Collection("WinForms")]
	public class ZoneNameGridViewTests : IClassFixture<GridsData>
	{
		[Fact]
		public void CopiesBeyondTheMaximumAreRefused()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			for (var no = 1; no <= 31; no++) settings.ZoneNameSetting.FloorNames.Add(new ZoneNameEntity(no, no + "F", 0));
			var view = GridsData.Show(new ZoneNameGridView(), settings);
			view.Grid.Rows[0].Selected = true;

			Assert.Throws<ApplicationException>(() => view.Copy(2));
			Assert.Equal(31, settings.ZoneNameSetting.FloorNames.Count);
		}
	}
}
