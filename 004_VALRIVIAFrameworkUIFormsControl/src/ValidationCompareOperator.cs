namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 検証コントロールが使用する比較演算子を表します。
	/// </summary>
	public enum ValidationCompareOperator
	{
		/// <summary>等しい</summary>
		Equal,
		/// <summary>等しくない</summary>
		NotEqual,
		/// <summary>より大きい</summary>
		GreaterThan,
		/// <summary>以上</summary>
		GreaterThanEqual,
		/// <summary>より小さい</summary>
		LessThan,
		/// <summary>以下</summary>
		LessThanEqual,
		/// <summary>データ型の検査だけを行う</summary>
		DataTypeCheck
	}
}
