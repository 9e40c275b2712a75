using System.Linq;
using Midarel.SFC.Entity;
using Midarel.SFC.Manager;
using Midarel.SFC.Models;
namespace Midarel.SFC.Extensions {
	/// <summary>
	/// What the engineer-file grids (Grids/*) ask of the engineer project: the object kinds the
	/// destination and the model offer, the object that depends on another, and copies of the other
	/// settings.
	/// </summary>
	public static class EngineerGridsExtensions {
		private static CountryTypes? currentCountry;
		/// <summary>
		/// The destination of the correspondence model list, read once (as the engineer sheets read it).
		/// </summary>
		private static CountryTypes CurrentCountry {
			get {
				if (!currentCountry.HasValue) {
					currentCountry = new CorrespondenceModelManager().Read().CountryType;
				}
				return currentCountry.Value;
			}
		}
		/// <summary>
		/// Whether the object kind is offered at the current destination.
		/// </summary>
		public static bool IsAvailable(this EngineerFileObjectType self) {
			return self.IsAvailable(CurrentCountry);
		}
		public static bool IsAvailable(this EngineerFileObjectStatusType self) {
			return self.IsAvailable(CurrentCountry);
		}
		/// <summary>
		/// Whether the model offers the object kind: the ventilation objects need the ventilation
		/// operation, mode or air volume control objects of the model; without model defaults every
		/// kind is offered.
		/// </summary>
		public static bool IsEnable(this EngineerFileObjectType self, SystemModelDefault systemDefault) {
			if (systemDefault == null) {
				return true;
			}
			switch (self) {
				case EngineerFileObjectType.VentilationOnOffStatusMonitor:
				case EngineerFileObjectType.VentilationOnOffStatusControl:
					return systemDefault.AllowControlObjectVentilationOperation;
				case EngineerFileObjectType.VentilationModeMonitor:
				case EngineerFileObjectType.VentilationModeControl:
					return systemDefault.AllowControlObjectVentilationMode;
				case EngineerFileObjectType.VentilationAirVolumeMonitor:
				case EngineerFileObjectType.VentilationAirVolumeControl:
					return systemDefault.AllowControlObjectVentilationCapacity;
				default:
					return true;
			}
		}
		public static bool IsEnable(this EngineerFileObjectStatusType self, SystemModelDefault systemDefault) {
			if (systemDefault == null) {
				return true;
			}
			switch (self) {
				case EngineerFileObjectStatusType.VentilationStatus:
					return systemDefault.AllowControlObjectVentilationOperation;
				case EngineerFileObjectStatusType.VentilationMode:
					return systemDefault.AllowControlObjectVentilationMode;
				case EngineerFileObjectStatusType.VentilationFan:
					return systemDefault.AllowControlObjectVentilationCapacity;
				default:
					return true;
			}
		}
		/// <summary>
		/// The object that can be used only while this one is: the control object of a monitor
		/// object; None for the others.
		/// </summary>
		public static EngineerFileObjectType GetEnabledLinkType(this EngineerFileObjectType self) {
			switch (self) {
				case EngineerFileObjectType.OperationStatusMonitor:
					return EngineerFileObjectType.OperationStatusControl;
				case EngineerFileObjectType.OperationModeMonitor:
					return EngineerFileObjectType.OperationModeControl;
				case EngineerFileObjectType.SetTemperatureMonitor:
					return EngineerFileObjectType.SetTemperatureControl;
				case EngineerFileObjectType.FanSpeedMonitor:
					return EngineerFileObjectType.FanSpeedControl;
				case EngineerFileObjectType.LouverMonitor:
					return EngineerFileObjectType.LouverControl;
				case EngineerFileObjectType.PermitProhibitOfLocalMonitor:
					return EngineerFileObjectType.PermitProhibitOfLocalControl;
				case EngineerFileObjectType.FilterSignStatus:
					return EngineerFileObjectType.FilterSignReset;
				case EngineerFileObjectType.VentilationOnOffStatusMonitor:
					return EngineerFileObjectType.VentilationOnOffStatusControl;
				case EngineerFileObjectType.VentilationModeMonitor:
					return EngineerFileObjectType.VentilationModeControl;
				case EngineerFileObjectType.VentilationAirVolumeMonitor:
					return EngineerFileObjectType.VentilationAirVolumeControl;
				default:
					return EngineerFileObjectType.None;
			}
		}
		/// <summary>
		/// Copies every property of source into self.
		/// </summary>
		public static void SetCopy(this EngineerFileOtherModel self, EngineerFileOtherModel source) {
			typeof(EngineerFileOtherModel).GetProperties()
				.Where(p => p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0)
				.Iterate(p => p.SetValue(self, p.GetValue(source)));
		}
	}
}
