/*
 * Heat exchanger means generic and of the heat-exchange model type.
 */
using Midarel.Entity;
namespace Midarel.SFC.Extensions {
	public static class IndoorSettingExtensions {
		public static bool IsHeatExchanger(this IndoorSetting self) {
			return self.IsGeneric && self.ModelType == ModelTypes.HeatExchange;
		}
	}
}
