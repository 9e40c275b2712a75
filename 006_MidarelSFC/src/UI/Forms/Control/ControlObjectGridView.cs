/*
 * Presents the control objects of the settings' ControlCommunicationSetting in an Infragistics
 * grid, with one ControlObjectViewModel row per object. Initialize prepares the drop-down value
 * lists, the check box editors and the header label. SetValue then adds any objects from the
 * default settings that the stored list lacks, binds a fresh view-model array and hides rows
 * according to the SystemDefault ventilation flags. The row and cell handlers find a row's view
 * model through SourceItems by row index, so the grid rows must stay in the same order as the
 * bound array. Edited cells have their judge time bounded, and each edit raises the edited event.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel;
using static Midarel.SFC.Extensions.SettingsExtensions;
using static Midarel.SFC.Extensions.UltraGridCellExtensions;

namespace Midarel.SFC.UI.Forms.Control
{
	public partial class ControlObjectGridView : AbstractGridView
	{
		/* ---------------------------------------------------------------------- */
		#region フィールド

		/* ---------------------------------------------------------------------- */


        /* ---------------------------------------------------------------------- */
        #region 定数

        /// <summary>
        /// イベント判定時間の最大値を表します。
        /// </summary>
        private const int MaxJudgeTime = 255;

        /// <summary>
        /// イベント判定時間の最小値を表します。
        /// </summary>
        private const int MinJudgeTime = 0;

        #endregion

        /// <summary>
        /// Created by InitializeComponent, it owns the binding source and is released in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private BasicGrid ControlObjectGrid;
        private System.Windows.Forms.BindingSource ControlObjectViewModelBindingSource;

		#endregion



		/* ---------------------------------------------------------------------- */
		#region プロパティ

		/* ---------------------------------------------------------------------- */
        /// <summary>
        /// このコントロールがサポートしているグリッドを取得します。
        /// </summary>
        /// <returns>
        /// このコントロールがサポートしているグリッドを表す<see cref="BasicGrid" />。
        /// </returns>
        /// <value>
        /// データソースは変更することができません。
        /// </value>
        public override BasicGrid Grid
		{
			get
			{
				return ControlObjectGrid;
			}
		}

        /// <summary>
        /// 表示している内容を表す<see cref="ControlObjectViewModel" />の配列を取得します。
        /// </summary>
        /// <value>
        /// このフィールドは読み取り専用です。
        /// </value>
        private ControlObjectViewModel[] SourceItems
        {
            get
            {
                // Until SetValue binds an array, DataSource is the designer's BindingSource, so
                // this yields an empty array rather than null; indexing it then throws, and the
                // handlers catch and show that.
                return (Grid.DataSource as ControlObjectViewModel[]) ?? new ControlObjectViewModel[0];
            }
        }

        #endregion



		/* ---------------------------------------------------------------------- */
		#region 作成と破棄

		/* ---------------------------------------------------------------------- */
        /// <summary>
        /// <see cref="ControlObjectGridView" />クラスの新しいインスタンスを初期化します。
        /// </summary>
		public ControlObjectGridView()
		{
            // Visual Studioデザイナのサポートに必須です。
            InitializeComponent();

            // The handlers are wired only when InitializeComponent produced a grid.
            if (Grid == null) { return; }
            Grid.InitializeRow += Grid_InitializeRow;
            Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            // Leaving the grid ends edit mode so a pending cell edit is applied before other
            // controls read the settings.
            Grid.LostFocus += (_, __) => { Grid.PerformAction(UltraGridAction.ExitEditMode); };
            // Arrow keys pass through the filter below before reaching the base row-move logic.
            Grid.KeyDown += Grid_KeyDownForRowMove;
        }

        #endregion



		/* ---------------------------------------------------------------------- */
		#region イベント ハンドラ

		/* ---------------------------------------------------------------------- */
        /// <summary>
        /// <see cref="Grid" />の<see cref="InitializeRow" />イベントを処理します。
        /// </summary>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
		{
            try
            {
                Grid.BeginUpdate();
                // Cell states are set only on a row's first initialization; the finally block
                // still ends the update begun above.
                if (e.ReInitialize) { return; }

                // The row index matches the array index because the DataSource is the array that
                // SetValue builds in settings order.
                var o = SourceItems[e.Row.Index];

                switch (o.Objects)
                {
                    // The objects that take an event judge time (those that the default
                    // settings give one, see SettingUtility.InitializeSystemSetting).
                    case ControlObjects.Alarm:
                    case ControlObjects.ManeuveringState:
                    case ControlObjects.CommunicationErrorDIO:
                    case ControlObjects.NightLowNoiseRefer:
                    case ControlObjects.CommunicationErrorObject:
                    case ControlObjects.FilterSign:
                    case ControlObjects.TemperatureSettingRefer:
                    case ControlObjects.AirTemperature:
                        // 変更可能
                        break;
                    // Any object not listed above gets a disabled EventJudgeTime cell; for
                    // example, a VentilationMode row cannot edit it.
                    default:
                        e.Row.Cells["EventJudgeTime"].SetEnabled(false);
                        break;
                }

                switch (o.ObjectType)
                {
                    // AO/AV
                    case ControlObjectTypes.AO:
                    case ControlObjectTypes.AV:
                        break;
                    // For object types other than AO and AV, both LimitEnable cells are disabled
                    // and shown as blank rather than as greyed check boxes.
                    default:
                        setCellEditor("LimitEnableLow");
                        setCellEditor("LimitEnableHigh");
                        break;
                }

                return;
                // The local function closes over e, so it acts on the row being initialized.
                void setCellEditor(string columnKey)
                {
                    var s = e.Row.Cells[columnKey];
                    s.SetEnabled(false);
                    s.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
                    s.Appearance.ForeColorDisabled = Color.Transparent;
                }
            }
            catch (Exception ex)
            {
                // Errors are shown to the user instead of escaping from the grid event.
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        /// <summary>
        /// <see cref="Grid" />の<see cref="AfterCellUpdate" />イベントを処理します。
        /// </summary>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
		{
            try
            {
                Grid.BeginUpdate();
                var k = e.Cell.Column.Key;
                var o = SourceItems[e.Cell.Row.Index];
                if (k.IsKeyword("EventJudgeTime"))
                {
                    // The column's "nnn" mask accepts up to 999, for example 300, which lies above
                    // MaxJudgeTime, so WithIn is applied with the 255 and 0 bounds after each edit
                    // of this column.
                    o.EventJudgeTime = o.EventJudgeTime.WithIn(MaxJudgeTime, MinJudgeTime);
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
                // Because this call sits in finally, the edited event fires after every cell
                // update in any column, even when the block above failed.
                OnEdited(new EventArgs());
            }
        }

        /// <summary>
        /// FAULTもイベント通知・NORMAL通知等は方向キーでの移動不可能
        /// </summary>
		private void Grid_KeyDownForRowMove(object sender, KeyEventArgs e)
        {
            try
            {
                // While a cell is being edited, the arrow keys stay with its editor.
                if (Grid.HasInEditCell) { return; }
                // The index is -1 when no cell is active, and the key is then ignored.
                var o = Grid.ActiveCell.GetOrDefault(x => x.Column.Index, -1);
                if (o < 0) { return; }

                if (e.KeyCode == Keys.Up)
                {
                    // The layout stacks these check cells at OriginY 0, 2 and 4 within one row, so
                    // Up from a lower cell of a group returns here instead of reaching the row
                    // move.
                    if (Grid.GetColumn(o).Key.IsKeyword( new[] { "EventTransmitFAULT", "EventTransmitOFFNORMAL", "EventStateFAULT", "EventStateOFFNORMAL", "StatusFlagsFAULT", "LimitEnableHigh" })) { return; }
                }
                else if (e.KeyCode == Keys.Down)
                {
                    // Likewise, Down from an upper stacked cell of a group returns without
                    // changing rows.
                    if (Grid.GetColumn(o).Key.IsKeyword( new[] { "EventTransmitNORMAL", "EventTransmitOFFNORMAL", "EventStateNORMAL", "EventStateOFFNORMAL", "StatusFlagsINALARM", "LimitEnableLow" })) { return; }
                }
                
                base.Grid_KeyDownForRowMove(sender, e);
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        #endregion



		/* ---------------------------------------------------------------------- */
		#region メソッド

		/* ---------------------------------------------------------------------- */
        /// <summary>
        /// <see cref="ControlObjectGridView" />コントロールを初期化します。
        /// </summary>
        /// <param name="message"><see cref="MessageManager" />クラスの新しいインスタンス。</param>
        /// <param name="parameter"><see cref="Parameter" />クラスの新しいインスタンス。</param>
        /// <param name="settings">
        /// <see cref="Midarel.Entity.Settings" />クラスの新しいインスタンス。</param>
        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
		{
			base.Initialize(message, parameter, settings);
			// The three drop-down columns get value lists built from the ControlObjects,
			// ControlObjectTypes and Permissions enums.
			InitializeDropDownList();
            InitializeCheckEditor();
            AddNoHeaderLabel();
        }

        /// <summary>
        /// 非表示行を可視化する際（システム設定変更時）に必要な作業を行う。
        /// </summary>
        public void SetHiddenRows()
        {
            // Re-evaluates the hidden flags on the rows already bound, without rebinding, after
            // the SystemDefault flags change.
            TryBeginUpdate(UpdateHiddenRows);
        }

		/// <summary>
		///    全設定を初期化を行います
		/// </summary>
		public void InitializeAllSettings()
		{
			// A fresh default settings object is built, and only its control object list is
			// copied; other settings keep their values.
			var dummy = Settings.MakeDefaultSetting();
			//　制御
			Settings.ControlCommunicationSetting.Objects.Clear();
			Settings.ControlCommunicationSetting.Objects.AddRange(dummy.ControlCommunicationSetting.Objects);

			// SetValue rebinds the grid, and its merge step then finds equal counts and returns.
			SetValue();
		}

        /// <summary>
        /// ドロップダウンリストの初期化処理を行います。
        /// </summary>
		private void InitializeDropDownList()
		{
			Grid.SetAllValueListHeight();
			Grid.SetValueListType<ControlObjects>("Objects");
			Grid.SetValueListType<ControlObjectTypes>("ObjectType");
			Grid.SetValueListType<Permissions>("CovOnOff");
		}

        /// <summary>
        /// イベント通知・LimitEnable等のエディタを初期化します。
        /// </summary>
        private void InitializeCheckEditor()
        {
            setEdtior("EventTransmitNORMAL");
            setEdtior("EventTransmitOFFNORMAL");
            setEdtior("EventTransmitFAULT");
            setEdtior("EventStateNORMAL");
            setEdtior("EventStateOFFNORMAL");
            setEdtior("EventStateFAULT");
            setEdtior("StatusFlagsINALARM");
            setEdtior("StatusFlagsFAULT");
            setEdtior("LimitEnableLow");
            setEdtior("LimitEnableHigh");
            return;
            void setEdtior(string columnKey)
            {
                var c = Grid.GetColumn(columnKey);

                // The editor is cloned so that each column has its own instance. The clone shows
                // the header caption beside the box, aligned left, because LabelPosition None
                // hides these columns' labels.
                if (c.Editor is Infragistics.Win.CheckEditor s)
                {
                    var d = s.Clone(s.DefaultOwner) as Infragistics.Win.CheckEditor;
                    d.Text = c.Header.Caption;
                    d.CheckAlign = ContentAlignment.MiddleLeft;
                    c.Editor = d;
                }
            }
        }

        /// <summary>
        /// バージョンアップによる差分の設定を更新する。
        /// </summary>
        private void UpdateDifferentialSetting()
        {
            // Only the counts are compared. For example, 20 stored objects against 20 defaults
            // return at once, even if one object differs.
            var d = Settings.MakeDefaultSetting();

            // バージョンアップによる差分の設定を更新する
            if (Settings.ControlCommunicationSetting.Objects.Count == d.ControlCommunicationSetting.Objects.Count)
            {
                // 完全一致
                return;
            }

            // 存在しない項目を新規追加する
            d.ControlCommunicationSetting.Objects.Where(s => !Settings.ControlCommunicationSetting.Objects.Any(x => x.Objects == s.Objects)).Iterate(s =>
            {
                // Defaults are matched by their Objects value, and the default's own instances are
                // appended.
                Settings.ControlCommunicationSetting.Objects.Add(s);
            });
            // Sorting puts appended objects back among the others, using the element type's
            // ordering.
            Settings.ControlCommunicationSetting.Objects.Sort();
        }


        /// <summary>
        /// コントロールに値をセットする。The objects that a newer version adds are added to the
        /// settings first, then the grid shows every control object of the settings.
        /// </summary>
        public override void SetValue()
        {
            TryBeginUpdate(() =>
            {
                UpdateDifferentialSetting();
                // Each settings object gets its own view model, and the array order fixes the row
                // order that SourceItems relies on.
                Grid.DataSource = Settings.ControlCommunicationSetting.Objects.Select(o => new ControlObjectViewModel(o)).ToArray();
                // Hiding must follow binding, since the rows exist only once the DataSource is
                // set.
                UpdateHiddenRows();
            });
        }

        /// <summary>
        /// Hides the ventilation objects that the system defaults do not offer, and shows the others.
        /// </summary>
        private void UpdateHiddenRows()
        {
            // Read once, so every row indexes the same array.
            var sources = SourceItems;
            Grid.GetDataRows().Iterate(r =>
            {
                switch (sources[r.Index].Objects)
                {
                    case ControlObjects.VentilationModeRefer:
                    case ControlObjects.VentilationMode:
                        r.Hidden = !SystemDefault.AllowControlObjectVentilationMode;
                        break;
                    case ControlObjects.VentilationCapacityRefer:
                    case ControlObjects.VentilationCapacity:
                        r.Hidden = !SystemDefault.AllowControlObjectVentilationCapacity;
                        break;
                    case ControlObjects.VentilationOperationRefer:
                    case ControlObjects.VentilationOperation:
                        r.Hidden = !SystemDefault.AllowControlObjectVentilationOperation;
                        break;
                    default:
                        // All other objects are shown, so a row hidden by an earlier call becomes
                        // visible again.
                        r.Hidden = false;
                        break;
                }
            });
        }

        /// <summary>
        ///  室内機ごとの条件に合致しているか
        /// </summary>
        private bool tk( IndoorSetting x) => x.IsStandardTccLink(Settings);


        #endregion



        /* ---------------------------------------------------------------------- */
        #region 作成と破棄

        /* ---------------------------------------------------------------------- */
        /// <summary>
        /// このコンポーネントで使用されているすべてのリソースをクリーンアップします。
        /// </summary>
        /// <param name="disposing">
        /// マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // components is released only on an explicit dispose, never from a finalizer call.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。
        /// このメソッドの内容をコード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ControlObjectViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn107 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Objects");
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn108 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ObjectType");
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn109 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventTransmitNORMAL");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn110 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventTransmitOFFNORMAL");
            Infragistics.Win.Appearance appearance27 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn111 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventTransmitFAULT");
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn112 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventJudgeTime");
            Infragistics.Win.Appearance appearance29 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn113 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CovOnOff");
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn114 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventStateNORMAL");
            Infragistics.Win.Appearance appearance31 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn115 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventStateOFFNORMAL");
            Infragistics.Win.Appearance appearance33 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn116 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventStateFAULT");
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn117 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("StatusFlagsINALARM");
            Infragistics.Win.Appearance appearance35 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn118 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("StatusFlagsFAULT");
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn119 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LimitEnableLow");
            Infragistics.Win.Appearance appearance37 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn120 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LimitEnableHigh");
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn121 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventPriority");
            Infragistics.Win.Appearance appearance39 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn122 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Blank_StatusFlags", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn123 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Blank_LimitEnable", 1);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_EventTransmit", 27107452);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup2 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_EventState", 27107453);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup3 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_StatusFlags", 27107454);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup4 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_LimitEnable", 27107455);
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance41 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance43 = new Infragistics.Win.Appearance();
            this.ControlObjectGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.ControlObjectViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ControlObjectGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlObjectViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // ControlObjectGrid
            // 
            this.ControlObjectGrid.DataSource = this.ControlObjectViewModelBindingSource;
            appearance32.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.ControlObjectGrid.DisplayLayout.Appearance = appearance32;
            ultraGridColumn107.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance42.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance42.TextVAlignAsString = "Middle";
            ultraGridColumn107.CellAppearance = appearance42;
            ultraGridColumn107.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn107.Header.Editor = null;
            ultraGridColumn107.Header.VisiblePosition = 0;
            ultraGridColumn107.MinWidth = 70;
            ultraGridColumn107.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn107.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn107.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 55);
            ultraGridColumn107.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn107.RowLayoutColumnInfo.SpanY = 6;
            ultraGridColumn107.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn107.Width = 100;
            ultraGridColumn108.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance25.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance25.TextVAlignAsString = "Middle";
            ultraGridColumn108.CellAppearance = appearance25;
            ultraGridColumn108.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn108.Header.Editor = null;
            ultraGridColumn108.Header.VisiblePosition = 1;
            ultraGridColumn108.MinWidth = 50;
            ultraGridColumn108.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn108.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn108.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 55);
            ultraGridColumn108.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn108.RowLayoutColumnInfo.SpanY = 6;
            ultraGridColumn108.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance26.TextVAlignAsString = "Middle";
            ultraGridColumn109.CellAppearance = appearance26;
            ultraGridColumn109.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn109.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn109.Header.Editor = null;
            ultraGridColumn109.Header.VisiblePosition = 2;
            ultraGridColumn109.MinWidth = 50;
            ultraGridColumn109.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn109.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn109.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn109.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn109.RowLayoutColumnInfo.ParentGroupKey = "Group_EventTransmit";
            ultraGridColumn109.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn109.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn109.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn109.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn109.Width = 100;
            appearance27.TextVAlignAsString = "Middle";
            ultraGridColumn110.CellAppearance = appearance27;
            ultraGridColumn110.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn110.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn110.Header.Editor = null;
            ultraGridColumn110.Header.VisiblePosition = 3;
            ultraGridColumn110.MinWidth = 50;
            ultraGridColumn110.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn110.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn110.RowLayoutColumnInfo.OriginY = 2;
            ultraGridColumn110.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn110.RowLayoutColumnInfo.ParentGroupKey = "Group_EventTransmit";
            ultraGridColumn110.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 18);
            ultraGridColumn110.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn110.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn110.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn110.Width = 100;
            appearance28.TextVAlignAsString = "Middle";
            ultraGridColumn111.CellAppearance = appearance28;
            ultraGridColumn111.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn111.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn111.Header.Editor = null;
            ultraGridColumn111.Header.VisiblePosition = 4;
            ultraGridColumn111.MinWidth = 50;
            ultraGridColumn111.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn111.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn111.RowLayoutColumnInfo.OriginY = 4;
            ultraGridColumn111.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn111.RowLayoutColumnInfo.ParentGroupKey = "Group_EventTransmit";
            ultraGridColumn111.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 18);
            ultraGridColumn111.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn111.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn111.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn111.Width = 100;
            appearance29.TextVAlignAsString = "Middle";
            ultraGridColumn112.CellAppearance = appearance29;
            ultraGridColumn112.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn112.Header.Editor = null;
            ultraGridColumn112.Header.VisiblePosition = 5;
            ultraGridColumn112.MaskInput = "nnn";
            ultraGridColumn112.MaxLength = 3;
            ultraGridColumn112.MinLength = 1;
            ultraGridColumn112.MinWidth = 50;
            ultraGridColumn112.PromptChar = ' ';
            ultraGridColumn112.RowLayoutColumnInfo.OriginX = 6;
            ultraGridColumn112.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn112.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 55);
            ultraGridColumn112.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn112.RowLayoutColumnInfo.SpanY = 6;
            ultraGridColumn112.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDown;
            appearance30.TextVAlignAsString = "Middle";
            ultraGridColumn113.CellAppearance = appearance30;
            ultraGridColumn113.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn113.Header.Editor = null;
            ultraGridColumn113.Header.VisiblePosition = 6;
            ultraGridColumn113.MinWidth = 50;
            ultraGridColumn113.RowLayoutColumnInfo.OriginX = 8;
            ultraGridColumn113.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn113.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 55);
            ultraGridColumn113.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn113.RowLayoutColumnInfo.SpanY = 6;
            ultraGridColumn113.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance31.TextVAlignAsString = "Middle";
            ultraGridColumn114.CellAppearance = appearance31;
            ultraGridColumn114.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn114.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn114.Header.Editor = null;
            ultraGridColumn114.Header.VisiblePosition = 7;
            ultraGridColumn114.MinWidth = 50;
            ultraGridColumn114.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn114.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn114.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn114.RowLayoutColumnInfo.ParentGroupIndex = 1;
            ultraGridColumn114.RowLayoutColumnInfo.ParentGroupKey = "Group_EventState";
            ultraGridColumn114.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn114.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn114.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn114.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn114.Width = 100;
            appearance33.TextVAlignAsString = "Middle";
            ultraGridColumn115.CellAppearance = appearance33;
            ultraGridColumn115.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn115.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn115.Header.Editor = null;
            ultraGridColumn115.Header.VisiblePosition = 8;
            ultraGridColumn115.MinWidth = 50;
            ultraGridColumn115.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn115.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn115.RowLayoutColumnInfo.OriginY = 2;
            ultraGridColumn115.RowLayoutColumnInfo.ParentGroupIndex = 1;
            ultraGridColumn115.RowLayoutColumnInfo.ParentGroupKey = "Group_EventState";
            ultraGridColumn115.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn115.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn115.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn115.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn115.Width = 100;
            appearance34.TextVAlignAsString = "Middle";
            ultraGridColumn116.CellAppearance = appearance34;
            ultraGridColumn116.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn116.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn116.Header.Editor = null;
            ultraGridColumn116.Header.VisiblePosition = 9;
            ultraGridColumn116.MinWidth = 50;
            ultraGridColumn116.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn116.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn116.RowLayoutColumnInfo.OriginY = 4;
            ultraGridColumn116.RowLayoutColumnInfo.ParentGroupIndex = 1;
            ultraGridColumn116.RowLayoutColumnInfo.ParentGroupKey = "Group_EventState";
            ultraGridColumn116.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn116.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn116.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn116.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn116.Width = 100;
            appearance35.TextVAlignAsString = "Middle";
            ultraGridColumn117.CellAppearance = appearance35;
            ultraGridColumn117.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn117.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn117.Header.Editor = null;
            ultraGridColumn117.Header.VisiblePosition = 10;
            ultraGridColumn117.MinWidth = 50;
            ultraGridColumn117.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn117.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn117.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn117.RowLayoutColumnInfo.ParentGroupIndex = 2;
            ultraGridColumn117.RowLayoutColumnInfo.ParentGroupKey = "Group_StatusFlags";
            ultraGridColumn117.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn117.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn117.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn117.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn117.Width = 90;
            appearance36.TextVAlignAsString = "Middle";
            ultraGridColumn118.CellAppearance = appearance36;
            ultraGridColumn118.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn118.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn118.Header.Editor = null;
            ultraGridColumn118.Header.VisiblePosition = 11;
            ultraGridColumn118.MinWidth = 50;
            ultraGridColumn118.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn118.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn118.RowLayoutColumnInfo.OriginY = 2;
            ultraGridColumn118.RowLayoutColumnInfo.ParentGroupIndex = 2;
            ultraGridColumn118.RowLayoutColumnInfo.ParentGroupKey = "Group_StatusFlags";
            ultraGridColumn118.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn118.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn118.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn118.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn118.Width = 90;
            appearance37.TextVAlignAsString = "Middle";
            ultraGridColumn119.CellAppearance = appearance37;
            ultraGridColumn119.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn119.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn119.Header.Editor = null;
            ultraGridColumn119.Header.VisiblePosition = 12;
            ultraGridColumn119.MinWidth = 50;
            ultraGridColumn119.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn119.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn119.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn119.RowLayoutColumnInfo.ParentGroupIndex = 3;
            ultraGridColumn119.RowLayoutColumnInfo.ParentGroupKey = "Group_LimitEnable";
            ultraGridColumn119.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn119.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn119.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn119.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn119.Width = 90;
            appearance38.TextVAlignAsString = "Middle";
            ultraGridColumn120.CellAppearance = appearance38;
            ultraGridColumn120.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.Edit;
            ultraGridColumn120.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn120.Header.Editor = null;
            ultraGridColumn120.Header.VisiblePosition = 13;
            ultraGridColumn120.MinWidth = 50;
            ultraGridColumn120.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn120.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn120.RowLayoutColumnInfo.OriginY = 2;
            ultraGridColumn120.RowLayoutColumnInfo.ParentGroupIndex = 3;
            ultraGridColumn120.RowLayoutColumnInfo.ParentGroupKey = "Group_LimitEnable";
            ultraGridColumn120.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 19);
            ultraGridColumn120.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn120.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn120.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.CheckBox;
            ultraGridColumn120.Width = 90;
            appearance39.TextHAlignAsString = "Right";
            appearance39.TextVAlignAsString = "Middle";
            ultraGridColumn121.CellAppearance = appearance39;
            ultraGridColumn121.Header.Editor = null;
            ultraGridColumn121.Header.VisiblePosition = 14;
            ultraGridColumn121.MaxValue = 255;
            ultraGridColumn121.MinValue = 0;
            ultraGridColumn121.MinWidth = 50;
            ultraGridColumn121.PromptChar = ' ';
            ultraGridColumn121.RowLayoutColumnInfo.OriginX = 16;
            ultraGridColumn121.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn121.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(0, 57);
            ultraGridColumn121.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn121.RowLayoutColumnInfo.SpanY = 6;
            ultraGridColumn121.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Integer;
            ultraGridColumn122.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn122.Header.Editor = null;
            ultraGridColumn122.Header.VisiblePosition = 15;
            ultraGridColumn122.MinWidth = 50;
            ultraGridColumn122.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn122.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn122.RowLayoutColumnInfo.OriginY = 4;
            ultraGridColumn122.RowLayoutColumnInfo.ParentGroupIndex = 2;
            ultraGridColumn122.RowLayoutColumnInfo.ParentGroupKey = "Group_StatusFlags";
            ultraGridColumn122.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn122.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn122.Width = 90;
            ultraGridColumn123.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn123.Header.Editor = null;
            ultraGridColumn123.Header.VisiblePosition = 16;
            ultraGridColumn123.MinWidth = 50;
            ultraGridColumn123.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            ultraGridColumn123.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn123.RowLayoutColumnInfo.OriginY = 4;
            ultraGridColumn123.RowLayoutColumnInfo.ParentGroupIndex = 3;
            ultraGridColumn123.RowLayoutColumnInfo.ParentGroupKey = "Group_LimitEnable";
            ultraGridColumn123.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn123.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn123.Width = 90;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn107,
            ultraGridColumn108,
            ultraGridColumn109,
            ultraGridColumn110,
            ultraGridColumn111,
            ultraGridColumn112,
            ultraGridColumn113,
            ultraGridColumn114,
            ultraGridColumn115,
            ultraGridColumn116,
            ultraGridColumn117,
            ultraGridColumn118,
            ultraGridColumn119,
            ultraGridColumn120,
            ultraGridColumn121,
            ultraGridColumn122,
            ultraGridColumn123});
            ultraGridGroup1.Key = "Group_EventTransmit";
            ultraGridGroup1.RowLayoutGroupInfo.OriginX = 4;
            ultraGridGroup1.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup1.RowLayoutGroupInfo.SpanX = 2;
            ultraGridGroup1.RowLayoutGroupInfo.SpanY = 8;
            ultraGridGroup2.Key = "Group_EventState";
            ultraGridGroup2.RowLayoutGroupInfo.OriginX = 10;
            ultraGridGroup2.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup2.RowLayoutGroupInfo.SpanX = 2;
            ultraGridGroup2.RowLayoutGroupInfo.SpanY = 8;
            ultraGridGroup3.Key = "Group_StatusFlags";
            ultraGridGroup3.RowLayoutGroupInfo.OriginX = 12;
            ultraGridGroup3.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup3.RowLayoutGroupInfo.SpanX = 2;
            ultraGridGroup3.RowLayoutGroupInfo.SpanY = 8;
            ultraGridGroup4.Key = "Group_LimitEnable";
            ultraGridGroup4.RowLayoutGroupInfo.OriginX = 14;
            ultraGridGroup4.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup4.RowLayoutGroupInfo.SpanX = 2;
            ultraGridGroup4.RowLayoutGroupInfo.SpanY = 8;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup1,
            ultraGridGroup2,
            ultraGridGroup3,
            ultraGridGroup4});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance40.TextHAlignAsString = "Center";
            appearance40.TextVAlignAsString = "Middle";
            ultraGridBand1.Override.RowSelectorAppearance = appearance40;
            ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            ultraGridBand1.Override.RowSelectorWidth = 30;
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            this.ControlObjectGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.ControlObjectGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ControlObjectGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.ControlObjectGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.ControlObjectGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ControlObjectGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance41.AlphaLevel = ((short)(240));
            appearance41.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ControlObjectGrid.DisplayLayout.Override.ActiveCellAppearance = appearance41;
            this.ControlObjectGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.ControlObjectGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ControlObjectGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.ControlObjectGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ControlObjectGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ControlObjectGrid.DisplayLayout.Override.AllowRowLayoutLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            this.ControlObjectGrid.DisplayLayout.Override.AllowRowLayoutLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.Width;
            appearance43.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ControlObjectGrid.DisplayLayout.Override.CellAppearance = appearance43;
            this.ControlObjectGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ControlObjectGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.XPThemed;
            this.ControlObjectGrid.DisplayLayout.Override.MaxSelectedCells = 0;
            this.ControlObjectGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.ControlObjectGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ControlObjectGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ControlObjectGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ControlObjectGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Show;
            this.ControlObjectGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlObjectGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlObjectGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlObjectGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ControlObjectGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ControlObjectGrid.DisplayLayout.UseFixedHeaders = true;
            this.ControlObjectGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ControlObjectGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ControlObjectGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ControlObjectGrid.Location = new System.Drawing.Point(0, 0);
            this.ControlObjectGrid.Name = "ControlObjectGrid";
            this.ControlObjectGrid.SheetKey = null;
            this.ControlObjectGrid.Size = new System.Drawing.Size(650, 245);
            this.ControlObjectGrid.TabIndex = 0;
            this.ControlObjectGrid.Text = "c_object";
            this.ControlObjectGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.ControlObjectGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // ControlObjectViewModelBindingSource
            // 
            this.ControlObjectViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.ControlObjectViewModel);
            // 
            // ControlObjectGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.ControlObjectGrid);
            this.Name = "ControlObjectGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.ControlObjectGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlObjectViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
