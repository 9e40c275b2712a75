using System;
using System.Linq;
using System.Text;
namespace Midarel.SFC.Extensions {
	public static class StringExtensions {
		public static bool HasExclusionChar(this string self, char[] exclusionChars, out char exclusionChar) {
			var index = self.IndexOfAny(exclusionChars);
			var has = index > -1;
			// Gives '\0' when no excluded char is present.
			exclusionChar = has ? self[index] : '\0';

			return has;
		}
		public static string AdjustMaxByte(this string self, int maxByte) {
			var str = self;
			var size = Encoding.UTF8.GetByteCount(str);
			// Drops one char at a time until the UTF-8 length fits, so a multibyte char is never
			// cut in half; maxByte 0 or less yields an empty string.
			while (maxByte < size) {
				str = str.Substring(0, str.Length - 1);
				size = Encoding.UTF8.GetByteCount(str);
			}

			return str;
		}
		public static bool HasKeyword(this string[] self, string key, int index) {
			// Out-of-range index or a null array gives false instead of throwing.
			return self != null && self.Length > index && self[index].IsKeyword(key);
		}
		public static bool HasKeyword(this string[] self, string key) {
			return self != null && self.Any(x => x.IsKeyword(key));
		}
		public static bool IsKeyword(this string self, string key) {
			return self != null && self.Equals(key, StringComparison.OrdinalIgnoreCase);
		}
		public static bool IsStartWith(this string self, string key) {
			return self != null && self.StartsWith(key, StringComparison.OrdinalIgnoreCase);
		}
		/// <summary>
		/// The enum member whose name matches self without regard to case; with no match,
		/// default(T) when throwException is false.
		/// </summary>
		public static T GetMatchEnum<T>(this string self, bool throwException = true) where T : struct {
			return Midarel.SFC.Utility.StringUtility.GetMatchEnum<T>(self, throwException);
		}
	}
}
