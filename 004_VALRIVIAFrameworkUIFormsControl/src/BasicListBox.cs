/*
 * Concrete list box with no behavior beyond AbstractListBox.
 */
namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 汎用リストボックスクラス
	/// </summary>
	public class BasicListBox : AbstractListBox
	{
	    public BasicListBox()
	    {
	    }
	}
}
