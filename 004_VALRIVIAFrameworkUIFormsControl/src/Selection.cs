namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="NetworkBox"/> の移動先フィールドの文字列選択状態を表します。
	/// </summary>
	internal enum Selection
	{
		/// <summary>フィールドの文字列をすべて選択する</summary>
		All,
		/// <summary>カーソルを先頭に置く</summary>
		Start,
		/// <summary>カーソルを末尾に置く</summary>
		End
	}
}
