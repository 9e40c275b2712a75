namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="GraphicalButton"/> の表示状態を表します。
	/// </summary>
	public enum ButtonState
	{
		/// <summary>通常</summary>
		Normal,
		/// <summary>フォーカスあり</summary>
		Focus,
		/// <summary>マウスポインタが上にある</summary>
		Enter,
		/// <summary>押下中</summary>
		Down,
		/// <summary>無効</summary>
		Disable
	}
}
