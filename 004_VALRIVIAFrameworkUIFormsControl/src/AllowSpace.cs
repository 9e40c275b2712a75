namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// テキストボックスに入力可能なスペースの種類を表します。
	/// </summary>
	public enum AllowSpace
	{
		/// <summary>指定なし</summary>
		None
	}
}
