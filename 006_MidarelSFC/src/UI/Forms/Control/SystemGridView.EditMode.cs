/*
 * Handles grid edit mode by saving the active cell's text when editing starts and running a grid
 * action when editing ends.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class SystemGridView : AbstractGridView
    {
        private void _grid_BeforeEnterEditMode(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Stays null if no cell is active or the cell's value is null.
            OldActiveCellValue = Grid.ActiveCell?.Value?.ToString();
        }

        private void _grid_AfterExitEditMode(object sender, EventArgs e)
        {
            Grid.PerformAction((UltraGridAction)44);
        }
    }
}
