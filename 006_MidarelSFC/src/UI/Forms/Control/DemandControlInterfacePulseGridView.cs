/*
 * A WinForms grid control lists every channel of the server pulse interfaces as one row and lets
 * the user assign an IO function to each channel. SetValue flattens the settings into a
 * PulseViewModel array bound as the data source, so a grid row's Index is also its position in
 * SourceItems. The grid events handle editing: they confirm before moving a function that is
 * already in use, enable or disable the row based on its function, and raise OnEdited.
 * ValidateGrid checks that required functions are assigned. Initialize must run before editing,
 * because it builds the function drop-down lists.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 需量制御設定生成画面 サーバーパルス(グリッド)
    /// </summary>
    public class DemandControlInterfacePulseGridView : AbstractGridView
    {
        /// <summary>シーメンスⅡ用の機能接点割当コンボボックスのキー</summary>
        private const string Key_Seemas2IOFunction = "SeemasII_IOFunction";
        #region fields controls

        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Designer-created grid returned by Grid; every handler and helper works through that
        /// property.
        /// </summary>
        private BasicGrid DemandControlInterfacePulseGrid;
        private System.Windows.Forms.BindingSource PulseViewModelBindingSource;

        #endregion fields controls


        #region property

        /// <summary>
        /// グリッドを参照します。
        /// </summary>
        public override BasicGrid Grid => DemandControlInterfacePulseGrid;

        /// <summary>
        /// ソースリレー情報を参照します。
        /// </summary>
        private PulseViewModel[] SourceItems => this.Grid.DataSource as PulseViewModel[] ?? new PulseViewModel[] { };

        #endregion property

        #region constructor

        /// <summary>
        /// 初期化
        /// </summary>
        public DemandControlInterfacePulseGridView()
        {
            this.InitializeComponent();

            if (this.Grid == null) { return; }

            this.Grid.InitializeRow += Grid_InitializeRow;
            this.Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
            this.Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            // Leaving edit mode on focus loss ends a pending cell edit when the user moves to
            // another control.
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);
        }

        #endregion constructor


        #region grid event function

        /// <summary>
        /// グリッドのデータ行が初期化された直後に発生します。
        /// </summary>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                // The update is bracketed by BeginUpdate and EndUpdate in finally, so painting
                // resumes even on the early return or an exception.
                this.Grid.BeginUpdate();

                // 再初期化時
                if (e.ReInitialize) { return; }

                // セルの入力可・不可を設定
                this.SetColumnEnabled(e.Row);
            }
            catch (Exception ex) { this.ShowException(ex); }
            finally { this.Grid.EndUpdate(); }
        }

        /// <summary>
        /// セルの値が更新される前に発生します。
        /// </summary>
        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                // Only the IOFunction column needs confirmation; edits to other columns pass
                // through unchanged.
                if (e.Cell.Column.Key.IsKeyword(nameof(PulseViewModel.IOFunction)))
                {
                    var newIoFunc = (IOFunctions)e.NewValue;
                    // Choosing None frees the channel, so there is nothing to confirm or clear.
                    if (newIoFunc == IOFunctions.None) { return; }

                    // 指定した機能が既に他の項目に設定されている場合は再設定するか確認を行う
                    if (this.Settings.TargetInterfaces(newIoFunc).Any()
                        && this.ShowConfirmMessage(MessageID.RE160, MessageBoxIcon.Question) != DialogResult.OK)
                    {
                        // Cancelling keeps the cell's old value, and the other channels keep the
                        // function.
                        e.Cancel = true;
                        return;
                    }

                    // 指定した機能をなしに
                    this.Settings.TargetInterfaces(newIoFunc)
                        .Iterate(d => d.Channel.IOFunction = IOFunctions.None);
                }
            }
            catch (Exception ex) { this.ShowException(ex); }
        }

        /// <summary>
        /// セルの値が更新された後に発生します。
        /// </summary>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                this.Grid.BeginUpdate();

                if (e.Cell.Column.Key.IsKeyword(nameof(PulseViewModel.IOFunction)))
                {
                    // セルの入力可・不可を設定
                    this.SetColumnEnabled(e.Cell.Row);
                }
            }
            catch (Exception ex) { this.ShowException(ex); }
            finally
            {
                this.Grid.EndUpdate();
                // OnEdited is raised from finally, so it runs for every committed cell update,
                // whatever the column and even after an exception.
                this.OnEdited(new EventArgs());
            }
        }

        #endregion grid event function

        #region method

        /// <summary>
        /// 初期化
        /// </summary>
        public override void Initialize(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, Parameter parameter, Midarel.Entity.Settings settings)
        {
            base.Initialize(message, parameter, settings);

            // This must follow base.Initialize, because the drop-down handlers read Settings.
            this.InitializeDropDownList();
        }

        /// <summary>
        /// 画面へ設定情報を設定します。
        /// </summary>
        public override void SetValue()
        {
            this.TryBeginUpdate(() =>
            {
                // Each interface contributes one row per channel, tagged with its interface index
                // ri and channel index ci. For example, interfaces with 3 and 2 channels give 5
                // rows, and the last row is (1, 1).
                this.Grid.DataSource = this.Settings.ServerPulseInterface()
                    .SelectMany((item, ri) => item.Channels.Select((_, ci) => new PulseViewModel(item, ri, ci)))
                    .ToArray();

                // Hiding runs after binding because it looks rows up by index in the new array.
                this.SetHiddenRelays();
            });
        }

        /// <summary>
        /// 画面入力値のバリデーションを行います。
        /// </summary>
        public void ValidateGrid()
        {
            // A PowerMeter channel is always required; the error points at cell (0, 0) and names
            // the function through its drop-down display text.
            if (this.Settings.TargetInterfaces(IOFunctions.PowerMeter).IsEmpty())
            {
                string name = this.GetIoFunctionName(IOFunctions.PowerMeter);
                throw new InadequateInputGridException(this.GetMessage(MessageID.RE041, name), this.Grid, 0, 0);
            }

            // A SynchronizingPulse channel is required only when time is synchronized by the
            // internal clock.
            if (this.Settings.DemandControlSetting.TimeSynchronization == TimeSynchronizationMethod.InternalClock
                && this.Settings.TargetInterfaces(IOFunctions.SynchronizingPulse).IsEmpty())
            {
                string name = this.GetIoFunctionName(IOFunctions.SynchronizingPulse);
                throw new InadequateInputGridException(this.GetMessage(MessageID.RE041, name), this.Grid, 0, 0);
            }
        }

        #endregion method


        #region private method

        /// <summary>
        /// グリッドのGUI部の初期化処理を行います。
        /// </summary>
        private void InitializeDropDownList()
        {
            // ドロップダウンリストアイテムの高さ
            this.Grid.SetAllValueListHeight();

            // 「機能接点割当」列の接点タイプ一覧
            this.Grid.SetValueListType<IOFunctions>(nameof(PulseViewModel.IOFunction));

            // 通常の「機能接点割当」列の接点タイプ一覧
            this.Grid.SetValueListType<IOFunctions>(Key_Seemas2IOFunction);
            // The extra hidden column supplies the full function list; without a ValueList on it,
            // no per-cell list swapping is set up.
            if (!(this.Grid.GetColumn(Key_Seemas2IOFunction).ValueList is ValueList valueList)) { return; }

            // 内部クロックの場合の機能リスト（「ネット同期止定開始パルス」を除外）
            var internalClockValueList = valueList.Clone();
            // Keeps the clone's item height the same as the source list's.
            internalClockValueList.ItemHeight = valueList.ItemHeight;
            // The copy drops the SynchronizingPulse item, so that function cannot be picked from
            // it.
            var target = internalClockValueList.ValueListItems.OfType<ValueListItem>()
                .FirstOrDefault(v => (IOFunctions)v.DataValue == IOFunctions.SynchronizingPulse);
            internalClockValueList.ValueListItems.Remove(target);

            // ドロップダウン表示直前の列リストを置き換える
            this.Grid.BeforeCellListDropDown += (s, e) =>
            {
                var column = e.Cell;
                // The copy without SynchronizingPulse is shown unless the time synchronization is
                // InternalClock; in that case the full list from the hidden column is shown.
                column.ValueList = this.Settings.DemandControlSetting.TimeSynchronization != TimeSynchronizationMethod.InternalClock
                    ? internalClockValueList
                    : this.Grid.GetColumn(Key_Seemas2IOFunction).ValueList;
            };

            // ドロップダウン終了直後にリストを空にする（リストを固めるとクリックで反応しなくなるため）
            this.Grid.AfterCellListCloseUp += (s, e) => { e.Cell.ValueList = null; };
        }

        /// <summary>
        /// 隠しグループ・隠し列・隠し行の再設定を行います。
        /// </summary>
        private void SetHiddenRelays()
        {
            // A standard row is hidden when its Index is not below the target server's PulseCount.
            // With PulseCount 2, standard rows with Index 0 and 1 stay visible and Index 2 is
            // hidden; non-standard rows are never hidden here.
            this.TryBeginUpdate(() =>
            {
                // サーバー台数の設定に合わせて不要な行を非表示
                this.Grid.GetDataRows(false)
                    .Select(r => new { r, Data = this.SourceItems[r.Index] })
                    .Iterate(x => x.r.Hidden = x.Data.IsStandard && !(x.Data.Index < this.Settings.TargetServer().PulseCount));
            });
        }

        /// <summary>
        /// セルの入力可・不可を設定します。
        /// </summary>
        private void SetColumnEnabled(UltraGridRow row)
        {
            // This relies on row.Index matching the position in the bound array that SetValue
            // built.
            var data = this.SourceItems[row.Index];
            // A channel with no function has its row disabled; assigning any other function
            // enables it.
            row.SetEnabled(data.IOFunction != IOFunctions.None);
        }

        /// <summary>
        /// 指定された機能名を取得します。
        /// </summary>
        private string GetIoFunctionName(IOFunctions target)
        {
            // Returns null when the IOFunction column has no value list.
            if (!(this.Grid.GetColumn(nameof(PulseViewModel.IOFunction)).ValueList is ValueList valueList)) { return null; }

            // Uses the drop-down display text of the matching item, and falls back to the enum
            // name when no display text is found.
            return
                valueList.ValueListItems.OfType<ValueListItem>()
                    .FirstOrDefault(v => (IOFunctions)v.DataValue == target)
                    .GetOrDefault(x => x.DisplayText)
                ?? target.ToString();
        }

        #endregion private method


        #region Component Designer generated code

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Releases the designer container, which owns the binding source created in
            // InitializeComponent.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand7 = new Infragistics.Win.UltraWinGrid.UltraGridBand("PulseViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn52 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitNo", -1, null, 37989270, 0, 0);
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn53 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", -1, null, 37989270, 1, 0);
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn54 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ChannelNo", -1, null, 37989270, 2, 0);
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn55 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IOFunction", -1, null, 37989271, 0, 0);
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn56 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulseConstants", -1, null, 37989271, 1, 0);
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn57 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName", -1, null, 37989271, 2, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn58 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Index");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn59 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ChannelIndex");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn60 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Category");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn61 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsStandard");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn62 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBuiltIn");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn63 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_Seemas2IOFunction, 0);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup4 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Header", 37989270);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup5 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Data", 37989271);
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            this.DemandControlInterfacePulseGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.PulseViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.DemandControlInterfacePulseGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PulseViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // DemandControlInterfacePulseGrid
            // 
            this.DemandControlInterfacePulseGrid.DataSource = this.PulseViewModelBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Appearance = appearance1;
            ultraGridColumn52.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance2.BackColor = System.Drawing.SystemColors.Control;
            appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance2.TextHAlignAsString = "Center";
            appearance2.TextVAlignAsString = "Middle";
            ultraGridColumn52.CellAppearance = appearance2;
            ultraGridColumn52.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn52.Header.Editor = null;
            ultraGridColumn52.Header.Fixed = true;
            ultraGridColumn52.MaxWidth = 148;
            ultraGridColumn52.MergedCellEvaluationType = Infragistics.Win.UltraWinGrid.MergedCellEvaluationType.MergeSameText;
            ultraGridColumn52.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
            ultraGridColumn52.MinWidth = 148;
            ultraGridColumn53.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance3.BackColor = System.Drawing.SystemColors.Control;
            appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance3.TextHAlignAsString = "Center";
            appearance3.TextVAlignAsString = "Middle";
            ultraGridColumn53.CellAppearance = appearance3;
            ultraGridColumn53.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn53.Header.Editor = null;
            ultraGridColumn53.Header.Fixed = true;
            ultraGridColumn53.MaxWidth = 120;
            ultraGridColumn53.MinWidth = 120;
            ultraGridColumn54.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance4.BackColor = System.Drawing.SystemColors.Control;
            appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance4.TextHAlignAsString = "Center";
            appearance4.TextVAlignAsString = "Middle";
            ultraGridColumn54.CellAppearance = appearance4;
            ultraGridColumn54.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn54.Header.Editor = null;
            ultraGridColumn54.Header.Fixed = true;
            ultraGridColumn54.MaxWidth = 90;
            ultraGridColumn54.MinWidth = 90;
            appearance5.TextHAlignAsString = "Left";
            ultraGridColumn55.CellAppearance = appearance5;
            ultraGridColumn55.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn55.MinWidth = 50;
            ultraGridColumn55.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn55.Width = 150;
            ultraGridColumn56.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance6.TextHAlignAsString = "Right";
            ultraGridColumn56.CellAppearance = appearance6;
            ultraGridColumn56.MaskInput = "{double:2.1}";
            ultraGridColumn56.MaxValue = 99.9;
            ultraGridColumn56.MinValue = 0.1;
            ultraGridColumn56.MinWidth = 120;
            ultraGridColumn56.PromptChar = ' ';
            ultraGridColumn56.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            ultraGridColumn56.Width = 240;
            ultraGridColumn57.Hidden = true;
            ultraGridColumn57.MaxLength = 100;
            ultraGridColumn57.MinWidth = 120;
            ultraGridColumn57.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn57.Width = 240;
            ultraGridColumn58.Header.Editor = null;
            ultraGridColumn58.Header.VisiblePosition = 6;
            ultraGridColumn58.Hidden = true;
            ultraGridColumn59.Header.Editor = null;
            ultraGridColumn59.Header.VisiblePosition = 7;
            ultraGridColumn59.Hidden = true;
            ultraGridColumn60.Header.Editor = null;
            ultraGridColumn60.Header.VisiblePosition = 8;
            ultraGridColumn60.Hidden = true;
            ultraGridColumn61.Header.Editor = null;
            ultraGridColumn61.Header.VisiblePosition = 9;
            ultraGridColumn61.Hidden = true;
            ultraGridColumn62.Header.Editor = null;
            ultraGridColumn62.Header.VisiblePosition = 10;
            ultraGridColumn62.Hidden = true;
            ultraGridColumn63.Header.Editor = null;
            ultraGridColumn63.Header.VisiblePosition = 11;
            ultraGridColumn63.Hidden = true;
            ultraGridColumn63.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridBand7.Columns.AddRange(new object[] {
            ultraGridColumn52,
            ultraGridColumn53,
            ultraGridColumn54,
            ultraGridColumn55,
            ultraGridColumn56,
            ultraGridColumn57,
            ultraGridColumn58,
            ultraGridColumn59,
            ultraGridColumn60,
            ultraGridColumn61,
            ultraGridColumn62,
            ultraGridColumn63});
            ultraGridGroup4.Key = "Group_Header";
            ultraGridGroup5.Key = "Group_Data";
            ultraGridBand7.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup4,
            ultraGridGroup5});
            ultraGridBand7.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand7.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand7.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand7.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.DemandControlInterfacePulseGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand7);
            this.DemandControlInterfacePulseGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.DemandControlInterfacePulseGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.DemandControlInterfacePulseGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.DemandControlInterfacePulseGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.DemandControlInterfacePulseGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance7.AlphaLevel = ((short)(240));
            appearance7.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.ActiveCellAppearance = appearance7;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance8.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.CellAppearance = appearance8;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.DemandControlInterfacePulseGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.DemandControlInterfacePulseGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.DemandControlInterfacePulseGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.DemandControlInterfacePulseGrid.DisplayLayout.UseFixedHeaders = true;
            this.DemandControlInterfacePulseGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.DemandControlInterfacePulseGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DemandControlInterfacePulseGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.DemandControlInterfacePulseGrid.Location = new System.Drawing.Point(0, 0);
            this.DemandControlInterfacePulseGrid.Name = "DemandControlInterfacePulseGrid";
            this.DemandControlInterfacePulseGrid.SheetKey = null;
            this.DemandControlInterfacePulseGrid.Size = new System.Drawing.Size(650, 245);
            this.DemandControlInterfacePulseGrid.TabIndex = 0;
            this.DemandControlInterfacePulseGrid.Text = "pulse";
            this.DemandControlInterfacePulseGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.DemandControlInterfacePulseGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // PulseViewModelBindingSource
            // 
            this.PulseViewModelBindingSource.DataSource = typeof(PulseViewModel);
            // 
            // DemandControlInterfacePulseGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.DemandControlInterfacePulseGrid);
            this.Name = "DemandControlInterfacePulseGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.DemandControlInterfacePulseGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PulseViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion Component Designer generated code
    }
}
