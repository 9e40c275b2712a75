namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="NetworkBox.FieldChanged"/> イベントを処理するメソッドを表します。
	/// </summary>
	public delegate void NetworkBoxFieldChangedEventHandler(object sender, NetworkBoxFieldChangedEventArgs e);
}
