/*
 * Holds per-status rules for engineer file objects: whether a status is offered in a country, how
 * many message slots it takes, and the default message ID of each slot. DefaultID lays the
 * statuses end to end from ID2600 by their StatusLength values. A status's first ID therefore
 * follows from the lengths of every status with a smaller enum value.
 */
using System;
using System.Linq;
namespace Midarel.SFC.Extensions {
	public static class EngineerFileObjectStatusTypeExtensions {
		/// <summary>
		/// AlarmCode is refused everywhere. Japan takes every other status, and other countries
		/// take all but the listed ones.
		/// </summary>
		public static bool IsAvailable(this EngineerFileObjectStatusType self, CountryTypes country) {
			if (self == EngineerFileObjectStatusType.AlarmCode) {
				return false;
			}
			if (country == CountryTypes.Japan) {
				return true;
			}
			var res = self;
			if(res == EngineerFileObjectStatusType.None ||
				res == EngineerFileObjectStatusType.AlarmCode ||
				res == EngineerFileObjectStatusType.OutdoorReduceNoiseAtNightTime ||
				res == EngineerFileObjectStatusType.FireAlarmStatus ||
				res == EngineerFileObjectStatusType.FireRestoration ||
				res == EngineerFileObjectStatusType.PowerFailureStatus ||
				res == EngineerFileObjectStatusType.PowerRestoration ||
				res == EngineerFileObjectStatusType.PowerGeneration ||
				res == EngineerFileObjectStatusType.SecurityStatus ||
				res == EngineerFileObjectStatusType.CommunicationError
			) {
				return false;
			}
			return true;
		}
		/// <summary>
		/// Statuses not listed take no slots and return 0, which also gives them no room in
		/// DefaultID.
		/// </summary>
		public static int StatusLength(this EngineerFileObjectStatusType self) {
			var res = self;
			if(res == EngineerFileObjectStatusType.AlarmCode) {
				return 1;
			} else {
				if(res == EngineerFileObjectStatusType.Alarm ||
					res == EngineerFileObjectStatusType.OperationStatus ||
					res == EngineerFileObjectStatusType.FilterSign ||
					res == EngineerFileObjectStatusType.FilterSignReset ||
					res == EngineerFileObjectStatusType.VentilationStatus ||
					res == EngineerFileObjectStatusType.OutdoorReduceNoiseAtNightTime ||
					res == EngineerFileObjectStatusType.FireRestoration ||
					res == EngineerFileObjectStatusType.PowerRestoration ||
					res == EngineerFileObjectStatusType.CommunicationError
				) {
					return 2;
				} else {
					if(res == EngineerFileObjectStatusType.PowerGeneration ||
						res == EngineerFileObjectStatusType.SecurityStatus
					) {
						return 2;
					} else {
						if(res == EngineerFileObjectStatusType.VentilationFan ||
							res == EngineerFileObjectStatusType.FireAlarmStatus ||
							res == EngineerFileObjectStatusType.PowerFailureStatus
						) {
							return 3;
						} else {
							if(res == EngineerFileObjectStatusType.OperationMode ||
								res == EngineerFileObjectStatusType.VentilationMode
							) {
								return 5;
							} else {
								if(res == EngineerFileObjectStatusType.Louver) {
									return 7;
								} else {
									if(res == EngineerFileObjectStatusType.FanSpeed ||
										res == EngineerFileObjectStatusType.PermitProhibitSetting
									) {
										return 8;
									}
								}
							}
						}
					}
				}
			}
			return 0;
		}
		/// <summary>
		/// Sums StatusLength over every enum member below self on each call. If those lengths sum
		/// to 3, no 1 gives the MessageID of value ID2600 + 4. The value of no is not compared with
		/// self's own length.
		/// </summary>
		public static MessageID DefaultID(this EngineerFileObjectStatusType self, int no) {
			var id = MessageID.ID2600;
			var len = Enum.GetValues(typeof(EngineerFileObjectStatusType)).Cast<EngineerFileObjectStatusType>().Where(e => e < self).Sum(e => e.StatusLength());
			return Cast.To<MessageID>((int)id + len + no);
		}
	}
}
