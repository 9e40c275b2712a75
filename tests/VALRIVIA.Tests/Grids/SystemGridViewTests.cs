using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// Editing the system grid view of a BACnet interface (BNIF).
	/// </summary>
	[Collection("WinForms")]
	public class SystemGridViewTests : IClassFixture<GridsData>
	{
		[Fact]
		public void DecliningTheDefaultForAFullWidthDeviceObjectNamePutsTheOldNameBack()
		{
			var settings = GridsData.NewSettings(SystemTypes.BACnet, ServerTypes.Stbn10);
			settings.ServerType = ServerTypes.Ifbn640tl;
			settings.SystemSetting.DeviceObjectNameSetting = "BACnet-IF";
			var grid = GridsData.Show(new SystemGridView(), settings).Grid;
			// The input limit the settings editor reads from its sheet settings.
			grid.GetColumn("DeviceObjectNameSetting").MaxLength = 32;
			grid.ActiveCell = grid.Rows[0].Cells["DeviceObjectNameSetting"];
			Assert.True(grid.PerformAction(UltraGridAction.EnterEditMode));
			grid.ActiveCell.EditorResolved.Value = "ＢＡＣｎｅｔ";

			// The first question is declined; any further one is accepted.
			var questions = 0;
			using (var timer = new Timer { Interval = 50 })
			{
				timer.Tick += (s, e) =>
				{
					var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible);
					if (box != null) box.DialogResult = ++questions == 1 ? DialogResult.Cancel : DialogResult.OK;
				};
				timer.Start();
				grid.PerformAction(UltraGridAction.ExitEditMode);
			}

			Assert.Equal(1, questions);
			Assert.Equal("BACnet-IF", settings.SystemSetting.DeviceObjectNameSetting);
		}
	}
}
