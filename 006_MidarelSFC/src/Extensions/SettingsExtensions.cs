using System;
using System.Collections.Generic;
using System.Linq;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Manager;
using Midarel.SFC.Utility;
using VALRIVIA.Framework.UI.Forms.Control;
namespace Midarel.SFC.Extensions {
	/// <summary>
	/// What the settings editor's grid views, checkers and tools ask of a settings file: its system
	/// kind, the server it edits (the target server), its units, interfaces and zone names, and the
	/// model defaults of its system.
	/// </summary>
	public static class SettingsExtensions {
		public static bool ValidEngineerFile(this Settings source) {
			// Only BACnet systems qualify; Japan needs the built-in BACnet server, every other
			// country an external gateway (008 names: BACnet, ServerTypes.BACnet, Gateway).
			if (source == null || source.SystemType != SystemTypes.BACnet) {
				return false;
			}
			if (source.CountryType == CountryTypes.Japan) {
				return source.ServerType == ServerTypes.BACnet;
			}
			return source.ServerType == ServerTypes.Gateway;
		}
		public static bool HasIoFunction(this Settings source, IOFunctions ioFunction) {
			// Looks at every server DIO channel and every control link.
			return source.ServerSettings.Any(s => s.DigitalIOInterface.Any(io => io.Channels.Any(ch => ch.IOFunction == ioFunction))) || source.ControlCommunicationSetting.Links.Any(link => link.IOFunction == ioFunction);
		}
		#region System kind
		/// <summary>
		/// The touch screen controllers (the 0 and 1 series and the 128 model).
		/// </summary>
		public static bool IsTouchScreenSeries(this Settings self) {
			return SettingUtility.IsTouchScreen(self);
		}
		/// <summary>
		/// The touch screens that take 512 indoor units (the 0 and 1 series).
		/// </summary>
		public static bool Is512TouchScreen(this Settings self) {
			return self.SystemType == SystemTypes.TouchScreen0Series || self.SystemType == SystemTypes.TouchScreen1Series;
		}
		public static bool Is128TouchScreen(this Settings self) {
			return self.SystemType == SystemTypes.TouchScreen128;
		}
		/// <summary>
		/// The compliant managers, the smart manager series and Seemas.
		/// </summary>
		public static bool IsCompliantSeries(this Settings self) {
			return self.IsCompliant() || self.IsSmartManagerSeries();
		}
		public static bool IsCompliant(this Settings self) {
			return self.SystemType == SystemTypes.Compliant;
		}
		/// <summary>
		/// The compliant managers of the 0 and 1 series and Seemas: those that edit the code file
		/// and tree language.
		/// </summary>
		public static bool IsSmartManagerSeries(this Settings self) {
			return self.IsSmartBmsManager() || self.IsSeemasSeries();
		}
		public static bool IsSmartBmsManager(this Settings self) {
			return self.SystemType == SystemTypes.Compliant0Series || self.SystemType == SystemTypes.Compliant1Series;
		}
		public static bool IsSeemasSeries(this Settings self) {
			return self.SystemType == SystemTypes.Seemas || self.IsSeemasII();
		}
		public static bool IsSeemasII(this Settings self) {
			return self.SystemType == SystemTypes.SeemasII;
		}
		public static bool IsBACnet(this Settings self) {
			return self.SystemType.IsBACnet();
		}
		/// <summary>
		/// BACnet through the BACnet network interface server.
		/// </summary>
		public static bool IsBNIF(this Settings self) {
			return self.IsBACnet() && self.ServerType == ServerTypes.Ifbn640tl;
		}
		/// <summary>
		/// BACnet through one of the local servers.
		/// </summary>
		public static bool IsBACLocalServer(this Settings self) {
			return self.IsBACnet()
				&& (self.ServerType == ServerTypes.Lsv4e || self.ServerType == ServerTypes.Lsv6e
					|| self.ServerType == ServerTypes.Lsv10bn11 || self.ServerType == ServerTypes.Lsv10rm12);
		}
		public static bool IsChillerRemote(this Settings self) {
			return self.SystemType == SystemTypes.ChillerRemote;
		}
		public static bool IsMultiRemote(this Settings self) {
			return self.SystemType == SystemTypes.MultiRemote;
		}
		/// <summary>
		/// The remote monitoring systems (chiller remote and multi remote).
		/// </summary>
		public static bool IsRemoteMonitor(this Settings self) {
			return self.IsChillerRemote() || self.IsMultiRemote();
		}
		/// <summary>
		/// The Wi-Fi control interface.
		/// </summary>
		public static bool IsSDCI(this Settings self) {
			return self.SystemType == SystemTypes.WifiControl;
		}
		#endregion
		#region Model defaults
		/// <summary>
		/// The model defaults of the settings' system type and model number (see
		/// SystemModelDefaultManager).
		/// </summary>
		public static SystemModelDefault SystemDefault(this Settings self) {
			return new SystemModelDefaultManager().GetSystemModelDefault(self.SystemType, self.SystemModelNo);
		}
		/// <summary>
		/// The sheet settings (input limits) of the settings' system and server type.
		/// </summary>
		public static SheetSetting SheetSetting(this Settings self) {
			return new SheetSettingManager().GetSheetSetting(self.SystemType, self.ServerType);
		}
		/// <summary>
		/// A new settings file of the same system, server, country and model, filled with the
		/// defaults (see SettingUtility.InitializeSystemSetting and InitializeServerSetting).
		/// </summary>
		public static Settings MakeDefaultSetting(this Settings self) {
			var result = new Settings(self.SystemType) {
				ServerType = self.ServerType,
				CountryType = self.CountryType,
				SystemModelNo = self.SystemModelNo,
			};
			SettingUtility.InitializeSystemSetting(result);
			SettingUtility.InitializeServerSetting(result);
			return result;
		}
		/// <summary>
		/// The Fahrenheit unit, against which the temperature unit is compared.
		/// </summary>
		public static TemperatureUnits GetFahrenheit(this Settings self) {
			return TemperatureUnits.Fahrenheit;
		}
		/// <summary>
		/// The word for the interface number in messages: "line" on the 512 touch screens, BACnet
		/// and multi remote, else the TCS-Net word.
		/// </summary>
		public static MessageID InterfaceNoMessageID(this Settings self) {
			return self.Is512TouchScreen() || self.IsBACnet() || self.IsMultiRemote() ? MessageID.MNo0273 : MessageID.Tcs;
		}
		#endregion
		#region Servers and interfaces
		/// <summary>
		/// The server that the grid views edit: the second server entry on BACnet, chiller remote
		/// and multi remote (as SettingUtility.GetServerSettings takes it), else the first.
		/// </summary>
		public static ServerSetting TargetServer(this Settings self) {
			return self.IsBACnet() || self.IsRemoteMonitor() ? self.ServerSettings[1] : self.ServerSettings[0];
		}
		/// <summary>
		/// The pulse interfaces of the target server, all of them (PulseCount tells how many are in
		/// use); the Japanese 0 and 1 series touch screens take theirs from the built-in setting.
		/// </summary>
		public static RelayInterface[] ServerPulseInterface(this Settings self) {
			if (self.CountryType == CountryTypes.Japan && self.Is512TouchScreen()) {
				return self.ControllerBuildInSetting.PulseInterface;
			}
			return self.TargetServer().PulseInterface;
		}
		/// <summary>
		/// Whether pulse channels can be had: built-in ones on the 128 touch screen, or pulse
		/// interfaces in use on the target server.
		/// </summary>
		public static bool CanUsePulse(this Settings self) {
			return self.Is128TouchScreen() || self.TargetServer().PulseCount > 0;
		}
		/// <summary>
		/// The channels set to a function: the built-in channels of the 128 touch screen first, then
		/// those of the target server's interfaces, pulse interfaces for the power meter, digital IO
		/// interfaces for the others. Only the interfaces in use are searched unless includeUnused is
		/// set. Numbered as SettingUtility.GetTargetInterfaces numbers them (the target server is
		/// server 0).
		/// </summary>
		public static IEnumerable<InterfaceDetail> TargetInterfaces(this Settings self, IOFunctions function, bool includeUnused = false) {
			var isPulse = function == IOFunctions.PowerMeter;
			if (self.Is128TouchScreen()) {
				var builtIn = isPulse ? self.ControllerBuildInSetting.IOInterfacePulse : self.ControllerBuildInSetting.IOInterface;
				foreach (var detail in FindChannels(builtIn, builtIn.Length, function)) {
					detail.Type = IFFunctions.ControllerIO;
					detail.UniqueNo = self.GetInterfaceUniqueNo(0, detail.InterfaceNo, detail.ChannelNo, detail.Type);
					yield return detail;
				}
			}
			var server = self.TargetServer();
			var interfaces = isPulse ? self.ServerPulseInterface() : server.DigitalIOInterface;
			var count = includeUnused ? interfaces.Length : Math.Min(isPulse ? server.PulseCount : server.DigitalIOCount, interfaces.Length);
			var type = isPulse ? IFFunctions.Pulse : IFFunctions.DigitalIO;
			foreach (var detail in FindChannels(interfaces, count, function)) {
				detail.ServerNo = 0;
				detail.Type = type;
				detail.UniqueNo = self.GetInterfaceUniqueNo(0, detail.InterfaceNo, detail.ChannelNo, type);
				yield return detail;
			}
		}
		private static IEnumerable<InterfaceDetail> FindChannels(RelayInterface[] interfaces, int count, IOFunctions function) {
			for (var i = 0; i < count; i++) {
				var relay = interfaces[i];
				for (var c = 0; c < relay.Channels.Length; c++) {
					if (relay.Channels[c].IOFunction == function) {
						yield return new InterfaceDetail { ServerNo = 0, InterfaceNo = i, ChannelNo = c, RelayInterface = relay, Channel = relay.Channels[c] };
					}
				}
			}
		}
		/// <summary>
		/// Whether an outdoor unit, an indoor unit or a digital IO equipment uses the channel of
		/// detail for the function.
		/// </summary>
		public static bool HasUsedIOFunction(this Settings self, IOFunctions function, InterfaceDetail detail) {
			if (detail == null) {
				return false;
			}
			return (function == IOFunctions.PowerMeter && self.OutdoorSettings.Any(o => o.PowerMeterChannel == detail.UniqueNo))
				|| self.GetIndoors().Any(i => i.GetChannelValue(function) == detail.UniqueNo)
				|| self.DigitalIOEquipmentSettings.Any(d => d.GetChannelValue(function) == detail.UniqueNo);
		}
		/// <summary>
		/// Numbers the addresses of the target server's TCS-Net, digital IO and pulse interfaces:
		/// an interface in use that has none gets the lowest free one of its kind, an interface not
		/// in use loses its address.
		/// </summary>
		public static void NumberingInterfaceAddress(this Settings self) {
			var server = self.TargetServer();
			NumberingAddress(server.TcsNetInterface, server.TcsNetCount);
			NumberingAddress(server.DigitalIOInterface, server.DigitalIOCount);
			NumberingAddress(self.ServerPulseInterface(), server.PulseCount);
		}
		private static void NumberingAddress(RelayInterface[] interfaces, int count) {
			if (interfaces == null) {
				return;
			}
			var used = interfaces.Take(count).Where(r => r.InterfaceNo > 0).Select(r => r.InterfaceNo).ToList();
			for (var i = 0; i < interfaces.Length; i++) {
				if (i >= count) {
					interfaces[i].InterfaceNo = 0;
				}
				else if (interfaces[i].InterfaceNo == 0) {
					var no = Enumerable.Range(1, interfaces.Length + used.Count).First(n => !used.Contains(n));
					interfaces[i].InterfaceNo = no;
					used.Add(no);
				}
			}
		}
		#endregion
		#region Units
		/// <summary>
		/// Every indoor unit of the zones.
		/// </summary>
		public static List<IndoorSetting> GetIndoors(this Settings self) {
			return self.ZoneSetting.GetIndoorList();
		}
		/// <summary>
		/// The indoor units that count against the indoor limit (see ConstUtility.GetMaxIndoor):
		/// with all, every unit; else as SettingUtility.GetIndoorCount counts them.
		/// </summary>
		public static int GetIndoorCount(this Settings self, bool all) {
			var indoors = self.GetIndoors();
			return all ? indoors.Count : SettingUtility.GetIndoorCount(self, indoors);
		}
		/// <summary>
		/// The indoor units on one interface, counted as <see cref="GetIndoorCount(Settings, bool)"/> counts.
		/// </summary>
		public static int GetIndoorCount(this Settings self, int interfaceNo, bool all = false) {
			var indoors = self.GetIndoors().Where(i => i.InterfaceNo == interfaceNo).ToList();
			return all ? indoors.Count : SettingUtility.GetIndoorCount(self, indoors);
		}
		public static int GetIndoorMaxSameLine(this Settings self) {
			return ConstUtility.GetIndoorMaxSameLine(self);
		}
		/// <summary>
		/// The largest line address of a multi outdoor unit.
		/// </summary>
		public static int GetMaxLineAddress(this Settings self) {
			return ConstUtility.WithInLineAddressMulti(TccLinkDecisionType.Legacy, int.MaxValue, false);
		}
		public static int GetOutdoorMaxSerialNo(this Settings self) {
			return ConstUtility.GetOutdoorMaxSerialNo(self);
		}
		/// <summary>
		/// The family of an indoor unit (see ZoneComposite.GetFamilyGroup); with all, also the
		/// members on other lines (GetFamilyGroupAll).
		/// </summary>
		public static List<IndoorSetting> GetIndoorFamilyChildren(this Settings self, IndoorSetting indoor, bool all) {
			return all ? self.ZoneSetting.GetFamilyGroupAll(indoor) : self.ZoneSetting.GetFamilyGroup(indoor);
		}
		/// <summary>
		/// Whether every indoor unit on the interface is of the legacy TCC link.
		/// </summary>
		public static bool HasAllLegacyUnitForTccLink(this Settings self, int interfaceNo) {
			return self.GetIndoors().Where(i => i.InterfaceNo == interfaceNo).All(i => !i.IsStandardTccLink(self));
		}
		/// <summary>
		/// The legacy indoor units on the interface that are not multi units.
		/// </summary>
		public static int GetLegacyUnitCountWithoutMulti(this Settings self, int interfaceNo) {
			return self.GetIndoors().Count(i => i.InterfaceNo == interfaceNo && !i.IsMulti && !i.IsStandardTccLink(self));
		}
		/// <summary>
		/// Updates the control modes of the indoor units connected to the outdoor unit (see
		/// SettingUtility.ChangeControlMode).
		/// </summary>
		public static void ChangeControlMode(this Settings self, OutdoorSetting outdoor) {
			SettingUtility.ChangeControlMode(self, outdoor);
		}
		public static void ChangeControlMode(this Settings self, IndoorSetting indoor) {
			SettingUtility.ChangeControlMode(self, indoor);
		}
		/// <summary>
		/// Leaves in the demand combo box only the items the system offers (see
		/// SettingUtility.ChangeDemandIndoorComboBox).
		/// </summary>
		public static void ChangeDemandIndoorComboBox(this Settings self, BasicComboBox comboBox) {
			SettingUtility.ChangeDemandIndoorComboBox(self, comboBox);
		}
		#endregion
		#region Zone names and peak cut
		/// <summary>
		/// The zone names of one kind.
		/// </summary>
		public static ZoneNameCollection GetZoneNames(this Settings self, ZoneNameItems type) {
			switch (type) {
				case ZoneNameItems.Floor:
					return self.ZoneNameSetting.FloorNames;
				case ZoneNameItems.MonthlyReportTenant:
					return self.ZoneNameSetting.MonthlyReportTenants;
				case ZoneNameItems.Tenant:
					return self.ZoneNameSetting.TenantNames;
				default:
					return self.ZoneNameSetting.AreaNames;
			}
		}
		/// <summary>
		/// Whether peak-cut thresholds are set: the model allows peak cut and it works on demand.
		/// </summary>
		public static bool UsePeakCutSettings(this Settings self) {
			return self.SystemDefault().AllowPeakcutSettings && self.SystemSetting.PowerPeakcutCondition == PeakcutConditionType.Demand;
		}
		/// <summary>
		/// Clears the peak-cut thresholds of the settings and of every outdoor unit.
		/// </summary>
		public static void InitializePeakcutSetting(this Settings self) {
			self.PeakCutSetting = new PeakCutSetting();
			foreach (var outdoor in self.OutdoorSettings) {
				outdoor.PeakCutDemand = new PeakCutDemandSetting();
			}
		}
		#endregion
	}
}
