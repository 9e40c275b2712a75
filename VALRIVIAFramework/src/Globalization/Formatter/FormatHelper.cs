/*
 * Formats numbers and dates for display in the current culture, for the numeric, currency and date
 * formatters. Both methods follow the same path: null or blank text gives an empty string, other
 * text is parsed and replaced by the parsed value, and the value is then formatted with the
 * pattern.
 */
using System;
using System.Globalization;

namespace VALRIVIA.Framework.Globalization.Formatter
{
	/// <summary>
	/// フォーマッタに共通の処理です。
	/// </summary>
	internal static class FormatHelper
	{
		/// <summary>
		/// 数値または数値を表す文字列を書式パターンで整形します。
		/// </summary>
		/// <param name="value">値</param>
		/// <param name="pattern">数値の書式パターン</param>
		/// <param name="styles">文字列を数値として読むときの形式</param>
		/// <returns>整形した文字列。null と空白だけの文字列は空文字列、数値として読めない文字列はそのまま。</returns>
		internal static string FormatNumber(object value, string pattern, NumberStyles styles)
		{
			if (value == null) return string.Empty;

			var text = value as string;
			if (text != null)
			{
				if (text.Trim().Length == 0) return string.Empty;
				decimal number;
				// The styles decide what text is read: Currency accepts a currency symbol, Number
				// does not. Unreadable text comes back untrimmed, exactly as given.
				if (!decimal.TryParse(text, styles, CultureInfo.CurrentCulture, out number)) return text;
				value = number;
			}

			// A value that is not IFormattable ignores the pattern and uses its plain culture
			// string.
			var formattable = value as IFormattable;
			return formattable != null ? formattable.ToString(pattern, CultureInfo.CurrentCulture) : Convert.ToString(value, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// 日付または日付を表す文字列を書式パターンで整形します。
		/// </summary>
		/// <param name="value">値</param>
		/// <param name="pattern">日付の書式パターン</param>
		/// <returns>整形した文字列。null と空白だけの文字列は空文字列、日付として読めない文字列はそのまま。</returns>
		internal static string FormatDateTime(object value, string pattern)
		{
			if (value == null) return string.Empty;

			var text = value as string;
			if (text != null)
			{
				if (text.Trim().Length == 0) return string.Empty;
				DateTime date;
				// AllowWhiteSpaces accepts padding around the date. Text that fails to parse is
				// returned as it was.
				if (!DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out date)) return text;
				value = date;
			}

			var formattable = value as IFormattable;
			return formattable != null ? formattable.ToString(pattern, CultureInfo.CurrentCulture) : Convert.ToString(value, CultureInfo.CurrentCulture);
		}
	}
}
