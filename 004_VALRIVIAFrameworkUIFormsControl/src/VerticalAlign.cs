namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 垂直方向の配置を表します。
	/// </summary>
	public enum VerticalAlign
	{
		/// <summary>上端</summary>
		Top,
		/// <summary>中央</summary>
		Middle,
		/// <summary>下端</summary>
		Bottom
	}
}
