using System.Linq;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The interface address grid view of a touch screen server: its network console rows.
	/// </summary>
	[Collection("WinForms")]
	public class AddressGridViewTests : IClassFixture<GridsData>
	{
		[Fact]
		public void AConsoleAddressClearedToZeroReportsTheAddressItHad()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			settings.TargetServer().TcsNetCount = 2;
			settings.NumberingInterfaceAddress();
			var view = GridsData.Show(new AddressGridView(), settings);
			DataChangedEventArgs<int> changed = null;
			view.TcsNetAddressChanged += (s, e) => changed = e;

			view.Grid.GetDataRows(false).ElementAt(1).Cells["Address"].Value = 0;

			Assert.Equal(2, changed.Before);
		}
	}
}
