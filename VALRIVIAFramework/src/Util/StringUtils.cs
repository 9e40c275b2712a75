using System;
using System.Text;

namespace VALRIVIA.Framework.Util
{
	/// <summary>
	/// 文字列に関する機能を提供します。
	/// </summary>
	public static class StringUtils
	{
		/// <summary>
		/// 文字列が空白以外の文字を含むかどうかを調べます。
		/// </summary>
		/// <param name="value">調べる文字列</param>
		/// <returns>null、空、空白だけの場合は false。それ以外は true。</returns>
		public static bool HasText(string value)
		{
			return !string.IsNullOrEmpty(value) && value.Trim().Length > 0;
		}

		/// <summary>
		/// 1 から始まる列番号を英字の列名に変換します（1 = "A"、26 = "Z"、27 = "AA"）。
		/// </summary>
		/// <param name="number">列番号（1 以上）</param>
		/// <returns>列名。0 以下の場合は空文字列。</returns>
		public static string ToAlphabet(int number)
		{
			var builder = new StringBuilder();
			while (number > 0)
			{
				int rest = (number - 1) % 26;
				builder.Insert(0, (char)('A' + rest));
				number = (number - 1) / 26;
			}
			return builder.ToString();
		}

		/// <summary>
		/// 使用できない文字が含まれているかを調べます。
		/// </summary>
		/// <param name="exclusionString">使用できない文字の一覧</param>
		/// <param name="value">検査する文字列</param>
		/// <returns>半角スペース、全角スペース、または <paramref name="exclusionString"/> の文字を含む場合は true。</returns>
		public static bool HasExclusionCharacter(string exclusionString, string value)
		{
			if (string.IsNullOrEmpty(value)) return false;

			foreach (char c in value)
			{
				if (c == ' ' || c == '\u3000') return true;
				if (exclusionString != null && exclusionString.IndexOf(c) >= 0) return true;
			}
			return false;
		}

		/// <summary>
		/// 文字列末尾の数字を 1 つ進めます。
		/// </summary>
		/// <remarks>
		/// The trailing digit run keeps its width ("LOT009" gives "LOT010"), grows on overflow
		/// ("LOT999" gives "LOT1000"); a value without trailing digits gets "1" appended ("A" gives
		/// "A1"), and null or an empty value gives "1".
		/// </remarks>
		/// <param name="value">対象の文字列</param>
		/// <returns>インクリメントした文字列</returns>
		public static string IncrementString(string value)
		{
			if (string.IsNullOrEmpty(value)) return "1";

			int start = value.Length;
			while (start > 0 && value[start - 1] >= '0' && value[start - 1] <= '9')
			{
				start--;
			}
			if (start == value.Length) return value + "1";

			// Decimal carry over the digit run, so runs of any length work.
			char[] digits = value.Substring(start).ToCharArray();
			int i = digits.Length - 1;
			while (i >= 0)
			{
				if (digits[i] == '9')
				{
					digits[i] = '0';
					i--;
				}
				else
				{
					digits[i]++;
					break;
				}
			}
			string run = new string(digits);
			if (i < 0) run = "1" + run;
			return value.Substring(0, start) + run;
		}
	}
}
