namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 検証コントロールが値を比較するときのデータ型を表します。
	/// </summary>
	public enum ValidationDataType
	{
		/// <summary>文字列型</summary>
		String,
		/// <summary>32 ビット符号付き整数型</summary>
		Integer,
		/// <summary>倍精度浮動小数点型</summary>
		Double,
		/// <summary>日付型</summary>
		Date,
		/// <summary>通貨型</summary>
		Currency
	}
}
