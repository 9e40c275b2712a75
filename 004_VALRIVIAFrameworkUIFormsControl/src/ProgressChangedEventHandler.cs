namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// プロセス完了度変更イベントを処理するメソッドを表します。
	/// </summary>
	public delegate void ProgressChangedEventHandler(object sender, ProgressChangedEventArgs e);
}
