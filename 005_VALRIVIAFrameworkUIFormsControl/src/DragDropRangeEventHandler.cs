namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// DragDropRange イベントを処理するメソッドを表します。
	/// </summary>
	public delegate void DragDropRangeEventHandler( object sender, DragDropRangeEventArgs e );
}
