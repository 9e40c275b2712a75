/*
 * Tells whether a country type is Japan, Other or NorthAmerica, each by a plain equality test.
 */
namespace Midarel.SFC.Extensions {
	public static class CountryTypesExtensions {
		public static bool IsJapan(this CountryTypes self) {
			return self == CountryTypes.Japan;
		}
		public static bool IsOther(this CountryTypes self) {
			return self == CountryTypes.Other;
		}
		public static bool IsNorthAmerica(this CountryTypes self) {
			return self == CountryTypes.NorthAmerica;
		}
	}
}
