using Midarel;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// The pulse checker of a touch screen whose model groups pulse channels, through the pulse
	/// grid view.
	/// </summary>
	[Collection("WinForms")]
	public class PulseCheckerTests : IClassFixture<GridsData>
	{
		/// <summary>
		/// A touch screen whose first pulse interface is in use, with channel 3 a power meter.
		/// </summary>
		private static InadequateInputGridException Check(double constant, string displayName)
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			settings.ServerSettings[0].PulseCount = 1;
			var channel = settings.ServerSettings[0].PulseInterface[0].Channels[2];
			channel.IOFunction = IOFunctions.PowerMeter;
			channel.PulseConstants = constant;
			channel.DisplayName = displayName;
			var view = GridsData.Show(new PulseGridView(), settings);
			var error = Record.Exception(() => GridsData.InputCheck("PulseChecker", view, settings));
			return error == null ? null : Assert.IsType<InadequateInputGridException>(error);
		}

		[Fact]
		public void APulseChannelBelowTheColumnMinimumIsReportedOnItsRow()
		{
			Assert.Null(Check(0.1, "meter"));

			var error = Check(0.05, "meter");

			Assert.Equal("PulseConstants", error.Grid.GetColumn(error.Column).Key);
			Assert.Equal(2, error.Row);
		}

		[Fact]
		public void GroupedPulseChannelsNeedADisplayName()
		{
			var error = Check(1, string.Empty);

			Assert.Equal("DisplayName", error.Grid.GetColumn(error.Column).Key);
			Assert.Equal(2, error.Row);
		}
	}
}
