namespace VALRIVIA.Framework.Globalization
{
	/// <summary>
	/// 値を表示用の文字列に整形するフォーマッタを表します。
	/// </summary>
	public interface IFormatter
	{
		/// <summary>
		/// 書式パターンを取得または設定します。
		/// </summary>
		string FormatPattern { get; set; }

		/// <summary>
		/// 値を書式パターンに従って整形します。
		/// </summary>
		/// <param name="value">整形する値（数値、日付、またはそれらを表す文字列）</param>
		/// <returns>整形した文字列</returns>
		string Format(object value);
	}
}
