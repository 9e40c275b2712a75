/*
 * Abstract TabControl carrying IControl; it adds no members.
 */
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	[System.Drawing.ToolboxBitmap(typeof(TabControl))]
	public abstract class AbstractTabControl : TabControl, IControl
	{

	}
}
