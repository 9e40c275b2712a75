/*
 * Shows one grid row per outdoor setting, with one dropdown column per demand interface input, and
 * lets the user set or clear demand alarm values across selected cells. Initialize fills the
 * grid's dropdown list and header captions. SetValue then rebuilds the data source: the columns
 * after the hidden DemandInput base column are regenerated from the target interfaces, and each
 * row carries its setting's DemandAlarmEntity array in that base column. The Setup and Release
 * buttons call UpdateDemandAlarmSetting, which writes the chosen value, or -1, both to the
 * selected cells and to the matching entity in that array.
 */
namespace Midarel.SFC.UI.Forms.Control
{
    using Infragistics.Win;
    using Infragistics.Win.UltraWinDataSource;
    using Infragistics.Win.UltraWinGrid;
    using VALRIVIA.Framework.Collections;
    using VALRIVIA.Framework.Globalization.Formatter;
    using VALRIVIA.Framework.UI.Forms;
    using VALRIVIA.Framework.UI.Forms.Control;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Midarel.Entity;
    using Midarel.SFC.Entity;
    using Midarel.SFC.Extensions;

    /// <summary>
    /// デマンド率上限 設定の外気グリッドビューです。
    /// </summary>
    public partial class DemandOutdoorGridView : AbstractGridView
    {
        public override BasicGrid Grid => this.DemandOutdoorGrid;

        public DemandOutdoorGridView()
        {
            this.InitializeComponent();
            if (this.Grid is null) return;

            this.Grid.InitializeRow += this.Grid_InitializeRow;
            this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;
            this.Grid.BeforeSelectChange += this.Grid_BeforeSelectChange;

            // Leaving the grid commits any cell still in edit mode, so its value reaches the data
            // source.
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);

            this.Grid.KeyDown += this.Grid_KeyDownForRowMove;

            this.DemandOutdoorSetupActionButton.Click += (_, __) => this.SetupButton_Click();
            this.DemandOutdoorReleaseActionButton.Click += (_, __) => this.ReleaseButton_Click();
        }

        /// <summary>
        /// 各行のセルにおいて非表示にする処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                Grid.BeginUpdate();

                //使用しないセルは行非表示にする。
                UltraDataRow dataRow = this.DemandOutdoorDataSource.Rows[e.Row.Index];
                // Only rows tagged with an OutdoorSetting stay visible; the untagged filler rows
                // that SetValue adds to keep gaps in numbering are hidden.
                e.Row.Hidden = dataRow.Tag is not OutdoorSetting;
            }
            catch (Exception ex) { this.ShowException(ex); }
            finally { Grid.EndUpdate(); }
        }

        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            // Any cell edit, including the writes made by UpdateDemandAlarmSetting, raises the
            // edited notification.
            this.OnEdited(EventArgs.Empty);
        }

        /// <summary>
        /// グリッドを初期化します。
        /// </summary>
        /// <param name="message"></param>
        /// <param name="settings"></param>
        public override void Initialize(MessageManager message, Midarel.SFC.Entity.Parameter parameter, Midarel.Entity.Settings settings)
        {
            base.Initialize(message, parameter, settings);
            // The dropdown list is built here, before SetValue gives each generated column the
            // base column's ValueList.
            this.InitializeDropDownList();
            this.InitializeHeaderCapction();
        }

        /// <summary>
        /// グリッドの表示状態を初期化します。
        /// </summary>
        public override void SetValue()
        {
            // Built-in interfaces get ServerNo -1, and ChannelNo is shifted up by one, so these
            // template alarms match the keys used by DemandAlarmSetting.GetEntity.
            this.TryBeginUpdate(() =>
            {
                // グリッドの入力点数
                var inputs = Settings.TargetInterfaces(IOFunctions.Demand)
                    .Select(d => (Detail: d, Alarm: new DemandAlarmEntity
                    {
                        ServerNo = d.IsBuiltIn ? -1 : d.ServerNo,
                        InterfaceNo = d.InterfaceNo,
                        ChannelNo = d.ChannelNo + 1,
                    }))
                    .ToArray();

                // グリッド上の列を再設定
                UltraDataBand band = this.DemandOutdoorDataSource.Band;
                UltraDataColumn baseColumn = band.Columns[Key_DemandInput]!;

                // Removes every column after the base column from the previous call. For example,
                // if the base is at index 4 and there are 8 columns, column 5 is removed three
                // times. WithInLower(0) is applied to the count because Enumerable.Range rejects a
                // negative count.
                Enumerable
                    .Range(0, (band.Columns.Count - (baseColumn.Index + 1)).WithInLower(0))
                    .Iterate(_ => band.Columns.RemoveAt(baseColumn.Index + 1));

                // Adds one int column per input, named DemandInput0, DemandInput1 and so on, in
                // the same order as inputs.
                inputs.Iterate((_, i) => band.Columns.Add($"{Key_DemandInput}{i}", typeof(int)));

                // 外気設定行のデマンドアラーム設定情報をグリッド情報から再設定
                this.DemandOutdoorDataSource.Rows.Clear();
                this.Settings.OutdoorSettings.Iterate(s =>
                {
                    object[] outdoorItems = new object[]
                    {
                        s.InterfaceNo,
                        s.LineAddress,
                        s.CombinatedModel,
                        s.UnitName,
                    };

                    // Keeps each existing alarm that matches an input, or uses a clone of the
                    // template. The setting's list is then replaced, so it holds exactly one
                    // entity per input, in column order.
                    var values = inputs.Select(x => s.DemandAlarmSetting.GetEntity(x.Alarm) ?? x.Alarm.Clone()).ToArray();
                    s.DemandAlarmSetting.Clear();
                    s.DemandAlarmSetting.AddRange(values);

                    // The row holds the four info values, then the whole entity array in the base
                    // column, then each DemandAlarm in its own input column.
                    this.DemandOutdoorDataSource.Rows.Add(outdoorItems.Concat(new object[] { values }).Concat(values.Select(a => (object)a.DemandAlarm)).ToArray());
                    this.DemandOutdoorDataSource.Rows[this.DemandOutdoorDataSource.Rows.Count - 1].Tag = s;

                    // Takes the No of the first setting after this one, assuming OutdoorSettings
                    // is ordered by No. If this is No 3 and the next is No 6, two filler rows are
                    // added. For the last setting this gives 0, so no filler is added.
                    int count = this.Settings.OutdoorSettings.SkipWhile(x => x.No <= s.No).FirstOrDefault()?.No ?? 0;
                    Enumerable.Range(0, (count - s.No - 1).WithInLower(0)).Iterate(_ =>
                    {
                        this.DemandOutdoorDataSource.Rows.Add(outdoorItems);
                    });
                });

                this.Grid.DataSource = this.DemandOutdoorDataSource;

                // グリッド列
                UltraGridGroup groupInput = this.Grid.GetGroup(Key_GroupDemandInput)!;
                UltraGridColumn gridBaseColumn = this.Grid.GetColumn(Key_DemandInput)!;
                // The base column only carries the entity array and serves as the style template,
                // so it is hidden.
                gridBaseColumn.Hidden = true;

                // グリッド上の列フォーマットを初期化
                this.Grid.BaseBand.Columns.OfType<UltraGridColumn>().Where(c => c.Index > gridBaseColumn.Index).Iterate((c, i) =>
                {
                    c.Style = gridBaseColumn.Style;
                    c.CellActivation = gridBaseColumn.CellActivation;
                    c.CellAppearance = gridBaseColumn.CellAppearance;
                    c.MinWidth = gridBaseColumn.MinWidth;

                    c.ValueList = gridBaseColumn.ValueList;
                    // The column at offset i after the base takes its caption from inputs[i], the
                    // same order used when the columns were added.
                    c.Header.Caption = inputs[i].Detail.Channel.Name;

                    c.RowLayoutColumnInfo.ParentGroup = groupInput;
                });
            });
        }


        private void SetupButton_Click()
        {
            try 
            { 
                // Throws if the combo has no selection; the catch shows the exception.
                this.UpdateDemandAlarmSetting((int)DemandOutdoorComboBox.SelectedValue); 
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
                // With no argument, newValue is -1, which clears the selected cells.
                this.UpdateDemandAlarmSetting();
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// ドロップダウンリストを初期化します。
        /// </summary>
        private void InitializeDropDownList()
        {
            Grid.SetAllValueListHeight();

            // When detailed demand values are allowed, the main combo takes the detailed combo's
            // data source.
            if (SystemDefault.AllowDetailedDemandValue)
            {
                //「詳細なデマンド値」が有効なら、詳細デマンド値のリストを設定
                DemandOutdoorComboBox.DataSource = DetailedDemandOutdoorComboBox.DataSource; 
            }

            // Keeps the list's first, no-selection item and replaces the rest with the combo's
            // items. If either cast fails, the list is left unchanged.
            if (this.Grid.GetColumn(Key_DemandInput).ValueList is ValueList list
                && DemandOutdoorComboBox.DataSource is List<VALRIVIA.Framework.Globalization.Localizer.ResourceItem> items)
            {
                // 選択なしの場合
                ValueListItem noSelection = list.ValueListItems[0];

                // 一覧グリッドのドロップダウンリストを設定する
                ValueListItem[] valueItems = items.Select(x => new ValueListItem(x.Value, $"{x.Content}")).ToArray();
                list.ValueListItems.Clear();
                list.ValueListItems.Add(noSelection);
                list.ValueListItems.AddRange(valueItems);
            };
        }

        /// <summary>
        /// グリッドのヘッダーキャプションを初期化します。
        /// </summary>
        private void InitializeHeaderCapction()
        {
            SetInterfaceHeaderCaption("InterfaceNo");
            AddNoHeaderLabel();
        }

        /// <summary>
        /// グリッドの「設定値」の値を更新します。
        /// </summary>
        private void UpdateDemandAlarmSetting(int newValue = -1)
        {
            this.TryBeginUpdate(() =>
            {
                UltraGridColumn originColumn = this.Grid.GetColumn(Key_DemandInput)!;
                this.Grid.GetSelectedCells().Where(c => !c.IsDisabled()).Iterate(c =>
                {
                    // 入力点数の列だけ
                    int i = c.Column.Index - (originColumn.Index + 1);
                    (c.Row.Cells[Key_DemandInput].Value as DemandAlarmEntity[])![i].DemandAlarm = newValue;
                    c.Value = newValue;
                });
            });
        }
    }
}
