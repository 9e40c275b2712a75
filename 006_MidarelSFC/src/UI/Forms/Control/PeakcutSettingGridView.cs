/*
 * Edits one PeakCutSetting record in a single-card grid. SetValue binds the record as a
 * one-element array. Each row initialization, and each cell edit other than MeasurementTime,
 * re-runs UpdateEnabledColumns. That method chains the four thresholds: each of thresholds 2–4 is
 * editable only while the one before it is positive, and a disabled threshold is reset to 0. When
 * peak cut settings are in use, ValidateGrid requires each non-zero threshold to exceed the one
 * before it.
 */
using VALRIVIA.Framework.UI.Forms.Control;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;

using Midarel.SFC.Entity;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// ピークカット設定が表示されるグリッドビューを表すクラスです。
    /// </summary>
    /// <remarks>
    /// このクラスは登録系APLです。<br/>
    /// </remarks>
    public class PeakcutSettingGridView : AbstractGridView
    {
        /// <summary>設計ツールによって使用されます。</summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>ピークカット設定のグリッドです。</summary>
        private BasicGrid PeakcutSettingGrid;

        /// <summary>ピークカット設定のバインディングソースです。</summary>
        private System.Windows.Forms.BindingSource PeakcutSettingBindingSource;

        /// <inheritdoc/>
        public override BasicGrid Grid
        {
            get
            {
                return PeakcutSettingGrid;
            }
        }

        /// <summary>ソースのピークカット設定を取得します。</summary>
        private PeakCutSetting SourceItem
        {
            // Before SetValue, DataSource is still the designer's BindingSource rather than an
            // array. The fallback array then holds one null, so callers receive null instead of an
            // exception.
            get { return (PeakcutSettingGrid.DataSource as PeakCutSetting[] ?? new PeakCutSetting[1])[0]; }
        }

        /// <summary>
        /// <see cref="PeakcutSettingGridView"/> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public PeakcutSettingGridView()
        {
            InitializeComponent();

            if (Grid == null)
                return;

            Grid.InitializeRow += Grid_InitializeRow;
            Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            // Ends any open cell edit when focus leaves the grid, so the typed value reaches the
            // bound setting before other code reads it.
            Grid.LostFocus += (_, __) => Grid.PerformAction(UltraGridAction.ExitEditMode);
        }

        /// <summary>
        /// 行の初期化時のイベントです。
        /// </summary>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                Grid.BeginUpdate();
                UpdateEnabledColumns();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        /// <summary>
        /// セルが更新された後のイベントです。
        /// </summary>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                // Painting is suspended while columns change state; the finally block resumes it
                // even on the early return below.
                Grid.BeginUpdate();

                // データ取得周期は再更新不要
                if (e.Cell.Column.Key.IsKeyword(nameof(PeakCutSetting.MeasurementTime)))
                    return;

                UpdateEnabledColumns();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
                // Raised from finally, so listeners hear about every edit, including
                // MeasurementTime edits and edits whose refresh failed.
                OnEdited(new EventArgs());
            }
        }

        /// <inheritdoc/>
        public override void Initialize(MessageManager message, Midarel.SFC.Entity.Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);
            InitializeDropDownList();
        }

        /// <inheritdoc/>
        public override void SetValue()
        {
            // Wrapping the single setting in an array gives the grid one card. It also lets
            // SourceItem find the record, and the resulting row initialization applies the
            // enabled-column rules at once.
            TryBeginUpdate(() => { Grid.DataSource = new[] { Settings.PeakCutSetting }; });
        }

        /// <summary>
        /// 有効なカラムを更新します。
        /// </summary>
        public void RefreshEnabledColumns()
        {
            // Guards the period before SetValue binds a record, when SourceItem is null.
            if (SourceItem == null)
                return;

            UpdateEnabledColumns();
        }

        /// <summary>
        /// グリッドの入力を検証します。
        /// </summary>
        public void ValidateGrid()
        {
            // ピークカット設定を行わない場合、検証不要
            if (!Settings.UsePeakCutSettings())
                return;

            try
            {
                // Each threshold is compared with the one before it, and the exception message
                // carries the failing property name. Example: threshold1 500 with threshold2 500
                // fails here with "ElectricEnergyThreshold2". A threshold of 0 skips its own
                // check.
                if (SourceItem.ElectricEnergyThreshold2 != 0 &&
                    SourceItem.ElectricEnergyThreshold2 <= SourceItem.ElectricEnergyThreshold1)
                    throw new ApplicationException("ElectricEnergyThreshold2");

                if (SourceItem.ElectricEnergyThreshold3 != 0 &&
                   SourceItem.ElectricEnergyThreshold3 <= SourceItem.ElectricEnergyThreshold2)
                    throw new ApplicationException("ElectricEnergyThreshold3");

                if (SourceItem.ElectricEnergyThreshold4 != 0 &&
                   SourceItem.ElectricEnergyThreshold4 <= SourceItem.ElectricEnergyThreshold3)
                    throw new ApplicationException("ElectricEnergyThreshold4");
            }
            catch (ApplicationException ex)
            {
                // Only the first failing threshold is reported, wrapped with the input-error
                // message ID and this grid.
                throw new InadequateInputGridException(MessageID.ERA2016, Grid, ex.Message);
            }
        }

        /// <summary>
        /// ドロップダウンリストを初期化します。
        /// </summary>
        private void InitializeDropDownList()
        {
            Grid.SetAllValueListHeight();
        }

        /// <summary>
        /// 有効なカラムを更新します。
        /// </summary>
        private void UpdateEnabledColumns()
        {
            var setting = SourceItem;

            void SetEnabledColumn(string columnName, int value)
            {
                var column = Grid.GetColumn(columnName);
                column.SetEnabled(value > 0);
                if (column.IsDisabled())
                {
                    // The property is written back to the entity, and the next call reads it.
                    // Example: thresholds 100/200/300/400 with threshold1 set to 0 disable column
                    // 2 and zero threshold2. That then disables column 3 and zeroes it, and
                    // likewise column 4.
                    setting.SetPropertyValue(columnName, 0);
                }
            }

            // The order 2→3→4 matters: each call must see the value its predecessor may just have
            // zeroed.
            SetEnabledColumn(nameof(setting.ElectricEnergyThreshold2), setting.ElectricEnergyThreshold1);
            SetEnabledColumn(nameof(setting.ElectricEnergyThreshold3), setting.ElectricEnergyThreshold2);
            SetEnabledColumn(nameof(setting.ElectricEnergyThreshold4), setting.ElectricEnergyThreshold3);
        }

        /// <inheritdoc/>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region コンポーネント デザイナーで生成されたコード

        /// <summary> 
        /// デザイナー サポートに必要なメソッドです。コードの内容を
        /// コードエディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("PeakCutSetting", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MeasurementTime");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ElectricEnergyThreshold1");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ElectricEnergyThreshold2");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ElectricEnergyThreshold3");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ElectricEnergyThreshold4");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("item", 142597079);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup2 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("data", 142597080);
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.RowLayout rowLayout1 = new Infragistics.Win.UltraWinGrid.RowLayout("x1");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo1 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "MeasurementTime");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo2 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ElectricEnergyThreshold1");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo3 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ElectricEnergyThreshold2");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo4 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ElectricEnergyThreshold3");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo5 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ElectricEnergyThreshold4");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo6 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "item");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo7 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "data");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            this.PeakcutSettingGrid = new BasicGrid();
            this.PeakcutSettingBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutSettingGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutSettingBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // PeakcutSettingGrid
            // 
            this.PeakcutSettingGrid.DataSource = this.PeakcutSettingBindingSource;
            appearance13.BackColor = System.Drawing.SystemColors.AppWorkspace;
            appearance13.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.PeakcutSettingGrid.DisplayLayout.Appearance = appearance13;
            this.PeakcutSettingGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            ultraGridBand1.CardSettings.AllowLabelSizing = false;
            ultraGridBand1.CardSettings.AllowSizing = false;
            ultraGridBand1.CardSettings.AutoFit = true;
            ultraGridBand1.CardSettings.CardScrollbars = Infragistics.Win.UltraWinGrid.CardScrollbars.None;
            ultraGridBand1.CardSettings.MaxCardAreaCols = 1;
            ultraGridBand1.CardSettings.MaxCardAreaRows = 1;
            ultraGridBand1.CardSettings.ShowCaption = false;
            ultraGridBand1.CardSettings.Style = Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels;
            ultraGridBand1.CardView = true;
            ultraGridColumn5.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 0;
            ultraGridColumn5.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn5.RowLayoutColumnInfo.OriginY = 1;
            ultraGridColumn5.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn5.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance4.TextHAlignAsString = "Left";
            ultraGridColumn1.CellAppearance = appearance4;
            ultraGridColumn1.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.VisiblePosition = 1;
            ultraGridColumn1.MaskInput = "nnnn";
            ultraGridColumn1.MaxValue = 9999;
            ultraGridColumn1.MinValue = 0;
            ultraGridColumn1.PromptChar = ' ';
            ultraGridColumn1.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn1.RowLayoutColumnInfo.OriginY = 3;
            ultraGridColumn1.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn1.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance5.TextHAlignAsString = "Left";
            ultraGridColumn2.CellAppearance = appearance5;
            ultraGridColumn2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.VisiblePosition = 2;
            ultraGridColumn2.MaskInput = "nnnn";
            ultraGridColumn2.MaxValue = 9999;
            ultraGridColumn2.MinValue = 0;
            ultraGridColumn2.PromptChar = ' ';
            ultraGridColumn2.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn2.RowLayoutColumnInfo.OriginY = 5;
            ultraGridColumn2.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance6.TextHAlignAsString = "Left";
            ultraGridColumn3.CellAppearance = appearance6;
            ultraGridColumn3.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 3;
            ultraGridColumn3.MaskInput = "nnnn";
            ultraGridColumn3.MaxValue = 9999;
            ultraGridColumn3.MinValue = 0;
            ultraGridColumn3.PromptChar = ' ';
            ultraGridColumn3.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn3.RowLayoutColumnInfo.OriginY = 7;
            ultraGridColumn3.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn3.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn3.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance7.TextHAlignAsString = "Left";
            ultraGridColumn4.CellAppearance = appearance7;
            ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 4;
            ultraGridColumn4.MaskInput = "nnnn";
            ultraGridColumn4.MaxValue = 9999;
            ultraGridColumn4.MinValue = 0;
            ultraGridColumn4.PromptChar = ' ';
            ultraGridColumn4.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn4.RowLayoutColumnInfo.OriginY = 9;
            ultraGridColumn4.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn4.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn5,
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4});
            ultraGridGroup1.Header.Editor = null;
            ultraGridGroup1.Header.Fixed = true;
            ultraGridGroup1.Key = "item";
            ultraGridGroup1.RowLayoutGroupInfo.AllowLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            ultraGridGroup1.RowLayoutGroupInfo.LabelSpan = 1;
            ultraGridGroup1.RowLayoutGroupInfo.OriginX = 0;
            ultraGridGroup1.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup1.RowLayoutGroupInfo.PreferredLabelSize = new System.Drawing.Size(300, 0);
            ultraGridGroup1.RowLayoutGroupInfo.SpanX = 1;
            ultraGridGroup1.RowLayoutGroupInfo.SpanY = 1;
            ultraGridGroup2.Header.Editor = null;
            ultraGridGroup2.Header.Fixed = true;
            ultraGridGroup2.Key = "data";
            ultraGridGroup2.RowLayoutGroupInfo.LabelSpan = 1;
            ultraGridGroup2.RowLayoutGroupInfo.OriginX = 1;
            ultraGridGroup2.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup2.RowLayoutGroupInfo.PreferredLabelSize = new System.Drawing.Size(360, 0);
            ultraGridGroup2.RowLayoutGroupInfo.SpanX = 1;
            ultraGridGroup2.RowLayoutGroupInfo.SpanY = 1;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup1,
            ultraGridGroup2});
            appearance19.BackColor = System.Drawing.SystemColors.AppWorkspace;
            appearance19.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            ultraGridBand1.Override.CardAreaAppearance = appearance19;
            ultraGridBand1.Override.CardSpacing = 0;
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance14.TextHAlignAsString = "Left";
            ultraGridBand1.Override.EditCellAppearance = appearance14;
            appearance1.BorderColor = System.Drawing.SystemColors.Control;
            appearance1.TextHAlignAsString = "Center";
            ultraGridBand1.Override.HeaderAppearance = appearance1;
            ultraGridBand1.Override.MaxSelectedCells = 1;
            ultraGridBand1.Override.MaxSelectedRows = 0;
            ultraGridBand1.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            ultraGridBand1.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            rowLayout1.CardView = true;
            rowLayout1.CardViewStyle = Infragistics.Win.UltraWinGrid.CardStyle.MergedLabels;
            rowLayout1.ColumnInfos.AddRange(new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo[] {
            rowLayoutColumnInfo1,
            rowLayoutColumnInfo2,
            rowLayoutColumnInfo3,
            rowLayoutColumnInfo4,
            rowLayoutColumnInfo5,
            rowLayoutColumnInfo6,
            rowLayoutColumnInfo7});
            rowLayout1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            ultraGridBand1.RowLayouts.AddRange(new Infragistics.Win.UltraWinGrid.RowLayout[] {
            rowLayout1});
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            this.PeakcutSettingGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.PeakcutSettingGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.PeakcutSettingGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.PeakcutSettingGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.PeakcutSettingGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.PeakcutSettingGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance12.AlphaLevel = ((short)(240));
            appearance12.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.PeakcutSettingGrid.DisplayLayout.Override.ActiveCellAppearance = appearance12;
            this.PeakcutSettingGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.PeakcutSettingGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.PeakcutSettingGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.PeakcutSettingGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.PeakcutSettingGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance9.BackColor = System.Drawing.SystemColors.ControlLight;
            this.PeakcutSettingGrid.DisplayLayout.Override.CardAreaAppearance = appearance9;
            appearance2.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.PeakcutSettingGrid.DisplayLayout.Override.CellAppearance = appearance2;
            appearance15.TextHAlignAsString = "Left";
            appearance15.TextVAlignAsString = "Middle";
            this.PeakcutSettingGrid.DisplayLayout.Override.EditCellAppearance = appearance15;
            this.PeakcutSettingGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.PeakcutSettingGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.PeakcutSettingGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.PeakcutSettingGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.PeakcutSettingGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.PeakcutSettingGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.PeakcutSettingGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.PeakcutSettingGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.PeakcutSettingGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.PeakcutSettingGrid.DisplayLayout.UseFixedHeaders = true;
            this.PeakcutSettingGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.PeakcutSettingGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PeakcutSettingGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.PeakcutSettingGrid.Location = new System.Drawing.Point(0, 0);
            this.PeakcutSettingGrid.Name = "PeakcutSettingGrid";
            this.PeakcutSettingGrid.SheetKey = null;
            this.PeakcutSettingGrid.Size = new System.Drawing.Size(650, 245);
            this.PeakcutSettingGrid.TabIndex = 0;
            this.PeakcutSettingGrid.Text = "peakcut_setting";
            this.PeakcutSettingGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.PeakcutSettingGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // PeakcutSettingBindingSource
            // 
            this.PeakcutSettingBindingSource.DataSource = typeof(Midarel.Entity.PeakCutSetting);
            // 
            // PeakcutSettingGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.PeakcutSettingGrid);
            this.Name = "PeakcutSettingGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutSettingGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutSettingBindingSource)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
