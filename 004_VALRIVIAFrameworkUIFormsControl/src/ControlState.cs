namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="CommandLinkButton"/> の表示状態を表します。
	/// </summary>
	public enum ControlState
	{
		/// <summary>通常</summary>
		Normal,
		/// <summary>マウスポインタが上にある</summary>
		Hover,
		/// <summary>押下中</summary>
		Pushed,
		/// <summary>無効</summary>
		Disabled
	}
}
