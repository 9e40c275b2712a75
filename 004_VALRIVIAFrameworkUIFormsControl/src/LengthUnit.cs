namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 最大文字数のカウント方法を表します。
	/// </summary>
	public enum LengthUnit
	{
		/// <summary>文字数で数えます。</summary>
		Char,
		/// <summary>バイト数で数えます。</summary>
		Byte,
		/// <summary><see cref="Byte"/> と同じです。</summary>
		Bytes = Byte
	}
}
