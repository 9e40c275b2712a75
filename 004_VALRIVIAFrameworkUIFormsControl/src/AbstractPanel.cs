/*
 * Abstract Panel carrying IControl and the standard panel toolbox icon; it adds no members.
 */
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	[ToolboxBitmap(typeof(Panel))]
	public abstract class AbstractPanel : Panel, IControl
	{
	}
}
