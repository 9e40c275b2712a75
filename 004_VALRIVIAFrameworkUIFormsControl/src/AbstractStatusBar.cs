/*
 * Abstract StatusStrip carrying IControl; it adds no members.
 */
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	[ToolboxBitmap(typeof(StatusStrip))]
	public abstract class AbstractStatusBar : StatusStrip, IControl
	{
	}
}
