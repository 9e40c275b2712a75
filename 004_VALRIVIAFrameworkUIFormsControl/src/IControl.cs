namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// フレームワークのコントロールであることを示すインターフェイスです。
	/// </summary>
	/// <remarks>
	/// The implementing controls share only what System.Windows.Forms.Control gives them, so the
	/// interface declares no members.
	/// </remarks>
	public interface IControl
	{
	}
}
