/*
 * Shows one row per indoor setting and one level column per control input (interface channels,
 * then control links) for a single IO function. Initialize fixes FunctionType from
 * InitializeFunction, and SetValue, the drop-down setup and the buttons all read it. SetValue
 * rebuilds the data columns after the hidden ControlInput column, which holds each row's
 * ControlInputEntity array, and mirrors each entity's Level into numbered columns. The Setup and
 * Release buttons write a level into the selected cells and into the matching entity, and
 * ValidateGrid checks that every input column has some non-zero level.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class ControlIndoorGridView : AbstractGridView
    {
        private enum ControlInputType
        {
            None,
            Available,
        }

        #region 定数

        /// <summary>
        /// Key of the hidden base column holding each row's entity array; the dynamic columns after
        /// it are named with this key plus a zero-based index, such as ControlInput0 and
        /// ControlInput1.
        /// </summary>
        private const string Key_ControlInput = "ControlInput";
        private const string Key_GroupControlInput = "Group_Interface";

        #endregion

        #region プロパティ

        public override BasicGrid Grid { get { return this.ControlIndoorGrid; } }
        [System.ComponentModel.Description("グリッドの対象とするIO機能の初期値を設定します。")]
        public IOFunctions? InitializeFunction { get; set; }
        /// <summary>
        /// Chosen once in Initialize; it selects which interfaces, links and ControlLink collection
        /// the grid works on.
        /// </summary>
        protected IOFunctions FunctionType { get; private set; }

        #endregion

        public ControlIndoorGridView()
        {
            this.InitializeComponent();

            if (this.Grid == null) return;

            this.Grid.InitializeRow += this.Grid_InitializeRow;
            this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;
            this.Grid.BeforeSelectChange += this.Grid_BeforeSelectChange;
            // Ends edit mode when focus leaves the grid, so a value picked in a drop-down is
            // applied to the cell rather than left pending.
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode);
            this.Grid.KeyDown += this.Grid_KeyDownForRowMove;

            this.ControlSetupActionButton.Click += (_, __) => this.SetupButton_Click();
            this.ControlReleaseActionButton.Click += (_, __) => this.ReleaseButton_Click();
        }

        #region メソッド

        private void Grid_InitializeRow(object sender, Infragistics.Win.UltraWinGrid.InitializeRowEventArgs e)
        {
            try
            {
                this.Grid.BeginUpdate();

                // Rows without an IndoorSetting tag stay visible; child settings are hidden, and
                // SetValue gives them no control entities.
                if (!(this.ControlIndoorDataSource.Rows[e.Row.Index].Tag is IndoorSetting setting)) return;

                e.Row.Hidden = setting.IsChild();
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        private void Grid_AfterCellUpdate(object sender, Infragistics.Win.UltraWinGrid.CellEventArgs e)
        {
            this.OnEdited(new System.EventArgs());
        }

        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);

            // Value throws if InitializeFunction was not set; it is cleared afterwards so it is
            // consumed only once.
            this.FunctionType = this.InitializeFunction.Value;
            this.InitializeFunction = null;

            // Must follow the FunctionType assignment, because the drop-down setup branches on it.
            this.InitializeDropDownList();
            this.AddNoHeaderLabel();
        }

        public override void SetValue()
        {
            this.TryBeginUpdate(() =>
            {
                var server = this.Settings.TargetServer();
                // The entity's channel number is one above the interface's ChannelNo, so ChannelNo
                // 0 is stored as 1.
                var interfaces = this.Settings.TargetInterfaces(this.FunctionType)
                    .Select(d => new { Name = d.Channel.Name, Control = new ControlInputEntity() { InputType = ControlInputTypes.Interface, ServerNo = server.No, InterfaceIndexNo = d.InterfaceNo, ChannelNo = (d.ChannelNo + 1) } });
                var links = this.Settings.ControlCommunicationSetting.Links.Where(l => l.IOFunction == this.FunctionType)
                    .Select(l => new { Name = l.SignalName, Control = new ControlInputEntity() { InputType = ControlInputTypes.ControlLink, LinkNo = l.No } });
                // Position i in this array matches data column ControlInput{i}, grid caption i and
                // entity i in each row's array.
                var controls = interfaces.Concat(links).ToArray();

                var dataBand = this.ControlIndoorDataSource.Band;
                var dataBaseColumn = dataBand.Columns[Key_ControlInput];
                // Drops the columns left from an earlier call: with the base at index 4 and 7
                // columns, 7 - 5 = 2 removals, each at index 5.
                Enumerable.Range(0, (dataBand.Columns.Count - (dataBaseColumn.Index + 1)).WithInLower(0)).Iterate(_ => dataBand.Columns.RemoveAt(dataBaseColumn.Index + 1));
                controls.Iterate((_, i) => dataBand.Columns.Add($"{Key_ControlInput}{i}", typeof(int)));

                this.ControlIndoorDataSource.Rows.Clear();

                this.Settings.GetIndoors().Iterate(s =>
                {
                    object[] arr = { s.InterfaceNo, s.LineAddress, s.ModelNo, s.UnitName };
                    ControlInputCollection targetCollection = this.GetInputCollection(s);
                    // Parent rows reuse the existing entity that matches each control, or a clone
                    // of the template, so saved levels survive a reload; the collection is then
                    // replaced to hold exactly one entity per current control, in controls order.
                    var datas = s.IsParent ? controls.Select(x => targetCollection.GetEntity(x.Control) ?? x.Control.Clone()).ToArray() : new ControlInputEntity[0];
                    targetCollection.Clear();
                    targetCollection.AddRange(datas);
                    // Row values are the four fixed fields, the entity array for the hidden
                    // column, then each entity's Level; child rows stop after the array.
                    this.ControlIndoorDataSource.Rows.Add(arr.Concat(new object[] { datas }).Concat(datas.Select(a => (object)a.Level)).ToArray());
                    this.ControlIndoorDataSource.Rows[this.ControlIndoorDataSource.Rows.Count - 1].Tag = s;
                });

                this.Grid.DataSource = this.ControlIndoorDataSource;

                var groupInput = this.Grid.GetGroup(Key_GroupControlInput);
                var gridBaseColumn = this.Grid.GetColumn(Key_ControlInput);
                gridBaseColumn.Hidden = true;
                // Each column after the base copies its drop-down style, activation, appearance
                // and value list; i counts from the first such column, so it indexes controls.
                this.Grid.BaseBand.Columns.OfType<Infragistics.Win.UltraWinGrid.UltraGridColumn>().Where(c => c.Index > gridBaseColumn.Index).Iterate((c, i) =>
                {
                    c.Style = gridBaseColumn.Style;
                    c.CellActivation = gridBaseColumn.CellActivation;
                    c.CellAppearance = gridBaseColumn.CellAppearance;
                    c.MinWidth = gridBaseColumn.MinWidth;
                    c.ValueList = gridBaseColumn.ValueList;
                    c.Header.Caption = controls[i].Name;
                    c.RowLayoutColumnInfo.ParentGroup = groupInput;
                });
                // The group is hidden when there are no inputs to show.
                groupInput.Hidden = controls.IsEmpty();
            });
        }

        // バリデーションチェック
        public void ValidateGrid()
        {
            var baseColumn = this.Grid.GetColumn(Key_ControlInput);
            // Only parent rows are kept, since child rows hold empty arrays; if no parent row
            // exists, All is true on the empty set, so the first column throws.
            var inputs = this.Grid.GetDataRows(true).Select(r => r.Cells[baseColumn].GetValue<ControlInputEntity[]>()).Where(x => x.Any()).ToArray();
            Enumerable.Range(0, (this.Grid.BaseBand.Columns.Count - (baseColumn.Index + 1)).WithInLower(0)).Iterate(i =>
            {
                // Column i fails when every parent row has level 0 for input i.
                if (inputs.All(s => s[i].Level == 0)) throw new InadequateInputGridException(GetMessage(MessageID.N00245), this.Grid, i, 0);
            });
        }

        private void SetupButton_Click()
        {
            try
            {
                // Demand takes the level chosen in the combo box; other functions always set 1.
                // Release passes the default 0, which ValidateGrid treats as not set.
                var newValue = this.FunctionType == IOFunctions.Demand ? (int)this.ControlLevelComboBox.SelectedValue : 1;
                this.UpdateControlInputSetting(newValue);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        private void ReleaseButton_Click()
        {
            try
            {
                this.UpdateControlInputSetting();
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        private void InitializeDropDownList()
        {
            this.Grid.SetAllValueListHeight();

            if (!(this.Grid.GetColumn(Key_ControlInput).ValueList is Infragistics.Win.ValueList valueListBase)) return;
            // The first value-list item becomes the blank entry shown for level 0.
            var defaultItem = valueListBase.ValueListItems[0];
            defaultItem.DisplayText = " ";

            if (this.FunctionType == IOFunctions.Demand)
            {
                if (!(this.ControlLevelComboBox.DataSource is List<VALRIVIA.Framework.Globalization.Localizer.ResourceItem> resources)) return;
                // For Demand the list is rebuilt as the blank item plus one item per combo
                // resource, with Value as the value and Content as the text; other functions keep
                // the designer list and hide the level selector.
                var items = resources.Select(x => new Infragistics.Win.ValueListItem(x.Value, $"{x.Content}")).ToArray();
                valueListBase.ValueListItems.Clear();
                valueListBase.ValueListItems.Add(defaultItem);
                valueListBase.ValueListItems.AddRange(items);
            }
            else
            {
                this.ControlLevelComboBox.Visible = false;
                this.ControlLevelLabel.Visible = this.ControlLevelComboBox.Visible;
            }
        }

        private void UpdateControlInputSetting(int newValue = 0)
        {
            this.TryBeginUpdate(() =>
            {
                var originColumn = this.Grid.GetColumn(Key_ControlInput);
                this.Grid.GetSelectedCells().Where(c => !c.IsDisabled()).Iterate(c =>
                {
                    // Maps the column to its entity: with the base at index 4, column 6 gives
                    // entity 1.
                    var controlIndex = c.Column.Index - originColumn.Index - 1;
                    var inputs = c.Row.Cells[Key_ControlInput].GetValue<ControlInputEntity[]>();
                    // The array holds the same entity objects that SetValue put into the setting's
                    // collection, so this change reaches the setting as well as the cell.
                    inputs[controlIndex].Level = newValue;
                    c.Value = newValue;
                });
            });
        }

        private ControlInputCollection GetInputCollection(IndoorSetting indoor)
        {
            // Maps FunctionType to its ControlLink collection; any other function throws
            // ArgumentException.
            if (this.FunctionType == IOFunctions.Demand) return indoor.ControlLink.Demand;
            else if (this.FunctionType == IOFunctions.FireAlarm) return indoor.ControlLink.FireAlarm;
            else if (this.FunctionType == IOFunctions.PowerOutage) return indoor.ControlLink.PowerOutage;
            else if (this.FunctionType == IOFunctions.Security) return indoor.ControlLink.Security;
            else if (this.FunctionType == IOFunctions.PrivatePowerGeneration) return indoor.ControlLink.PrivatePowerGeneration;
            else if (this.FunctionType == IOFunctions.General) return indoor.ControlLink.General;
            else throw new ArgumentException();
        }

        #endregion
    }
}
