/*
 * Turns the flags of a control mode entity into slot counts and per-slot text indexes for four
 * groups: operation mode, air capacity, ventilation mode and ventilation capacity. Each
 * StatusCount method returns the slot number of the highest-placed set flag in its group, or 0
 * when no flag is set or the entity is null. Each TextIndex method checks a slot number against
 * that count. It answers 0 past the count, 2 for a set flag and 1 for a clear one.
 */
using Midarel.Entity;
namespace Midarel.SFC.Extensions {
	public static class ControlModeEntityExtensions {
		/// <summary>
		/// Slots are Heat 1, Cool 2, Fan 3, Dry 4 and Auto 5, so with Heat and Fan set the count is
		/// 3.
		/// </summary>
		public static int ModeStatusCount(this ControlModeEntity self) {
			if (self == null) {
				return 0;
			}
			if (!self.ModeAuto) {
				if (!self.ModeDry) {
					if (!self.ModeFan) {
						if (!self.ModeCool) {
							if (!self.ModeHeat) {
								return 0;
							}
							return 1;
						} else {
							return 2;
						}
					} else {
						return 3;
					}
				} else {
					return 4;
				}
			} else {
				return 5;
			}
		}
		public static bool HasMode(this ControlModeEntity self) {
			return self.ModeStatusCount() > 0;
		}
		/// <summary>
		/// With Heat and Fan set, no 2 gives 1 because Cool is clear, no 3 gives 2 and no 4 gives
		/// 0. A slot number at or below the count but outside 1 to 5, such as 0, gives 1.
		/// </summary>
		public static int ModeTextIndex(this ControlModeEntity self, int no) {
			if (self == null) {
				return 0;
			}
			if (self.ModeStatusCount() < no) {
				return 0;
			}
			switch (no) {
				case 5:
					return ((!self.ModeAuto) ? 1 : 2);
				case 4:
					return ((!self.ModeDry) ? 1 : 2);
				case 3:
					return ((!self.ModeFan) ? 1 : 2);
				case 2:
					return ((!self.ModeCool) ? 1 : 2);
				case 1:
					return ((!self.ModeHeat) ? 1 : 2);
				default:
					return 1;
			}
		}
		/// <summary>
		/// Slots are Auto 2, HH 3, H 4, L 5, HP 7 and LP 8. Slots 1 and 6 have no flag, so their
		/// text index is 1 whenever the count reaches them.
		/// </summary>
		public static int AirCapacityStatusCount(this ControlModeEntity self) {
			if (self == null) {
				return 0;
			}
			if (!self.AirCapacityLP) {
				if (!self.AirCapacityHP) {
					if (!self.AirCapacityL) {
						if (!self.AirCapacityH) {
							if (!self.AirCapacityHH) {
								if (!self.AirCapacityAuto) {
									return 0;
								}
								return 2;
							}
							return 3;
						}
						return 4;
					}
					return 5;
				}
				return 7;
			}
			return 8;
		}
		public static int AirCapacityTextIndex(this ControlModeEntity self, int no) {
			if (self == null) {
				return 0;
			}
			if (self.AirCapacityStatusCount() < no) {
				return 0;
			}
			switch (no) {
				case 8:
					return ((!self.AirCapacityLP) ? 1 : 2);
				case 7:
					return ((!self.AirCapacityHP) ? 1 : 2);
				case 5:
					return ((!self.AirCapacityL) ? 1 : 2);
				case 4:
					return ((!self.AirCapacityH) ? 1 : 2);
				case 3:
					return ((!self.AirCapacityHH) ? 1 : 2);
				case 2:
					return ((!self.AirCapacityAuto) ? 1 : 2);
				default:
					return 1;
			}
		}
		/// <summary>
		/// With isMonitor false the Night and 24H flags are skipped, so the count tops out at 3
		/// (Auto). VentilationModeTextIndex always counts with those flags included.
		/// </summary>
		public static int VentilationModeStatusCount(this ControlModeEntity self, bool isMonitor = true) {
			if (self == null) {
				return 0;
			}
			if (!(isMonitor && self.VentilationModeNight)) {
				if (!(isMonitor && self.VentilationMode24H)) {
					if (!self.VentilationModeAuto) {
						if (!self.VentilationModeHeat) {
							if (!self.VentilationModeNormal) {
								return 0;
							}
							return 1;
						} else {
							return 2;
						}
					} else {
						return 3;
					}
				} else {
					return 4;
				}
			} else {
				return 5;
			}
		}
		public static int VentilationModeTextIndex(this ControlModeEntity self, int no) {
			if (self == null) {
				return 0;
			}
			if (self.VentilationModeStatusCount(true) < no) {
				return 0;
			}
			switch (no) {
				case 5:
					return ((!self.VentilationModeNight) ? 1 : 2);
				case 4:
					return ((!self.VentilationMode24H) ? 1 : 2);
				case 3:
					return ((!self.VentilationModeAuto) ? 1 : 2);
				case 2:
					return ((!self.VentilationModeHeat) ? 1 : 2);
				case 1:
					return ((!self.VentilationModeNormal) ? 1 : 2);
				default:
					return 1;
			}
		}
		/// <summary>
		/// Slots are H 1, L 2 and U 3.
		/// </summary>
		public static int VentilationCapacityStatusCount(this ControlModeEntity self) {
			if (self == null) {
				return 0;
			}
			if (!self.VentilationCapacityU) {
				if (!self.VentilationCapacityL) {
					if (!self.VentilationCapacityH) {
						return 0;
					}
					return 1;
				}
				return 2;
			}
			return 3;
		}
		public static int VentilationCapacityTextIndex(this ControlModeEntity self, int no) {
			if (self == null) {
				return 0;
			}
			if (self.VentilationCapacityStatusCount() < no) {
				return 0;
			}
			switch (no) {
				case 3:
					return ((!self.VentilationCapacityU) ? 1 : 2);
				case 2:
					return ((!self.VentilationCapacityL) ? 1 : 2);
				case 1:
					return ((!self.VentilationCapacityH) ? 1 : 2);
				default:
					return 1;
			}
		}
	}
}
