using System;
namespace Midarel.SFC.Extensions {
	public static class Cast {
		/// <summary>
		/// Converts value to T; a number given for an enum type becomes the member of that value.
		/// </summary>
		public static T To<T>(object value) {
			if (typeof(T).IsEnum) {
				return (T)Enum.ToObject(typeof(T), value);
			}
			return (T)Convert.ChangeType(value, typeof(T));
		}
	}
}
