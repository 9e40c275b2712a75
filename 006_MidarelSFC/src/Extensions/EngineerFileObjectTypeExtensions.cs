/*
 * Decides which engineer file object types a country offers and maps each type to its default
 * message ID.
 */
namespace Midarel.SFC.Extensions {
	public static class EngineerFileObjectTypeExtensions {
		/// <summary>
		/// Japan takes every type, None included. Any other country takes all but the listed types,
		/// None among them.
		/// </summary>
		public static bool IsAvailable(this EngineerFileObjectType self, CountryTypes country) {
			if (country == CountryTypes.Japan) {
				return true;
			}
			var res = self;
			if(res == EngineerFileObjectType.None ||
				res == EngineerFileObjectType.AlarmCode ||
				res == EngineerFileObjectType.AccumulatorRecordOfRunning ||
				res == EngineerFileObjectType.AccumulatorRecordOfIndoorRequestCapacity ||
				res == EngineerFileObjectType.TrendLogOfRunningTime ||
				res == EngineerFileObjectType.TrendLogOfControlRoomTemperature ||
				res == EngineerFileObjectType.TrendLogOfAccumulateRunningTime ||
				res == EngineerFileObjectType.TrendLogOfIndoorRequestCapacity ||
				res == EngineerFileObjectType.TrendLogOfControlTemperature ||
				res == EngineerFileObjectType.OutdoorReduceNoiseAtNightTime ||
				res == EngineerFileObjectType.FireAlarmStatus ||
				res == EngineerFileObjectType.ReturnFireAlarm ||
				res == EngineerFileObjectType.PowerOutageStatus ||
				res == EngineerFileObjectType.ReturnPowerOutage ||
				res == EngineerFileObjectType.LoadPowerOutageStatus ||
				res == EngineerFileObjectType.SecutiryStatus ||
				res == EngineerFileObjectType.Schedule ||
				res == EngineerFileObjectType.Calendar ||
				res == EngineerFileObjectType.CommunicationErrorIndoorUnit ||
				res == EngineerFileObjectType.CommunicationErrorOutdoorUnit ||
				res == EngineerFileObjectType.CommunicationErrorDioUnit
			) {
				return false;
			}
			return true;
		}
		/// <summary>
		/// The ID is 2500 plus the type's numeric value, so a member of value 3 maps to 2503. The
		/// cast does not check that such a MessageID member exists.
		/// </summary>
		public static MessageID DefaultID(this EngineerFileObjectType self) {
			return (MessageID)(2500 + (int)self);
		}
	}
}
