/*
 * Shows indoor units as grid rows, with their zone names and one dropdown column per demand input,
 * and lets the user set or clear demand alarm values on selected cells. Initialize fills the mode
 * combo box and copies its items into the grid's value list. SetValue rebuilds the columns and
 * rows from Settings, keeping each unit's DemandAlarmEntity array in the hidden DemandInput column
 * and the unit itself in the row Tag. The Setup and Release buttons write a value into both that
 * array and the cell, and any cell update raises OnEdited.
 */
using System.Linq;
using Infragistics.Win;
using Infragistics.Win.UltraWinDataSource;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class DemandIndoorGridView : AbstractGridView
    {
        /// <summary>
        /// Key of the template column: its cells hold each row's DemandAlarmEntity array, and every
        /// per-input column is added after it.
        /// </summary>
        const string Key_DemandInput = "DemandInput";

        /// <summary>
        /// Must match the group key set in InitializeComponent, since the per-input columns are
        /// placed under this group.
        /// </summary>
        const string Key_GroupDemandInput = "Group_Interface";

        public override BasicGrid Grid => DemandIndoorGrid;

        public DemandIndoorGridView()
        {
            this.InitializeComponent();

            if (null == Grid) return;

            this.Grid.InitializeRow += this.Grid_InitializeRow;

            this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;

            this.Grid.BeforeSelectChange += this.Grid_BeforeSelectChange;

            // Ends any open cell edit when the grid loses focus, so a dropdown left in edit mode
            // does not stay open.
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);

            this.Grid.KeyDown += this.Grid_KeyDownForRowMove;

            this.DemandIndoorSetupActionButton.Click += (_, __) => this.SetupButton_Click();

            this.DemandIndoorReleaseActionButton.Click += (_, __) => this.ReleaseButton_Click();
        }

        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                this.Grid.BeginUpdate();
                // Relies on data source row indexes matching grid row indexes; rows whose unit
                // setting reports IsChild are hidden rather than removed.
                if (this.DemandIndoorDataSource.Rows[e.Row.Index].Tag is IndoorSetting setting)
                    e.Row.Hidden = setting.IsChild();
            }
            catch (System.Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            this.OnEdited(new System.EventArgs());
        }

        public override void Initialize(MessageManager message, Parameter parameter, Midarel.Entity.Settings settings)
        {
            base.Initialize(message, parameter, settings);

            this.InitializeDropDownList();

            this.AddNoHeaderLabel();
        }

        public override void SetValue()
        {
            this.TryBeginUpdate(() =>
            {
                // One entry per demand interface, with a template alarm key: built-in interfaces
                // use ServerNo -1, and the channel is stored one-based, so ChannelNo 0 becomes 1.
                var inputs = this.Settings.TargetInterfaces(Midarel.IOFunctions.Demand)
                                          .Select(d => new
                                          {
                                              Detail = d,
                                              Alarm = new DemandAlarmEntity
                                              {
                                                  ServerNo = d.IsBuiltIn ? -1 : d.ServerNo,
                                                  InterfaceNo = d.InterfaceNo,
                                                  ChannelNo = d.ChannelNo + 1
                                              }
                                          }).ToArray();

                // 入力情報分のグリッド列を作成する。
                var band = this.DemandIndoorDataSource.Band;

                var baseColumn = band.Columns[Key_DemandInput];

                // Removes every column after DemandInput so that repeated calls do not pile up
                // columns; with 8 columns and the base at index 4, three removals at index 5 leave
                // 5 columns.
                Enumerable.Range(0, (band.Columns.Count - baseColumn.Index - 1).WithInLower(0)).Iterate(_ =>
                {
                    band.Columns.RemoveAt(baseColumn.Index + 1);
                });

                inputs.Iterate((_, i) =>
                {
                    // Adds DemandInput0, DemandInput1 and so on in the same order as inputs, which
                    // the caption loop below depends on.
                    band.Columns.Add($"{Key_DemandInput}{i}", typeof(int));
                });

                //列の構造が変わると値が入らない可能性があるので行は全て消しておく。
                this.DemandIndoorDataSource.Rows.Clear();

                // 子機以外を抽出して行データに登録する。
                this.Settings.GetIndoors().Iterate(s =>
                {
                    var zoneNames = new[] { this.Settings.ZoneNameSetting.FloorNames.GetZoneName(s.FloorNo), this.Settings.ZoneNameSetting.TenantNames.GetZoneName(s.TenantNo), this.Settings.ZoneNameSetting.AreaNames.GetZoneName(s.AreaNo), s.UnitName };
                    // Parent units get one entity per input, either the stored one for that key or
                    // a clone of the template; other units get an empty array.
                    var alarmLists = s.IsParent ? inputs.Select(x => s.DemandAlarmSetting.GetEntity(x.Alarm) ?? x.Alarm.Clone()).ToArray() : new DemandAlarmEntity[0];

                    // DemandAlarmEntity[] を Entity[] にすると、Sectionの場合に正常な値が引き渡せなくなるので、リストに対して処理する。
                    s.DemandAlarmSetting.Clear();
                    // Refills the unit's setting with exactly the entities shown in this row, in
                    // input order, which UpdateDemandAlarmSetting later indexes into.
                    s.DemandAlarmSetting.AddRange(alarmLists);

                    // Values are the four zone names, then the whole array in DemandInput, then
                    // each entity's DemandAlarm; with two inputs a parent row gets 4 + 1 + 2 = 7
                    // values.
                    this.DemandIndoorDataSource.Rows.Add(zoneNames.Concat(new object[] { alarmLists }).Concat(alarmLists.Select(a => (object)a.DemandAlarm)).ToArray());
                    this.DemandIndoorDataSource.Rows[this.DemandIndoorDataSource.Rows.Count - 1].Tag = s;
                });

                // 行(UltraGridGroup)の作成
                this.Grid.DataSource = this.DemandIndoorDataSource;

                var groupInput = this.Grid.GetGroup(Key_GroupDemandInput);
                var gridBaseColumn = this.Grid.GetColumn(Key_DemandInput);
                // Hidden because it only carries the entity array; its style, activation and value
                // list serve as the template for the visible columns.
                gridBaseColumn.Hidden = true;

                // The i-th column after the base gets inputs[i]'s channel name as its caption.
                this.Grid.BaseBand.Columns.OfType<UltraGridColumn>().Where(c => c.Index > gridBaseColumn.Index).Iterate((c, i) =>
                {
                    c.Style = gridBaseColumn.Style;
                    c.CellActivation = gridBaseColumn.CellActivation;
                    c.CellAppearance = gridBaseColumn.CellAppearance;
                    c.MinWidth = gridBaseColumn.MinWidth;
                    c.ValueList = gridBaseColumn.ValueList;
                    c.Header.Caption = inputs[i].Detail.Channel.Name;
                    c.RowLayoutColumnInfo.ParentGroup = groupInput;
                });
            });
        }

        public void UpdateZoneNameColumnHeaders()
        {
            this.TryBeginUpdate(() =>
            {
                // Levels 0, 1 and 2 map to Floor, Tenant and Area, so at least three levels must
                // exist or indexing throws.
                var floorName = this.Settings.LevelSetting.Levels[0].Name;
                var tenantName = this.Settings.LevelSetting.Levels[1].Name;
                var areaName = this.Settings.LevelSetting.Levels[2].Name;
                this.Grid.GetColumn("Floor").Header.Caption = this.GetMessage(MessageID.ZoneNameColumnHeader, floorName);
                this.Grid.GetColumn("Tenant").Header.Caption = this.GetMessage(MessageID.ZoneNameColumnHeader, tenantName);
                this.Grid.GetColumn("Area").Header.Caption = this.GetMessage(MessageID.ZoneNameColumnHeader, areaName);
            });
        }

        private void SetupButton_Click()
        {
            try
            {
                // The combo box's selected value is cast to int for every selected cell; the
                // Release button passes nothing and so uses the default of -1.
                this.UpdateDemandAlarmSetting((int)this.DemandIndoorComboBox.SelectedValue);
            }
            catch (System.Exception ex)
            {
                this.ShowException(ex);
            }
        }

        private void ReleaseButton_Click()
        {
            try
            {
                this.UpdateDemandAlarmSetting();
            }
            catch (System.Exception ex)
            {
                this.ShowException(ex);
            }
        }

        private void InitializeDropDownList()
        {
            this.Settings.ChangeDemandIndoorComboBox(this.DemandIndoorComboBox);
            this.Grid.SetAllValueListHeight();

            // Stops without changes unless the column's value list and the combo box's data source
            // have the expected types.
            if (!(this.Grid.GetColumn(Key_DemandInput).ValueList is ValueList vetoeList)) return;
            if (!(this.DemandIndoorComboBox.DataSource is System.Collections.Generic.List<ResourceItem> items)) return;

            var valueItems = items.Select(x => new ValueListItem(x.Value, $"{x.Content}")).ToArray();

            // Keeps the first existing item, the blank "none" entry, then adds the combo items
            // after it, so the list must hold at least one item beforehand.
            var blank = vetoeList.ValueListItems[0];

            vetoeList.ValueListItems.Clear();
            vetoeList.ValueListItems.Add(blank); //「なし」を登録
            vetoeList.ValueListItems.AddRange(valueItems);

            this.DemandIndoorComboBox.SetWidthInnerMaxText(20);
        }

        private void UpdateDemandAlarmSetting(int newValue = -1)
        {
            this.TryBeginUpdate(() =>
            {
                var originColumn = this.Grid.GetColumn(Key_DemandInput);
                this.Grid.GetSelectedCells().Where(c => !c.IsDisabled()).Iterate(c =>
                {
                    // Turns the column position into an index into the row's array: with the base
                    // at index 4, a cell in column 6 gives 1, the second input.
                    var s = c.Column.Index - originColumn.Index - 1;
                    (c.Row.Cells[Key_DemandInput].Value as DemandAlarmEntity[])[s].DemandAlarm = newValue;
                    c.Value = newValue;
                });
            });
        }
    }
}
