/*
 * Control designer with no behavior beyond ControlDesigner.
 */
using System.Windows.Forms.Design;
using System.Windows.Forms;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	internal class ListControlDesigner : ControlDesigner
	{
		public ListControlDesigner() : base()
		{

		}
	}
}
