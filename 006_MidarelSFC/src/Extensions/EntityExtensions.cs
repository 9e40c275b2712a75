using System.Linq;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Utility;
namespace Midarel.SFC.Extensions {
	/// <summary>
	/// Unit kinds, TCC link kinds, zone numbers and channels of the indoor units, as the settings
	/// editor's grid views and checkers ask for them.
	/// </summary>
	public static class IndoorSettingEditorExtensions {
		public static bool IsChild(this IndoorSetting self) {
			return !self.IsParent;
		}
		public static bool IsSameInterface(this IndoorSetting self, IndoorSetting other) {
			return other != null && self.Server == other.Server && self.InterfaceNo == other.InterfaceNo;
		}
		public static bool IsSameLineAddress(this IndoorSetting self, IndoorSetting other) {
			return self.IsSameInterface(other) && self.LineAddress == other.LineAddress;
		}
		/// <summary>
		/// The same local serial number on the same server.
		/// </summary>
		public static bool IsSameSerialNo(this IndoorSetting self, IndoorSetting other) {
			return other != null && self.Server == other.Server && self.LocalSerialNo == other.LocalSerialNo;
		}
		/// <summary>
		/// A unit of the standard (T2C) TCC link, on a model that supports that link.
		/// </summary>
		public static bool IsStandardTccLink(this IndoorSetting self, Settings settings) {
			return settings.SystemDefault().SupportT2cLink && self.TccLinkDecisionType == TccLinkDecisionType.Standard;
		}
		/// <summary>
		/// An air-to-water heat pump (hot water module).
		/// </summary>
		public static bool IsAirToWaterHeatPump(this IndoorSetting self) {
			return self.ModelType == ModelTypes.HotWaterModule;
		}
		public static bool IsCommonMultiHotWaterModule(this IndoorSetting self) {
			return self.IsMulti && self.ModelType == ModelTypes.HotWaterModule;
		}
		public static bool IsGeneralPurpose(this IndoorSetting self) {
			return self.ModelType == ModelTypes.GeneralPurpose;
		}
		public static bool IsPackage(this IndoorSetting self) {
			return self.ModelType == ModelTypes.EquipmentPackage;
		}
		public static bool IsResidentialRAC(this IndoorSetting self) {
			return self.ModelType == ModelTypes.ResidentialRAC;
		}
		public static bool IsCustomRAC(this IndoorSetting self) {
			return self.IsCustom && self.IsResidentialRAC();
		}
		public static bool IsGenericRAC(this IndoorSetting self) {
			return self.IsGeneric && self.IsResidentialRAC();
		}
		/// <summary>
		/// A room air conditioner connected as a custom or a generic unit.
		/// </summary>
		public static bool IsCommonRAC(this IndoorSetting self) {
			return self.IsCustomRAC() || self.IsGenericRAC();
		}
		/// <summary>
		/// The unit's floor, tenant or area number (0 for monthly report tenants, which units have not).
		/// </summary>
		public static int GetZoneNameNo(this IndoorSetting self, ZoneNameItems type) {
			switch (type) {
				case ZoneNameItems.Floor:
					return self.FloorNo;
				case ZoneNameItems.Tenant:
					return self.TenantNo;
				case ZoneNameItems.Area:
					return self.AreaNo;
				default:
					return 0;
			}
		}
		public static void SetZoneNameNo(this IndoorSetting self, ZoneNameItems type, int no) {
			switch (type) {
				case ZoneNameItems.Floor:
					self.FloorNo = no;
					break;
				case ZoneNameItems.Tenant:
					self.TenantNo = no;
					break;
				case ZoneNameItems.Area:
					self.AreaNo = no;
					break;
			}
		}
		/// <summary>
		/// Clears every channel of the unit that points at the interface channel of detail (pulse
		/// channels for a pulse detail, digital IO channels for the others).
		/// </summary>
		public static void ClearChannel(this IndoorSetting self, InterfaceDetail detail) {
			if (detail == null) {
				return;
			}
			var no = detail.UniqueNo;
			if (detail.IsPulse) {
				if (self.PowerMeterChannel == no) self.PowerMeterChannel = 0;
				if (self.OtherPowerMeterChannel == no) self.OtherPowerMeterChannel = 0;
				return;
			}
			if (self.DoorLockChannel == no) self.DoorLockChannel = 0;
			if (self.FireAlarmChannel == no) self.FireAlarmChannel = 0;
			if (self.InputStopChannel == no) self.InputStopChannel = 0;
			if (self.InputOperationChannel == no) self.InputOperationChannel = 0;
			if (self.OutputAlarmChannel == no) self.OutputAlarmChannel = 0;
			if (self.OutputOperationChannel == no) self.OutputOperationChannel = 0;
			if (self.OutputRefrigerantLeakChannel == no) self.OutputRefrigerantLeakChannel = 0;
		}
		/// <summary>
		/// Drops what the unit took from its old line address: the outdoor unit of a multi unit is
		/// found again from the new address (custom and generic units keep their fixed outdoor
		/// number).
		/// </summary>
		public static void WithoutReferenceLineAddress(this IndoorSetting self) {
			if (!self.IsMulti) {
				return;
			}
			self.OutdoorUnitNo = 0;
			self.OutdoorLocalSerialNo = 0;
		}
		/// <summary>
		/// A new unit in the newer model setting file format starts on the first interface module.
		/// </summary>
		public static void SetInitializeModuleAddress(this IndoorSetting self) {
			self.ModuleAddress = 1;
		}
	}
	/// <summary>
	/// TCC link kind, connection and channels of the outdoor units for the settings editor.
	/// </summary>
	public static class OutdoorSettingEditorExtensions {
		/// <summary>
		/// The unit's TCC link kind; the legacy link on a model without T2C link support.
		/// </summary>
		public static TccLinkDecisionType GetTccLinkType(this OutdoorSetting self, Settings settings) {
			return settings.SystemDefault().SupportT2cLink ? self.TccLinkDecisionType : TccLinkDecisionType.Legacy;
		}
		public static bool IsStandardTccLink(this OutdoorSetting self, Settings settings) {
			return self.GetTccLinkType(settings) == TccLinkDecisionType.Standard;
		}
		/// <summary>
		/// Whether the indoor unit sits on this unit's line (server, interface and line address).
		/// </summary>
		public static bool IsConnection(this OutdoorSetting self, IndoorSetting indoor) {
			return indoor != null && self.Server == indoor.Server && self.InterfaceNo == indoor.InterfaceNo && self.LineAddress == indoor.LineAddress;
		}
		/// <summary>
		/// Clears the power meter channel when it points at the pulse channel of detail.
		/// </summary>
		public static void ClearChannel(this OutdoorSetting self, InterfaceDetail detail) {
			if (detail != null && detail.IsPulse && self.PowerMeterChannel == detail.UniqueNo) {
				self.PowerMeterChannel = 0;
			}
		}
		/// <summary>
		/// New demand control settings with the capacity of the unit's model (see
		/// SettingUtility.InitializeDemandControlOutdoorEntity).
		/// </summary>
		public static DemandControlOutdoorSetting InitializeDemandControlOutdoorEntity(this OutdoorSetting self, EquipmentEntity equipment) {
			return SettingUtility.InitializeDemandControlOutdoorEntity(self, equipment);
		}
		/// <summary>
		/// A new unit in the newer model setting file format starts on the first interface module.
		/// </summary>
		public static void SetInitializeModuleAddress(this OutdoorSetting self) {
			self.ModuleAddress = 1;
		}
	}
	/// <summary>
	/// Zone numbers and channels of the digital IO equipment for the settings editor.
	/// </summary>
	public static class DigitalIOEquipmentSettingEditorExtensions {
		public static int GetZoneNameNo(this DigitalIOEquipmentSetting self, ZoneNameItems type) {
			switch (type) {
				case ZoneNameItems.Floor:
					return self.FloorNo;
				case ZoneNameItems.Tenant:
					return self.TenantNo;
				case ZoneNameItems.Area:
					return self.AreaNo;
				default:
					return 0;
			}
		}
		public static void SetZoneNameNo(this DigitalIOEquipmentSetting self, ZoneNameItems type, int no) {
			switch (type) {
				case ZoneNameItems.Floor:
					self.FloorNo = no;
					break;
				case ZoneNameItems.Tenant:
					self.TenantNo = no;
					break;
				case ZoneNameItems.Area:
					self.AreaNo = no;
					break;
			}
		}
		/// <summary>
		/// Clears every channel of the equipment that points at the interface channel of detail
		/// (the power meter for a pulse detail, the digital IO channels for the others).
		/// </summary>
		public static void ClearChannel(this DigitalIOEquipmentSetting self, InterfaceDetail detail) {
			if (detail == null) {
				return;
			}
			var no = detail.UniqueNo;
			if (detail.IsPulse) {
				if (self.PowerMeterChannel == no) self.PowerMeterChannel = 0;
				return;
			}
			if (self.DeviceOperationMonitoringChannel == no) self.DeviceOperationMonitoringChannel = 0;
			if (self.DeviceAlarmMonitoringChannel == no) self.DeviceAlarmMonitoringChannel = 0;
			if (self.DeviceOperationOutputChannel == no) self.DeviceOperationOutputChannel = 0;
			if (self.DeviceProhibitedHandOutputChannel == no) self.DeviceProhibitedHandOutputChannel = 0;
			if (self.DoorLockChannel == no) self.DoorLockChannel = 0;
			if (self.FireAlarmChannel == no) self.FireAlarmChannel = 0;
			if (self.InputStopChannel == no) self.InputStopChannel = 0;
			if (self.InputOperationChannel == no) self.InputOperationChannel = 0;
			if (self.OutputAlarmChannel == no) self.OutputAlarmChannel = 0;
			if (self.OutputOperationChannel == no) self.OutputOperationChannel = 0;
		}
		/// <summary>
		/// A new equipment in the newer model setting file format starts on the first interface module.
		/// </summary>
		public static void SetInitializeModuleAddress(this DigitalIOEquipmentSetting self) {
			self.ModuleAddress = 1;
		}
	}
	/// <summary>
	/// Upload orders for the settings editor.
	/// </summary>
	public static class OrderEntityExtensions {
		/// <summary>
		/// Whether the order names a settings file of the newer format (its sub values hold the
		/// keyword NewSettingFile).
		/// </summary>
		public static bool HasNewSettingFile(this OrderEntity self) {
			return self.SubValue.Exists(v => v.IsKeyword("NewSettingFile"));
		}
	}
	/// <summary>
	/// Readings of the settings' enumerations.
	/// </summary>
	public static class SettingEnumExtensions {
		public static bool IsAllow(this Permissions self) {
			return self == Permissions.Allowed;
		}
		public static bool IsNotAllow(this Permissions self) {
			return self == Permissions.NotAllowed;
		}
		public static bool IsDisplay(this ViewSetting self) {
			return self == ViewSetting.Display;
		}
		public static bool IsFloor(this ZoneNameItems self) {
			return self == ZoneNameItems.Floor;
		}
		public static bool IsTenant(this ZoneNameItems self) {
			return self == ZoneNameItems.Tenant;
		}
		public static bool IsArea(this ZoneNameItems self) {
			return self == ZoneNameItems.Area;
		}
		public static bool IsMonthlyReport(this ZoneNameItems self) {
			return self == ZoneNameItems.MonthlyReportTenant;
		}
		public static bool IsBACnet(this SystemTypes self) {
			return self == SystemTypes.BACnet;
		}
		/// <summary>
		/// True when self lacks at least one bit of flag.
		/// </summary>
		public static bool HasNotFlag(this UnitTypes self, UnitTypes flag) {
			return (self & flag) != flag;
		}
		/// <summary>
		/// The model types that work on the new (T2C) TCC link only: the air-to-water units.
		/// </summary>
		public static bool IsOnlyNewTccLink(this ModelTypes self) {
			return self == ModelTypes.HotWaterModule;
		}
		/// <summary>
		/// See ConstUtility.WithInLineAddressMulti.
		/// </summary>
		public static int WithInLineAddressMulti(this TccLinkDecisionType self, int lineAddress, bool checkT2cLink) {
			return ConstUtility.WithInLineAddressMulti(self, lineAddress, checkT2cLink);
		}
		public static bool IsOutdoor(this UnitCountLimitFactor self) {
			return self == UnitCountLimitFactor.Outdoor;
		}
		public static bool IsIndoor(this UnitCountLimitFactor self) {
			return self == UnitCountLimitFactor.Indoor;
		}
	}
}
