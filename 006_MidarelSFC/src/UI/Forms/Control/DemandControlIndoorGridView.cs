/*
 * Lists indoor units in a grid and keeps the grid in step with the settings. Initialize sets up
 * the drop-down list and header label. SetValue then binds an array of view models built from
 * Settings. As each row is initialized, only parent units stay visible and the capacity cells are
 * enabled or disabled from the row's model. Any cell update raises the edited notification. Row
 * handling reads the bound array by row index, so it assumes rows and array entries share the same
 * order.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Midarel.SFC.Models;
using Midarel.SFC.Extensions;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Entity;
using Midarel.Entity;


namespace Midarel.SFC.UI.Forms.Control
{
    public partial class DemandControlIndoorGridView : AbstractGridView
    {
        /// <summary>
        /// 室内機一覧を取得
        /// </summary>
        public override BasicGrid Grid { get => this.DemandControlIndoorGrid; }


        /// <summary>
        /// 表示対象の行を取得
        /// </summary>
        private DemandControlIndoorViewModel[] SourceItems =>
            Grid.DataSource as DemandControlIndoorViewModel[] ?? new DemandControlIndoorViewModel[0];

        /// <summary>
        /// コンスタ
        /// </summary>
        public DemandControlIndoorGridView()
        {
            InitializeComponent();

            // Stops before wiring events if the grid was not created, so none of the handlers
            // below are attached.
            if (Grid == null) return;

            // イベント登録
            Grid.InitializeRow += Grid_InitializeRow;
            Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            // Closes any cell still in edit mode when focus leaves the grid, so a half-typed value
            // is not left open.
            Grid.LostFocus += (_, __) => Grid.PerformAction(UltraGridAction.ExitEditMode);
        }

        /// <summary>
        /// 行が初期化された時に発生するイベント
        /// </summary>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                // EndUpdate in the finally block pairs with this call, so the early return on
                // ReInitialize also ends the update.
                Grid.BeginUpdate();

                //Hidden設定によってRowの再初期化がネストしないように
                if (e.ReInitialize) return;

                // 親行のみ表示
                var value = SourceItems[e.Row.Index];
                // Uses the row index as the array position: row 3 reads SourceItems[3], and is
                // hidden unless that model is a parent.
                e.Row.Hidden = !value.IsParent;


                UpdateEnabledCell(e.Row);
            }
            catch (System.Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 更新イベント
        /// </summary>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            // Every committed cell change, whether a drop-down choice or a capacity value, raises
            // the same edited notification with empty arguments.
            OnEdited(new System.EventArgs() );
        }


        /// <summary>
        /// 初期化
        /// </summary>
        public override void Initialize(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, Parameter parameter, Midarel.Entity.Settings settings)
        {
            base.Initialize(message, parameter, settings);
            // Builds the TargetFunction list from the Permissions enum after base initialization.
            InitializeDropDownList();
            AddNoHeaderLabel();
        }

        /// <summary>
        /// 設定値を一覧に反映
        /// </summary>
        public override void SetValue()
        {
            // Replaces the whole data source with a new array, one view model per indoor unit, and
            // each resulting row then passes through Grid_InitializeRow.
            TryBeginUpdate(() =>
                Grid.DataSource = Settings
                .GetIndoors()
                .Select(s => new DemandControlIndoorViewModel(s, Settings))
                .ToArray());
        }

        /// <summary>
        /// プルダウンリストの作成
        /// </summary>
        private void InitializeDropDownList()
        {
            // 値リストの初期化
            Grid.SetAllValueListHeight();

            // 機能
            Grid.SetValueListType<Permissions>("TargetFunction");
        }

        /// <summary>
        /// 行セルの編集可否を更新
        /// </summary>
        private void UpdateEnabledCell(UltraGridRow row)
        {
            // Cooling and heating capacity share one flag, so they are always enabled or disabled
            // together.
            var enabled = SourceItems[row.Index].CanEditCapacity;
            row.Cells["CoolingCapacity"].SetEnabled(enabled);
            row.Cells["HeatingCapacity"].SetEnabled(enabled);
        }
    }
}
