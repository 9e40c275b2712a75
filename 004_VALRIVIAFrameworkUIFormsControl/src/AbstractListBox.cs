/*
 * Abstract ListBox that joins the framework's IControl family without adding members; BasicListBox
 * is its concrete form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 汎用リストボックスクラス
	/// </summary>
	[Serializable]
	[ToolboxBitmap(typeof(ListBox))]
	[ValidationProperty("SelectedItem")]
	public abstract class AbstractListBox : ListBox, IControl
	{
	    protected AbstractListBox()
	    {
	    }
	}
}
