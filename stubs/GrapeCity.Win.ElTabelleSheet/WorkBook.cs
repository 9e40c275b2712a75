// Stand-in for GrapeCity ElTabelleSheet: the work book control.
using System.ComponentModel;
using System.Windows.Forms;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// A control that holds sheets as tab pages. The callers only derive from it.
	/// </summary>
	[ToolboxItem(true)]
	public class WorkBook : TabControl
	{
	}
}
