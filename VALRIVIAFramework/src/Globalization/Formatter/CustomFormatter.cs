using System;
using System.Globalization;

namespace VALRIVIA.Framework.Globalization.Formatter
{
	/// <summary>
	/// 任意の書式パターンで値を表示用の文字列に整形するフォーマッタです。
	/// </summary>
	/// <remarks>
	/// An empty pattern (the default) shows the value as it is. A pattern holding "{0" is a
	/// composite format ("{0} kg"); any other pattern is a format string for the value itself
	/// ("#,##0", "yyyy/MM/dd"). A string value is then read as a number, or else as a date, in the
	/// current culture; a string that is neither is returned unchanged.
	/// </remarks>
	public class CustomFormatter : IFormatter
	{
		private string _formatPattern = string.Empty;

		/// <summary>
		/// 書式パターンを取得または設定します。
		/// </summary>
		public string FormatPattern
		{
			get { return _formatPattern; }
			set { _formatPattern = value; }
		}

		/// <summary>
		/// 値を書式パターンに従って整形します。
		/// </summary>
		/// <param name="value">整形する値</param>
		/// <returns>整形した文字列。null は空文字列。</returns>
		public string Format(object value)
		{
			if (value == null) return string.Empty;
			if (string.IsNullOrEmpty(_formatPattern)) return Convert.ToString(value, CultureInfo.CurrentCulture);
			if (_formatPattern.IndexOf("{0", StringComparison.Ordinal) >= 0)
			{
				return string.Format(CultureInfo.CurrentCulture, _formatPattern, value);
			}

			var text = value as string;
			if (text != null)
			{
				decimal number;
				DateTime date;
				if (decimal.TryParse(text, NumberStyles.Number, CultureInfo.CurrentCulture, out number))
				{
					value = number;
				}
				else if (DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out date))
				{
					value = date;
				}
				else
				{
					return text;
				}
			}

			var formattable = value as IFormattable;
			return formattable != null ? formattable.ToString(_formatPattern, CultureInfo.CurrentCulture) : Convert.ToString(value, CultureInfo.CurrentCulture);
		}
	}
}
