using System.Globalization;

namespace VALRIVIA.Framework.Globalization.Formatter
{
	/// <summary>
	/// 通貨を表示用の文字列に整形するフォーマッタです。
	/// </summary>
	/// <remarks>
	/// The default pattern "C" gives the currency amount in the current culture, for example
	/// "\1,235" in ja-JP. A string value is read in the current culture first (currency symbol
	/// allowed); a string that cannot be read is returned unchanged.
	/// </remarks>
	public class CurrencyFormatter : IFormatter
	{
		private string _formatPattern = "C";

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
			return FormatHelper.FormatNumber(value, _formatPattern, NumberStyles.Currency);
		}
	}
}
