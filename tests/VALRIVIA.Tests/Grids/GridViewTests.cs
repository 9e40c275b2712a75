/*
 * Works the grid views as a user would, through GridsData.Show on a form: it sets cell values,
 * opens dropdowns, enters and leaves edit mode, and calls Copy on a selected row. Each test checks
 * the settings object bound to the view or the events the grid raises, so the view's own handlers
 * are what write edits back into the settings.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Midarel;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using Xunit;

namespace VALRIVIA.Tests.Grids
{
	/// <summary>
	/// Editing and row operations of the grid views: the interface addresses of a touch screen server,
	/// the digital IO equipment of the 128 touch screen, the system of a BACnet interface (BNIF) and the
	/// zone names of a touch screen (floors, at most 32).
	/// </summary>
	[Collection("WinForms")]
	public class GridViewTests : IClassFixture<GridsData>
	{
		[Fact]
		public void AConsoleAddressClearedToZeroReportsTheAddressItHad()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			settings.TargetServer().TcsNetCount = 2;
			// The interface addresses are numbered before the view shows them, so the second
			// console row starts with address 2.
			settings.NumberingInterfaceAddress();
			var view = GridsData.Show(new AddressGridView(), settings);
			DataChangedEventArgs<int> changed = null;
			view.TcsNetAddressChanged += (s, e) => changed = e;

			// Setting the cell value goes through the grid's change handling, and the event is
			// expected to report the address held before, not the new 0.
			view.Grid.GetDataRows(false).ElementAt(1).Cells["Address"].Value = 0;

			Assert.Equal(2, changed.Before);
		}

		[Fact]
		public void AConsoleCountRaisedInTheServerGridNumbersTheNewConsoles()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			settings.TargetServer().TcsNetCount = 1;
			settings.NumberingInterfaceAddress();
			var view = GridsData.Show(new ServerGridView(), settings);

			// Raising the count from 1 to 3 is expected to number the two added interfaces 2 and
			// 3, after the existing 1.
			view.Grid.Rows[0].Cells["TcsNetCount"].Value = 3;

			Assert.Equal(new[] { 1, 2, 3 }, settings.TargetServer().TcsNetInterface.Take(3).Select(r => r.InterfaceNo));
		}

		[Fact]
		public void ThePulseFunctionListOpensWithTheListOfTheTimeSynchronization()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			settings.ServerSettings[0].PulseCount = 1;
			settings.ServerSettings[0].PulseInterface[0].Channels[0].IOFunction = IOFunctions.PowerMeter;
			var grid = GridsData.Show(new DemandControlInterfacePulseGridView(), settings).Grid;
			var closed = 0;
			grid.AfterCellListCloseUp += (s, e) => closed++;
			grid.ActiveCell = grid.Rows[0].Cells["IOFunction"];

			// ToggleDropdown must open the list without a close-up event firing, and the active
			// cell must have a value list to show.
			Assert.True(grid.PerformAction(UltraGridAction.ToggleDropdown));

			Assert.Equal(0, closed);
			Assert.NotNull(grid.ActiveCell.ValueList);
		}

		[Fact]
		public void LinksOfOneServerNeedTheirOwnSignalAndFunction()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			var fire = new ControlLinkEntity { No = 1, ServerNo = 1, SignalNo = 1, SignalName = "Fire", IOFunction = IOFunctions.FireAlarm, IPAddress = "192.168.0.10" };
			var demand = new ControlLinkEntity { No = 2, ServerNo = 1, SignalNo = 2, SignalName = "Demand", IOFunction = IOFunctions.Demand, IPAddress = "192.168.0.10" };
			settings.ControlCommunicationSetting.Links.Add(fire);
			settings.ControlCommunicationSetting.Links.Add(demand);
			var view = GridsData.Show(new ControlLinkGridView(), settings);

			// Two links of one server with different signal numbers and different functions are
			// expected to pass.
			view.ValidateGrid();

			demand.SignalNo = 1;
			// A repeated signal number is reported on the second link (row 1), and after the
			// number is restored, a repeated function fails again.
			var error = Assert.Throws<InadequateInputGridException>(() => view.ValidateGrid());
			Assert.Equal(1, error.Row);
			demand.SignalNo = 2;
			demand.IOFunction = IOFunctions.FireAlarm;
			Assert.Throws<InadequateInputGridException>(() => view.ValidateGrid());
		}

		[Fact]
		public void EachCopyOfARowTakesTheNextNumberedName()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen128, ServerTypes.TouchScreenTypeCT128);
			settings.DigitalIOEquipmentSettings.Add(new DigitalIOEquipmentSetting { EquipmentName = "Pump1", DeviceOperationMonitoringChannel = 7, FloorNo = 1, TenantNo = 1, AreaNo = 1 });
			var view = GridsData.Show(new DigitalIOEquipmentGridView(), settings);
			view.Grid.Rows[0].Selected = true;

			// Copy(2) adds two copies of the selected row, and the trailing number of the name
			// goes up by one for each copy.
			view.Copy(2);

			Assert.Equal(new[] { "Pump1", "Pump2", "Pump3" }, settings.DigitalIOEquipmentSettings.Select(s => s.EquipmentName));
		}

		[Fact]
		public void DecliningTheDefaultForAFullWidthDeviceObjectNamePutsTheOldNameBack()
		{
			var settings = GridsData.NewSettings(SystemTypes.BACnet, ServerTypes.Stbn10);
			// ServerType is changed after NewSettings, so the view sees this server type on a
			// BACnet system of model 9.
			settings.ServerType = ServerTypes.Ifbn640tl;
			settings.SystemSetting.DeviceObjectNameSetting = "BACnet-IF";
			var grid = GridsData.Show(new SystemGridView(), settings).Grid;
			// The input limit the settings editor reads from its sheet settings.
			grid.GetColumn("DeviceObjectNameSetting").MaxLength = 32;
			grid.ActiveCell = grid.Rows[0].Cells["DeviceObjectNameSetting"];
			Assert.True(grid.PerformAction(UltraGridAction.EnterEditMode));
			// Full-width characters are entered as the device object name, so leaving edit mode
			// asks a question about them.
			grid.ActiveCell.EditorResolved.Value = "ＢＡＣｎｅｔ";

			// The first question is declined; any further one is accepted.
			var questions = 0;
			// The question is a modal dialog that blocks ExitEditMode, so a WinForms timer on the
			// same thread answers it from inside the dialog's message loop.
			using (var timer = new Timer { Interval = 50 })
			{
				timer.Tick += (s, e) =>
				{
					var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Modal && f.Visible);
					// Counts every visible modal form it finds, and only the first one is closed
					// with Cancel.
					if (box != null) box.DialogResult = ++questions == 1 ? DialogResult.Cancel : DialogResult.OK;
				};
				timer.Start();
				grid.PerformAction(UltraGridAction.ExitEditMode);
			}

			// Exactly one question was asked, and declining it put back the name held before
			// editing.
			Assert.Equal(1, questions);
			Assert.Equal("BACnet-IF", settings.SystemSetting.DeviceObjectNameSetting);
		}

		[Fact]
		public void CopiesBeyondTheMaximumAreRefused()
		{
			var settings = GridsData.NewSettings(SystemTypes.TouchScreen, ServerTypes.WebServer);
			// Adds 31 floors; copying two more is refused with an exception, and the list stays at
			// 31.
			for (var no = 1; no <= 31; no++) settings.ZoneNameSetting.FloorNames.Add(new ZoneNameEntity(no, no + "F", 0));
			var view = GridsData.Show(new ZoneNameGridView(), settings);
			view.Grid.Rows[0].Selected = true;

			Assert.Throws<ApplicationException>(() => view.Copy(2));
			Assert.Equal(31, settings.ZoneNameSetting.FloorNames.Count);
		}
	}
}
