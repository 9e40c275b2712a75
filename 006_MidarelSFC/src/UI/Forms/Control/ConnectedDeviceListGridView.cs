/*
 * Fills three read-only grids from the indoor units at one module address: counts per interface
 * number, counts per interface and line address, and child counts per parent indoor unit. SetValue
 * builds all three arrays inside TryBeginUpdate and binds them. Style then disables rows flagged
 * as caution data and resizes columns. TargetModuleAddress must be set before SetValue runs.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

using VALRIVIA.Framework.UI.Forms.Control;

using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.Entity;
using System.Windows.Forms.VisualStyles;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class ConnectedDeviceListGridView : AbstractGridView
    {
        /// <summary>
        /// Filter for SetValue; indoor units at any other module address are left out of all three
        /// grids.
        /// </summary>
        public int TargetModuleAddress { get; set; }

        /// <summary>
        /// Base-class operations reach only the tcc link grid through this property, so the other
        /// two grids are always addressed by field.
        /// </summary>
        public override BasicGrid Grid
        {
            get
            {
                return ConnectedTccLinkGrid;
            }
        }

        public ConnectedDeviceListGridView()
        {
            InitializeComponent();
        }

        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);
        }

        public override void SetValue()
        {
            // Line address groups use a padded key, e.g. interface 1 and address 5 give "01_005",
            // so string ordering sorts by interface and then by address.
            TryBeginUpdate(() =>
            {
                // The filter is deferred and runs again on every enumeration, including once per
                // parent in the child count.
                var baseItems = Settings.GetIndoors().Where(i => i.ModuleAddress == TargetModuleAddress);

                // tcc link line
                var tccLinkLine = baseItems.GroupBy(i => i.InterfaceNo)
                    .OrderBy(g => g.Key)
                    .Select(g => new ConnectedDeviceListViewModel(
                        ConnectedDeviceListViewModel.ConnectedDeviceType.TccLink, g.Count(), g.FirstOrDefault()));

                // line address
                var lineAddress = baseItems.Select(i => new { Key = string.Format("{0:00}_{1:000}", i.InterfaceNo, i.LineAddress), Item = i })
                    .GroupBy(x => x.Key, x => x.Item)
                    .OrderBy(g => g.Key)
                    .Select(g => new ConnectedDeviceListViewModel(
                        ConnectedDeviceListViewModel.ConnectedDeviceType.LineAddress, g.Count(), g.FirstOrDefault()));

                // parent indoor
                var parentIndoor = baseItems.Where(i => i.IsParent).Select(i => new { Indoor = i, ChildCount = baseItems.Count(x => x.ParentID == i.ModelID) })
                    .Where(x => x.ChildCount > 0)
                    .OrderBy(x => x.Indoor.ModelID)
                    .Select(x => new ConnectedDeviceListViewModel(
                        ConnectedDeviceListViewModel.ConnectedDeviceType.ParentIndoor, x.ChildCount, x.Indoor));

                // Arrays are bound because Style reads DataSource back with a cast to this array
                // type.
                Grid.SetDataSource(tccLinkLine.ToArray());
                ConnectedLinkAddressGrid.SetDataSource(lineAddress.ToArray());
                ConnectedParentIndoorGrid.SetDataSource(parentIndoor.ToArray());

                // Styling must follow binding, since it maps each grid row to the bound array by
                // row index.
                Style(Grid);
                Style(ConnectedLinkAddressGrid);
                Style(ConnectedParentIndoorGrid);
            });
        }

        private static void Style(BasicGrid target)
        {
            // DataSourceとのマッピング機能に依存したルーチン
            var sourceItems = (target.DataSource as ConnectedDeviceListViewModel[]) ?? new ConnectedDeviceListViewModel[0];

            target.GetDataRows().Iterate(r =>
            {
                var row = sourceItems[r.Index];

                // Disabled rows take the red ForeColorDisabled set in each grid's layout
                // appearance.
                r.SetEnabled(!row.IsCautionData);
            });
            // Column widths fit only the rows currently visible.
            target.BaseBand.PerformAutoResizeColumns(true, Infragistics.Win.UltraWinGrid.PerformAutoSizeType.VisibleRows, true);
        }
    }
}
