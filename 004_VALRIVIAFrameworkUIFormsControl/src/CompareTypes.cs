namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="ListViewItemComparer"/> の比較の種類を表します。
	/// </summary>
	public enum CompareTypes
	{
		/// <summary>並べ替えない</summary>
		None,
		/// <summary>文字列として比較する</summary>
		String,
		/// <summary>日時として比較する</summary>
		DateTime,
		/// <summary>整数 (16 進数を含む) として比較する</summary>
		Integer
	}
}
