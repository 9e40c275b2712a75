namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// プロセス状態変更イベントを処理するメソッドを表します。
	/// </summary>
	public delegate void ProcessStateChangedEventHandler(object sender, ProcessStateChangedEventArgs e);
}
