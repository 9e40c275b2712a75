namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 水平方向の配置を表します。
	/// </summary>
	public enum HorizontalAlign
	{
		/// <summary>左端</summary>
		Left,
		/// <summary>中央</summary>
		Center,
		/// <summary>右端</summary>
		Right
	}
}
