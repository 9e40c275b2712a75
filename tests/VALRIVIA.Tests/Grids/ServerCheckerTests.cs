/*
 * Builds fresh BACnet settings for each case, writes one address, mask and gateway into the server
 * entry at index 1, shows the settings in a server grid view and runs the server checker. Check
 * returns null when the input passes and otherwise the grid exception, whose column key and row
 * name the rejected cell, so each test reads which cell was flagged.
 */
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Checker;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The server checker of a BACnet interface, through the server grid view: the edited server
	/// is the second server entry, whose row is the one the grid shows.
	/// </summary>
	[Collection("WinForms")]
	public class ServerCheckerTests : IClassFixture<GridsData>
	{
		private static InadequateInputGridException Check(string address, string mask, string gateway)
		{
			var settings = GridsData.NewSettings(SystemTypes.BACnet, ServerTypes.Stbn10);
			var server = settings.ServerSettings[1];
			server.IPAddress = address;
			server.SubnetMask = mask;
			server.DefaultGateway = gateway;
			var view = GridsData.Show(new ServerGridView(), settings);
			var error = Record.Exception(() => new ServerChecker(view, settings).InputCheck());
			// Any other exception type fails the test here rather than being returned, so a null
			// result means the checker threw nothing at all.
			return error == null ? null : Assert.IsType<InadequateInputGridException>(error);
		}

		[Fact]
		public void TheAddressMustBeValidAndOutsideTheControllersSegment()
		{
			Assert.Null(Check("192.168.1.2", "255.255.255.0", "192.168.1.254"));

			// An octet of 300 is beyond 255, so the address cannot be parsed and its own column is
			// flagged.
			var error = Check("192.168.1.300", "255.255.255.0", "192.168.1.254");
			Assert.Equal("IPAddress", error.Grid.GetColumn(error.Column).Key);
			Assert.Equal(1, error.Grid.Rows.GetRowAtVisibleIndex(error.Row).Index);

			error = Check("192.168.0.2", "255.255.255.0", "192.168.0.254");
			// The gateway matches this address's subnet, yet an address whose third octet is 0 is
			// still rejected on the address column.
			Assert.Equal("IPAddress", error.Grid.GetColumn(error.Column).Key);
		}

		[Fact]
		public void TheMaskMustBeContiguousAndTheGatewayInTheSubnet()
		{
			// 250 is 11111010 in binary, so the ones of this mask are not contiguous and the mask
			// column is flagged.
			var error = Check("192.168.1.2", "255.255.250.0", "192.168.1.254");
			Assert.Equal("SubnetMask", error.Grid.GetColumn(error.Column).Key);

			error = Check("192.168.1.2", "255.255.255.0", "192.168.2.254");
			Assert.Equal("DefaultGateway", error.Grid.GetColumn(error.Column).Key);
			Assert.Equal(1, error.Grid.Rows.GetRowAtVisibleIndex(error.Row).Index);
		}
	}
}
