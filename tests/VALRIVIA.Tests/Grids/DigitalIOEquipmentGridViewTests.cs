using System.Linq;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// Row operations of the digital IO equipment grid view of the 128 touch screen.
	/// </summary>
	[Collection("WinForms")]
	public class DigitalIOEquipmentGridViewTests : IClassFixture<GridsData>
	{
		[Fact]
		public void EachCopyOfARowTakesTheNextNumberedName()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen128, ServerTypes.TouchScreenTypeCT128);
			settings.DigitalIOEquipmentSettings.Add(new DigitalIOEquipmentSetting { EquipmentName = "Pump1", DeviceOperationMonitoringChannel = 7, FloorNo = 1, TenantNo = 1, AreaNo = 1 });
			var view = GridsData.Show(new DigitalIOEquipmentGridView(), settings);
			view.Grid.Rows[0].Selected = true;

			view.Copy(2);

			Assert.Equal(new[] { "Pump1", "Pump2", "Pump3" }, settings.DigitalIOEquipmentSettings.Select(s => s.EquipmentName));
		}
	}
}
