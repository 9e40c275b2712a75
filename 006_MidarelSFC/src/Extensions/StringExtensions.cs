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
		public static bool IsKeyword(this string self, params string[] keys) {
			return self != null && keys != null && keys.Any(x => self.IsKeyword(x));
		}
		public static bool IsKeywords(this string self, params string[] keys) {
			return self.IsKeyword(keys);
		}
		public static bool IsKeyStart(this string self, string key) {
			return self.IsStartWith(key);
		}
		public static bool IsKeyEnd(this string self, string key) {
			return self != null && self.EndsWith(key, StringComparison.OrdinalIgnoreCase);
		}
		/// <summary>
		/// True when key occurs anywhere in self, without regard to case.
		/// </summary>
		public static bool HasKeyIndexOf(this string self, string key) {
			return self != null && key != null && self.IndexOf(key, StringComparison.OrdinalIgnoreCase) >= 0;
		}
		/// <summary>
		/// With ignoreWhiteSpace (the default) a text of blanks counts as empty.
		/// </summary>
		public static bool IsNotEmpty(this string self, bool ignoreWhiteSpace = true) {
			return ignoreWhiteSpace ? !string.IsNullOrWhiteSpace(self) : !string.IsNullOrEmpty(self);
		}
		public static bool IsNumericLastChar(this string self) {
			return !string.IsNullOrEmpty(self) && char.IsDigit(self[self.Length - 1]);
		}
		/// <summary>
		/// The text with its trailing number raised by one (see Midarel.Common.Util.StringUtils.IncrementString).
		/// </summary>
		public static string IncrementString(this string self) {
			return Midarel.Common.Util.StringUtils.IncrementString(self);
		}
		/// <summary>
		/// Length in UTF-8 bytes, the measure <see cref="AdjustMaxByte"/> cuts to; null counts 0.
		/// </summary>
		public static int ByteLength(this string self) {
			return self == null ? 0 : Encoding.UTF8.GetByteCount(self);
		}
		/// <summary>
		/// self is the system's exclusion string; see Midarel.SFC.Utility.StringUtility.HasExclusionCharacter.
		/// </summary>
		public static bool HasExclusionCharacter(this string self, string value, SystemTypes system) {
			return Midarel.SFC.Utility.StringUtility.HasExclusionCharacter(self, value, system);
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
