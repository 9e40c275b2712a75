namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="NetworkBox"/> 内でカーソルを移動する方向を表します。
	/// </summary>
	internal enum Direction
	{
		/// <summary>次のフィールドへ</summary>
		Forward,
		/// <summary>前のフィールドへ</summary>
		Backward
	}
}
