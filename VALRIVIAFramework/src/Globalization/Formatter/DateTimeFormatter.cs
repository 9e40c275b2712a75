namespace VALRIVIA.Framework.Globalization.Formatter
{
	/// <summary>
	/// 日付と時刻を表示用の文字列に整形するフォーマッタです。
	/// </summary>
	/// <remarks>
	/// The default pattern "d" gives the short date of the current culture. A string value is
	/// read in the current culture first; a string that cannot be read is returned unchanged.
	/// </remarks>
	public class DateTimeFormatter : IFormatter
	{
		private string _formatPattern = "d";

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
			return FormatHelper.FormatDateTime(value, _formatPattern);
		}
	}
}
