using System.Globalization;

namespace VALRIVIA.Framework.Globalization.Formatter
{
	/// <summary>
	/// 数値を表示用の文字列に整形するフォーマッタです。
	/// </summary>
	/// <remarks>
	/// The default pattern "#,##0.###" gives the number with group separators and up to three
	/// decimals, for example 1234.5 as "1,234.5". A string value is read in the current culture
	/// first; a string that cannot be read is returned unchanged.
	/// </remarks>
	public class NumericFormatter : IFormatter
	{
		private string _formatPattern = "#,##0.###";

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
		/// <returns>整形した文字列</returns>
		public string Format(object value)
		{
			return FormatHelper.FormatNumber(value, _formatPattern, NumberStyles.Number);
		}
	}
}
