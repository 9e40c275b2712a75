
/*
 * Concrete panel built on AbstractPanel, adding nothing.
 */
namespace VALRIVIA.Framework.UI.Forms.Control
{
	public class BasicPanel : AbstractPanel
	{
	}
}
