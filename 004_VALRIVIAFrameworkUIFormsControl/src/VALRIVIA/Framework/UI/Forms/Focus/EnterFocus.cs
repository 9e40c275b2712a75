/*
 * Declares an EnterFocus class that has no members and no behavior.
 */
namespace VALRIVIA.Framework.UI.Forms.Focus
{
	public class EnterFocus
	{
	}
}
