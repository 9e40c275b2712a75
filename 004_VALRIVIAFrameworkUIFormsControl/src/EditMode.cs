namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// テキストボックスの編集モードを表します。
	/// </summary>
	public enum EditMode
	{
		/// <summary>挿入</summary>
		Insert,
		/// <summary>上書き</summary>
		OverWrite
	}
}
