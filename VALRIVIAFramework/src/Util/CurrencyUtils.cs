using System.Globalization;
using System.Text.RegularExpressions;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// 通貨に関する機能を提供します。
	/// </summary>
	public static class CurrencyUtils
	{
		/// <summary>
		/// 指定した書式の通貨文字列を、インバリアント カルチャの数値文字列に変換します。
		/// </summary>
		/// <param name="text">変換する文字列（符号、桁区切り付きの整数部、通貨の小数桁数以内の小数部。通貨記号は不可）</param>
		/// <param name="info">桁区切りと小数点と小数桁数を決める書式情報</param>
		/// <returns>インバリアント カルチャの数値文字列。通貨として解釈できない場合は null。</returns>
		public static string ToCurrencyString(string text, NumberFormatInfo info)
		{
			if (text == null) return null;

			string group = info.CurrencyGroupSeparator;
			// A no-break space group separator also accepts a plain space, as users type one.
			if (group == "\u00A0") group = " ";
			string groupPattern = group == " " ? @"[ \u00A0]" : Regex.Escape(group);
			string fraction = info.CurrencyDecimalDigits > 0
				? @"(?:" + Regex.Escape(info.CurrencyDecimalSeparator) + @"(\d{0," + info.CurrencyDecimalDigits + @"}))?"
				: @"()";
			string pattern = @"^\s*([-\+])?((\d+" + groupPattern + @")*\d+)" + fraction + @"\s*$";

			Match match = Regex.Match(text, pattern);
			if (!match.Success) return null;

			string integerPart = Regex.Replace(match.Groups[2].Value, groupPattern, string.Empty);
			string result = match.Groups[1].Value + integerPart;
			if (match.Groups[4].Value.Length > 0)
			{
				result += "." + match.Groups[4].Value;
			}
			return result;
		}
	}
}
