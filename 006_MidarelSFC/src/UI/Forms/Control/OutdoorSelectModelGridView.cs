/*
 * A user control that lists outdoor unit capacity models in a single-row-select grid and reports
 * the chosen model. SetValue loads the capacities for a unit type, sorts and filters them, then
 * binds the result as an OutdoorCapacity array. SelectedCapacity, the double-click handler and
 * SetActiveRow all map a grid row back to its model through the row's ListIndex into that same
 * array. Until SetValue has bound an array, SourceItems returns an empty array, so those lookups
 * have nothing to find.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

using VALRIVIA.Framework.UI.Forms.Control;

using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;

using UnitTypes = Midarel.UnitTypes;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 室外機モデル選択グリッドを扱うクラスです。
    /// </summary>
    public class OutdoorSelectModelGridView : AbstractGridView
    {
        #region Private Fields

        /// <summary>
        /// Owns the binding source, so Dispose releases both together.
        /// </summary>
        private IContainer components;
        private BasicGrid OutdoorModelsGrid;
        /// <summary>
        /// The grid's design-time data source, typed to OutdoorCapacity so the designer columns
        /// exist; SetValue replaces it with an array.
        /// </summary>
        private BindingSource OutdoorCapacityBindingSource;
        #endregion

        #region Public Properties

        /// <summary>
        /// 室外機モデル選択グリッドを取得します。
        /// </summary>
        public override BasicGrid Grid => OutdoorModelsGrid;

        /// <summary>
        /// 室外機モデル（能力）を取得します。
        /// </summary>
        public OutdoorCapacity SelectedCapacity => Grid.ActiveRow is null ? null : this.SourceItems[Grid.ActiveRow.ListIndex];

        /// <summary>
        /// 室外機モデリスト（能力別のリスト）を取得します。
        /// </summary>
        private OutdoorCapacity[] SourceItems => Grid.DataSource as OutdoorCapacity[] ?? new OutdoorCapacity[0];

        #endregion

        #region Public Constructors

        /// <summary>
        /// <see cref="OutdoorSelectModelGridView"/> クラスのインスタンスを作成します。
        /// </summary>
        public OutdoorSelectModelGridView()
        {
            this.InitializeComponent();
            // Subscribed after InitializeComponent because Grid returns OutdoorModelsGrid, which
            // is null until that call creates it.
            Grid.DoubleClickCell += this.Grid_DoubleClickCell;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// セルがダブルクリックされたイベントを処理します。
        /// </summary>
        private void Grid_DoubleClickCell(object sender, DoubleClickCellEventArgs e)
        {
            try
            {
                // The row's ListIndex is its position in the bound array; for example, a row with
                // ListIndex 2 yields SourceItems[2], whatever the displayed order is.
                var capacity = this.SourceItems[e.Cell.Row.ListIndex];
                // Any exception from the lookup or from the raised event's handlers is shown
                // through ShowException instead of propagating.
                this.OnCellDoubleClick(new SelectRowDataEventArgs(capacity));
            }
            catch (Exception ex)
            {
                // 想定内のエラー
                this.ShowException(ex);
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// グリッドを初期化します。
        /// </summary>
        /// <param name="parameter">パラメータ</param>
        /// <param name="message">メッセージマネージャ</param>
        public void Initialize(Midarel.SFC.Entity.Parameter parameter, MessageManager message)
        {
            // The base method takes the arguments in the opposite order to this method.
            base.Initialize(message, parameter);
            this.AddNoHeaderLabel();
        }

        /// <summary>
        /// グリッドに値を設定します。
        /// </summary>
        /// <param name="type">室外機いずれのタイプを選択するか</param>
        /// <param name="useCapacityEquipment">能力換算機器を含むかどうかを示す値。true-含む。false-含まない。</param>
        /// <param name="filterText">フィルタ文字</param>
        /// <param name="filterUnits">フィルタする割合</param>
        public void SetValue(Midarel.UnitTypes type, bool useCapacityEquipment, string filterText, int filterUnits = 0)
        {
            try
            {
                // Paired with EndUpdate in the finally block, so the grid resumes drawing even
                // when loading throws.
                Grid.BeginUpdate();

                List<OutdoorCapacity> outdoor = Parameter.GetOutdoorCapacites(type);
                // Sorting comes before filtering, so the rows keep series order.
                // useCapacityEquipment changes the sort order, and capacity models are dropped on
                // the next line unless it is true.
                outdoor.Sort(new CompareOutdoorSeriesNo(useCapacityEquipment));

                var target = outdoor.Where(x => useCapacityEquipment || x.IsCapacityModel == false);

                // フィルタリング
                target = string.IsNullOrWhiteSpace(filterText) ? target : target.Where(x => x.Name.HasKeyIndexOf(filterText));
                // A value of 0 means no unit-count filter; with 2, only models whose CombinedModel
                // has exactly two entries remain.
                target = filterUnits == 0 ? target : target.Where(x => x.CombinedModel.Count == filterUnits);

                // ToArray materialises the lazy query; SourceItems casts DataSource to
                // OutdoorCapacity[], so any other type would make every row lookup see an empty
                // array.
                Grid.DataSource = target.ToArray();

                // 上端の行をActiveに設定
                Grid.ActiveRow = Grid.Rows.GetRowAtVisibleIndex(0);

                // Selectedを反映
                Grid.SetSelectedActiveRow();
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        /// <summary> 
        /// 渡された室外機へ、ActiveRowを設定する。 
        /// 渡された室外機がない場合、一番上の行をActiveにする。 
        /// </summary> 
        /// <param name="capacity">能力</param> 
        public void SetActiveRow(OutdoorCapacity capacity)
        {
            try
            {
                this.Grid.BeginUpdate();

                // The array is read once here and reused by the row-matching lambda below. A row
                // matches when its ListIndex entry equals the given capacity; otherwise the top
                // visible row becomes active.
                var source = SourceItems;

                // 渡された室外機と一致する行があればその行をActiveにする
                // なければ、先頭の行をActiveにする
                Grid.ActiveRow = Grid.GetDataRows(false).FirstOrDefault(r => source[r.ListIndex] == capacity) ?? Grid.Rows.GetRowAtVisibleIndex(0);

                // The selection is moved to follow the new active row, the same as at the end of
                // SetValue.
                Grid.SetSelectedActiveRow();
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        #endregion

        #region Protected Methods

        /// <summary>
        /// コンポーネントが使用しているすべてのリソースをクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージャリソースが破棄される場合は true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            // The container is released only on an explicit dispose, not from a finalizer.
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Builds the layout: one band of OutdoorCapacity columns with most hidden, and two child
        /// bands (CombinedModel, NotConnectableIndoorModel) hidden under a single-band view. A
        /// click selects the whole row, only one row can be selected, and rows have a fixed height.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            UltraGridBand ultraGridBand1 = new UltraGridBand("OutdoorCapacity", -1);
            UltraGridColumn ultraGridColumn1 = new UltraGridColumn("No");
            UltraGridColumn ultraGridColumn2 = new UltraGridColumn("UnitType");
            UltraGridColumn ultraGridColumn3 = new UltraGridColumn("CapacityType");
            UltraGridColumn ultraGridColumn4 = new UltraGridColumn("Name");
            UltraGridColumn ultraGridColumn5 = new UltraGridColumn("CapacityRank");
            UltraGridColumn ultraGridColumn6 = new UltraGridColumn("HorsePower");
            UltraGridColumn ultraGridColumn7 = new UltraGridColumn("CoolingCapacity");
            UltraGridColumn ultraGridColumn8 = new UltraGridColumn("HeatingCapacity");
            UltraGridColumn ultraGridColumn9 = new UltraGridColumn("MaxConnection");
            UltraGridColumn ultraGridColumn10 = new UltraGridColumn("CombinedModel");
            UltraGridColumn ultraGridColumn11 = new UltraGridColumn("Heater1");
            UltraGridColumn ultraGridColumn12 = new UltraGridColumn("Heater2");
            UltraGridColumn ultraGridColumn13 = new UltraGridColumn("Heater3");
            UltraGridColumn ultraGridColumn15 = new UltraGridColumn("CrankcaseHeaterNo");
            UltraGridColumn ultraGridColumn16 = new UltraGridColumn("CrankcaseHeaterCapacity");
            UltraGridColumn ultraGridColumn17 = new UltraGridColumn("UnitCount");
            UltraGridColumn ultraGridColumn18 = new UltraGridColumn("ShippedRefrigerant");
            UltraGridColumn ultraGridColumn19 = new UltraGridColumn("ApplicableRefrigerant");
            UltraGridColumn ultraGridColumn20 = new UltraGridColumn("MaximumAdditionalRefrigerant");
            UltraGridColumn ultraGridColumn21 = new UltraGridColumn("RefrigerantCompensation");
            UltraGridColumn ultraGridColumn22 = new UltraGridColumn("RefrigerantCoefficient");
            UltraGridColumn ultraGridColumn23 = new UltraGridColumn("EquationType");
            UltraGridColumn ultraGridColumn25 = new UltraGridColumn("HeatingEquationType");
            UltraGridColumn ultraGridColumn26 = new UltraGridColumn("ManagementNo");
            UltraGridColumn ultraGridColumn27 = new UltraGridColumn("Image");
            UltraGridColumn ultraGridColumn28 = new UltraGridColumn("Metafile");
            UltraGridColumn ultraGridColumn29 = new UltraGridColumn("SetLevel");
            UltraGridColumn ultraGridColumn30 = new UltraGridColumn("Manufacturer");
            UltraGridColumn ultraGridColumn31 = new UltraGridColumn("MinimumCircuit");
            UltraGridColumn ultraGridColumn32 = new UltraGridColumn("CoolingRunningCurrent");
            UltraGridColumn ultraGridColumn33 = new UltraGridColumn("HeatingRunningCurrent");
            UltraGridColumn ultraGridColumn34 = new UltraGridColumn("OvercurrentProtection");
            UltraGridColumn ultraGridColumn35 = new UltraGridColumn("PhaseSystem");
            UltraGridColumn ultraGridColumn36 = new UltraGridColumn("Priority");
            UltraGridColumn ultraGridColumn37 = new UltraGridColumn("NotConnectableIndoorModel");
            UltraGridColumn ultraGridColumn38 = new UltraGridColumn("IsDiscontinued");
            UltraGridColumn ultraGridColumn39 = new UltraGridColumn("TccLinkDecisionType");
            UltraGridColumn ultraGridColumn40 = new UltraGridColumn("IsCoolingOnly");
            UltraGridColumn ultraGridColumn41 = new UltraGridColumn("IsStandardModel");
            UltraGridColumn ultraGridColumn42 = new UltraGridColumn("IsUserModel");
            UltraGridColumn ultraGridColumn43 = new UltraGridColumn("IsGeneralModel");
            UltraGridColumn ultraGridColumn44 = new UltraGridColumn("IsCapacityModel");
            UltraGridBand ultraGridBand2 = new UltraGridBand("CombinedModel", 0);
            UltraGridColumn ultraGridColumn45 = new UltraGridColumn("Value");
            UltraGridBand ultraGridBand3 = new UltraGridBand("NotConnectableIndoorModel", 0);
            UltraGridColumn ultraGridColumn46 = new UltraGridColumn("Value");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            this.OutdoorModelsGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.OutdoorCapacityBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorModelsGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorCapacityBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // OutdoorModelsGrid
            // 
            this.OutdoorModelsGrid.DataSource = this.OutdoorCapacityBindingSource;
            appearance3.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.OutdoorModelsGrid.DisplayLayout.Appearance = appearance3;
            this.OutdoorModelsGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.Hidden = true;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.Hidden = true;
            ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.Hidden = true;
            ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.Hidden = true;
            ultraGridColumn6.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.Hidden = true;
            ultraGridColumn7.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.Hidden = true;
            ultraGridColumn8.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn8.Header.Editor = null;
            ultraGridColumn8.Header.VisiblePosition = 7;
            ultraGridColumn8.Hidden = true;
            ultraGridColumn9.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn9.Header.Editor = null;
            ultraGridColumn9.Header.VisiblePosition = 8;
            ultraGridColumn9.Hidden = true;
            ultraGridColumn10.Header.Editor = null;
            ultraGridColumn10.Header.VisiblePosition = 40;
            ultraGridColumn11.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn11.Header.Editor = null;
            ultraGridColumn11.Header.VisiblePosition = 9;
            ultraGridColumn11.Hidden = true;
            ultraGridColumn12.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.Header.VisiblePosition = 10;
            ultraGridColumn12.Hidden = true;
            ultraGridColumn13.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn13.Header.Editor = null;
            ultraGridColumn13.Header.VisiblePosition = 11;
            ultraGridColumn13.Hidden = true;
            ultraGridColumn15.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.Header.VisiblePosition = 12;
            ultraGridColumn15.Hidden = true;
            ultraGridColumn16.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.Header.VisiblePosition = 13;
            ultraGridColumn16.Hidden = true;
            ultraGridColumn17.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn17.Header.Editor = null;
            ultraGridColumn17.Header.VisiblePosition = 14;
            ultraGridColumn17.Hidden = true;
            ultraGridColumn18.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn18.Header.Editor = null;
            ultraGridColumn18.Header.VisiblePosition = 15;
            ultraGridColumn18.Hidden = true;
            ultraGridColumn19.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn19.Header.Editor = null;
            ultraGridColumn19.Header.VisiblePosition = 16;
            ultraGridColumn19.Hidden = true;
            ultraGridColumn20.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn20.Header.Editor = null;
            ultraGridColumn20.Header.VisiblePosition = 17;
            ultraGridColumn20.Hidden = true;
            ultraGridColumn21.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn21.Header.Editor = null;
            ultraGridColumn21.Header.VisiblePosition = 18;
            ultraGridColumn21.Hidden = true;
            ultraGridColumn22.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn22.Header.Editor = null;
            ultraGridColumn22.Header.VisiblePosition = 19;
            ultraGridColumn22.Hidden = true;
            ultraGridColumn23.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn23.Header.Editor = null;
            ultraGridColumn23.Header.VisiblePosition = 20;
            ultraGridColumn23.Hidden = true;
            ultraGridColumn25.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn25.Header.Editor = null;
            ultraGridColumn25.Header.VisiblePosition = 21;
            ultraGridColumn25.Hidden = true;
            ultraGridColumn26.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn26.Header.Editor = null;
            ultraGridColumn26.Header.VisiblePosition = 22;
            ultraGridColumn26.Hidden = true;
            ultraGridColumn27.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn27.Header.Editor = null;
            ultraGridColumn27.Header.VisiblePosition = 23;
            ultraGridColumn27.Hidden = true;
            ultraGridColumn28.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn28.Header.Editor = null;
            ultraGridColumn28.Header.VisiblePosition = 24;
            ultraGridColumn28.Hidden = true;
            ultraGridColumn29.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn29.Header.Editor = null;
            ultraGridColumn29.Header.VisiblePosition = 25;
            ultraGridColumn29.Hidden = true;
            ultraGridColumn30.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn30.Header.Editor = null;
            ultraGridColumn30.Header.VisiblePosition = 26;
            ultraGridColumn30.Hidden = true;
            ultraGridColumn31.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn31.Header.Editor = null;
            ultraGridColumn31.Header.VisiblePosition = 27;
            ultraGridColumn31.Hidden = true;
            ultraGridColumn32.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn32.Header.Editor = null;
            ultraGridColumn32.Header.VisiblePosition = 28;
            ultraGridColumn32.Hidden = true;
            ultraGridColumn33.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn33.Header.Editor = null;
            ultraGridColumn33.Header.VisiblePosition = 29;
            ultraGridColumn33.Hidden = true;
            ultraGridColumn34.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn34.Header.Editor = null;
            ultraGridColumn34.Header.VisiblePosition = 30;
            ultraGridColumn34.Hidden = true;
            ultraGridColumn35.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn35.Header.Editor = null;
            ultraGridColumn35.Header.VisiblePosition = 31;
            ultraGridColumn35.Hidden = true;
            ultraGridColumn36.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn36.Header.Editor = null;
            ultraGridColumn36.Header.VisiblePosition = 32;
            ultraGridColumn36.Hidden = true;
            ultraGridColumn37.Header.Editor = null;
            ultraGridColumn37.Header.VisiblePosition = 41;
            ultraGridColumn38.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn38.Header.Editor = null;
            ultraGridColumn38.Header.VisiblePosition = 33;
            ultraGridColumn38.Hidden = true;
            ultraGridColumn39.Header.Editor = null;
            ultraGridColumn39.Header.VisiblePosition = 36;
            ultraGridColumn39.Hidden = true;
            ultraGridColumn40.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn40.Header.Editor = null;
            ultraGridColumn40.Header.VisiblePosition = 34;
            ultraGridColumn40.Hidden = true;
            ultraGridColumn41.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn41.Header.Editor = null;
            ultraGridColumn41.Header.VisiblePosition = 35;
            ultraGridColumn41.Hidden = true;
            ultraGridColumn42.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn42.Header.Editor = null;
            ultraGridColumn42.Header.VisiblePosition = 37;
            ultraGridColumn42.Hidden = true;
            ultraGridColumn43.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn43.Header.Editor = null;
            ultraGridColumn43.Header.VisiblePosition = 38;
            ultraGridColumn43.Hidden = true;
            ultraGridColumn44.Header.Editor = null;
            ultraGridColumn44.Header.VisiblePosition = 39;
            ultraGridColumn44.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18,
            ultraGridColumn19,
            ultraGridColumn20,
            ultraGridColumn21,
            ultraGridColumn22,
            ultraGridColumn23,
            ultraGridColumn25,
            ultraGridColumn26,
            ultraGridColumn27,
            ultraGridColumn28,
            ultraGridColumn29,
            ultraGridColumn30,
            ultraGridColumn31,
            ultraGridColumn32,
            ultraGridColumn33,
            ultraGridColumn34,
            ultraGridColumn35,
            ultraGridColumn36,
            ultraGridColumn37,
            ultraGridColumn38,
            ultraGridColumn39,
            ultraGridColumn40,
            ultraGridColumn41,
            ultraGridColumn42,
            ultraGridColumn43,
            ultraGridColumn44});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditing;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridColumn45.Header.Editor = null;
            ultraGridColumn45.Header.VisiblePosition = 0;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn45});
            ultraGridBand2.Hidden = true;
            ultraGridColumn46.Header.Editor = null;
            ultraGridColumn46.Header.VisiblePosition = 0;
            ultraGridBand3.Columns.AddRange(new object[] {
            ultraGridColumn46});
            ultraGridBand3.Hidden = true;
            this.OutdoorModelsGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.OutdoorModelsGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.OutdoorModelsGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand3);
            this.OutdoorModelsGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.OutdoorModelsGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.OutdoorModelsGrid.DisplayLayout.MaxRowScrollRegions = 1;
            this.OutdoorModelsGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.OutdoorModelsGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.OutdoorModelsGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.OutdoorModelsGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance4.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.OutdoorModelsGrid.DisplayLayout.Override.CellAppearance = appearance4;
            this.OutdoorModelsGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.OutdoorModelsGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.OutdoorModelsGrid.DisplayLayout.Override.MaxSelectedRows = 1;
            this.OutdoorModelsGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.OutdoorModelsGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ExtendFirstColumn;
            this.OutdoorModelsGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            this.OutdoorModelsGrid.DisplayLayout.Override.RowSelectorWidth = 35;
            this.OutdoorModelsGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.OutdoorModelsGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.OutdoorModelsGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.OutdoorModelsGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.OutdoorModelsGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.OutdoorModelsGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.OutdoorModelsGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.OutdoorModelsGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.OutdoorModelsGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.OutdoorModelsGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OutdoorModelsGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.OutdoorModelsGrid.Location = new System.Drawing.Point(0, 0);
            this.OutdoorModelsGrid.Name = "OutdoorModelsGrid";
            this.OutdoorModelsGrid.SheetKey = null;
            this.OutdoorModelsGrid.Size = new System.Drawing.Size(750, 245);
            this.OutdoorModelsGrid.TabIndex = 0;
            this.OutdoorModelsGrid.Text = "outdoormodels";
            this.OutdoorModelsGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.OutdoorModelsGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // OutdoorCapacityBindingSource
            // 
            this.OutdoorCapacityBindingSource.DataSource = typeof(Midarel.Entity.OutdoorCapacity);
            // 
            // OutdoorSelectModelGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.OutdoorModelsGrid);
            this.Name = "OutdoorSelectModelGridView";
            this.Size = new System.Drawing.Size(750, 245);
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorModelsGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorCapacityBindingSource)).EndInit();
            this.ResumeLayout(false);

        }


        #endregion
    }
}
