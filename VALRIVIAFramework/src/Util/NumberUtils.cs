using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// 数値に関する機能を提供します。
	/// </summary>
	public static class NumberUtils
	{
		/// <summary>
		/// 文字列が数値として解釈できるかどうかを調べます。
		/// </summary>
		/// <param name="value">調べる文字列</param>
		/// <returns>現在のカルチャで数値（符号、小数点、桁区切り、指数を含む）として解釈できる場合は true。</returns>
		public static bool IsNumeric(string value)
		{
			if (value == null) return false;
			double result;
			return double.TryParse(value, NumberStyles.Float | NumberStyles.AllowThousands, CultureInfo.CurrentCulture, out result);
		}

		/// <summary>
		/// 整数を 2 進数の文字列に変換します。
		/// </summary>
		/// <param name="value">変換する整数</param>
		/// <returns>先頭に 0 の付かない 2 進数の文字列（負数は 32 桁の 2 の補数）</returns>
		public static string IntegerToBinString(int value)
		{
			return Convert.ToString(value, 2);
		}

		/// <summary>
		/// 16 進数の文字列を整数に変換します。
		/// </summary>
		/// <param name="value">16 進数の文字列（"0x" 接頭辞可）</param>
		/// <returns>変換した整数</returns>
		public static int HexStringToInteger(string value)
		{
			return Convert.ToInt32(value.Trim(), 16);
		}

		/// <summary>
		/// 文字列が 16 進数かどうかを調べます。
		/// </summary>
		/// <param name="value">調べる文字列</param>
		/// <returns>"0x" 接頭辞の後に 1 桁以上の 16 進数字だけが続く場合は true。</returns>
		public static bool IsHexString(string value)
		{
			if (value == null) return false;
			return Regex.IsMatch(value.Trim(), @"^(0[xX])?[0-9A-Fa-f]+$");
		}

		/// <summary>
		/// 指定した書式の数値文字列を、インバリアント カルチャの数値文字列に変換します。
		/// </summary>
		/// <param name="text">変換する文字列（符号、整数部、小数点と小数部。桁区切りは不可）</param>
		/// <param name="info">小数点を決める書式情報</param>
		/// <returns>インバリアント カルチャの数値文字列。数値でない場合は null。</returns>
		public static string ToDoubleString(string text, NumberFormatInfo info)
		{
			if (text == null) return null;

			string pattern = @"^\s*([-\+])?(\d*)(?:" + Regex.Escape(info.NumberDecimalSeparator) + @"(\d+))?\s*$";
			Match match = Regex.Match(text, pattern);
			if (!match.Success) return null;

			// An integer part, a fraction part or both must be present.
			string integerPart = match.Groups[2].Value;
			string fractionPart = match.Groups[3].Value;
			if (integerPart.Length == 0 && fractionPart.Length == 0) return null;

			string result = match.Groups[1].Value + (integerPart.Length == 0 ? "0" : integerPart);
			if (fractionPart.Length > 0)
			{
				result += "." + fractionPart;
			}
			return result;
		}

		/// <summary>
		/// 指定した桁で切り捨てます（0 方向）。
		/// </summary>
		/// <param name="value">値</param>
		/// <param name="digits">残す小数部の桁数</param>
		/// <returns>切り捨てた値</returns>
		public static double RoundDown(double value, int digits)
		{
			// Decimal arithmetic, so 0.29 with 2 digits stays 0.29 and does not become 0.28.
			decimal scale = Pow10(digits);
			return (double)(decimal.Truncate((decimal)value * scale) / scale);
		}

		/// <summary>
		/// JIS Z 8401 の規則（偶数丸め）で指定した桁に丸めます。
		/// </summary>
		/// <param name="value">値</param>
		/// <param name="digits">残す小数部の桁数</param>
		/// <returns>丸めた値（2.5 → 2、3.5 → 4）</returns>
		public static double RoundJis(double value, int digits)
		{
			return (double)Math.Round((decimal)value, digits, MidpointRounding.ToEven);
		}

		private static decimal Pow10(int digits)
		{
			decimal scale = 1m;
			for (int i = 0; i < digits; i++)
			{
				scale *= 10m;
			}
			return scale;
		}
	}
}
