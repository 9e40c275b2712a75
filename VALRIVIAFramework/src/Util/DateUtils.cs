/*
 * Recognizes and reads dates written as three numbers joined by one repeated separator, and
 * reformats dates through the current culture. IsInStandardDateFormat and ToDateTime share
 * StandardDatePattern. GetDateElementOrder derives an order string from the short date pattern,
 * and ToDateTime takes such a string to map the three numbers to year, month and day.
 */
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// 日付に関する機能を提供します。
	/// </summary>
	public static class DateUtils
	{
		/// <summary>
		/// 数字 3 つを同じ区切り文字（"-"、"/"、"." または ". "）で区切った日付の形式です。
		/// </summary>
		private const string StandardDatePattern = @"^\s*(\d+)([-/]|\. ?)(\d+)\2(\d+)\s*$";

		/// <summary>
		/// 日付が数字と区切り文字だけの標準形式で書かれているかどうかを調べます。
		/// </summary>
		/// <param name="date">調べる文字列</param>
		/// <returns>標準形式の場合は true。</returns>
		public static bool IsInStandardDateFormat(string date)
		{
			return date != null && Regex.IsMatch(date, StandardDatePattern);
		}

		/// <summary>
		/// 現在のカルチャで解釈できる日付の文字列を、短い日付形式に書き換えます。
		/// </summary>
		/// <param name="text">日付の文字列（月名や時刻を含んでもよい）</param>
		/// <returns>短い日付形式の文字列。解釈できない場合は <paramref name="text"/> をそのまま返します。</returns>
		public static string ToShortDateString(string text)
		{
			DateTime date;
			if (text != null && DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out date))
			{
				return date.ToShortDateString();
			}
			return text;
		}

		/// <summary>
		/// 現在のカルチャの短い日付形式における年月日の順序を取得します。
		/// </summary>
		/// <returns>"ymd"、"mdy" または "dmy"</returns>
		public static string GetDateElementOrder()
		{
			string pattern = DateTimeFormatInfo.CurrentInfo.ShortDatePattern;
			int year = pattern.IndexOf('y');
			int month = pattern.IndexOf('M');
			int day = pattern.IndexOf('d');

			// The first position of each letter decides: "M/d/yyyy" gives y=4, M=0, d=2, so mdy;
			// "dd.MM.yyyy" gives y=6, M=3, d=0 and falls through to dmy.
			if (year >= 0 && year < month)
			{
				return "ymd";
			}
			if (month >= 0 && month < day)
			{
				return "mdy";
			}
			return "dmy";
		}

		/// <summary>
		/// 標準形式の日付の文字列を、指定した年月日の順序で解釈します。
		/// </summary>
		/// <param name="text">日付の文字列</param>
		/// <param name="order">年月日の順序（"ymd"、"mdy"、"dmy"）</param>
		/// <returns>日付。解釈できない場合は null。</returns>
		public static object ToDateTime(string text, string order)
		{
			if (text == null || order == null || order.Length != 3) return null;

			Match match = Regex.Match(text, StandardDatePattern);
			if (!match.Success) return null;

			string[] parts = { match.Groups[1].Value, match.Groups[3].Value, match.Groups[4].Value };
			int year = -1;
			int month = -1;
			int day = -1;
			string yearText = null;
			for (int i = 0; i < 3; i++)
			{
				int number;
				if (!int.TryParse(parts[i], NumberStyles.None, CultureInfo.InvariantCulture, out number)) return null;
				switch (char.ToLowerInvariant(order[i]))
				{
					case 'y': year = number; yearText = parts[i]; break;
					case 'm': month = number; break;
					case 'd': day = number; break;
					default: return null;
				}
			}
			// An order such as "yyd" never sets the month, which stays -1, so the date is
			// rejected.
			if (year < 0 || month < 0 || day < 0) return null;

			// A one- or two-digit year takes its century from the calendar's two-digit-year rule.
			if (yearText.Length <= 2)
			{
				year = CultureInfo.CurrentCulture.Calendar.ToFourDigitYear(year);
			}
			// These bounds come first because DateTime.DaysInMonth throws for a year or month
			// outside them.
			if (year < 1 || year > 9999 || month < 1 || month > 12) return null;
			// With order "ymd", "2023/2/30" reaches here with day 30, above February's 28, and
			// gives null.
			if (day < 1 || day > DateTime.DaysInMonth(year, month)) return null;

			return new DateTime(year, month, day);
		}
	}
}
