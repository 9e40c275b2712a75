using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace Midarel.SFC.UI.Forms.Control
{
    partial class HistoryGridView
    {
        /// <summary> 
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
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
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を 
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("HistoryEntity", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FilePath");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FileName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Country");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SystemType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ServerType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SystemModelNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Created");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Updated");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FileDirectory");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn31 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutputPath");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FullSystemName", 0);
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("OutputPath", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn32 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Value");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            this.HistoryEntityBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.HistoryGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            ((System.ComponentModel.ISupportInitialize)(this.HistoryEntityBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.HistoryGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // HistoryEntityBindingSource
            // 
            this.HistoryEntityBindingSource.DataSource = typeof(Midarel.SFC.Entity.HistoryEntity);
            // 
            // HistoryGrid
            // 
            this.HistoryGrid.DataSource = this.HistoryEntityBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.HistoryGrid.DisplayLayout.Appearance = appearance1;
            ultraGridColumn11.CellActivation = Activation.ActivateOnly;
            ultraGridColumn11.Header.Editor = null;
            ultraGridColumn11.Header.VisiblePosition = 5;
            ultraGridColumn11.Hidden = true;
            ultraGridColumn11.MinWidth = 100;
            ultraGridColumn11.Width = 160;
            ultraGridColumn12.CellActivation = Activation.ActivateOnly;
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.Header.VisiblePosition = 0;
            ultraGridColumn12.MinWidth = 100;
            ultraGridColumn12.Width = 100;
            ultraGridColumn13.CellActivation = Activation.ActivateOnly;
            ultraGridColumn13.Header.Editor = null;
            ultraGridColumn13.Header.VisiblePosition = 6;
            ultraGridColumn13.Hidden = true;
            ultraGridColumn14.CellActivation = Activation.ActivateOnly;
            ultraGridColumn14.Header.Editor = null;
            ultraGridColumn14.Header.VisiblePosition = 7;
            ultraGridColumn14.Hidden = true;
            ultraGridColumn15.CellActivation = Activation.ActivateOnly;
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.Header.VisiblePosition = 8;
            ultraGridColumn15.Hidden = true;
            ultraGridColumn16.CellActivation = Activation.ActivateOnly;
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.Header.VisiblePosition = 9;
            ultraGridColumn16.Hidden = true;
            ultraGridColumn17.CellActivation = Activation.ActivateOnly;
            ultraGridColumn17.Header.Editor = null;
            ultraGridColumn17.Header.VisiblePosition = 2;
            ultraGridColumn17.MinWidth = 80;
            ultraGridColumn17.Width = 140;
            ultraGridColumn18.CellActivation = Activation.ActivateOnly;
            ultraGridColumn18.Header.Editor = null;
            ultraGridColumn18.Header.VisiblePosition = 3;
            ultraGridColumn18.InitialSortDirection = Infragistics.Win.UltraWinGrid.SortDirection.Descending;
            ultraGridColumn18.MinWidth = 80;
            ultraGridColumn18.Width = 140;
            ultraGridColumn19.CellActivation = Activation.ActivateOnly;
            ultraGridColumn19.Header.Editor = null;
            ultraGridColumn19.Header.VisiblePosition = 4;
            ultraGridColumn19.MinWidth = 100;
            ultraGridColumn19.Width = 160;
            ultraGridColumn31.Header.Editor = null;
            ultraGridColumn31.Header.VisiblePosition = 10;
            ultraGridColumn10.CellActivation = Activation.ActivateOnly;
            ultraGridColumn10.Header.Editor = null;
            ultraGridColumn10.Header.VisiblePosition = 1;
            ultraGridColumn10.MinWidth = 100;
            ultraGridColumn10.Width = 180;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn11,
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18,
            ultraGridColumn19,
            ultraGridColumn31,
            ultraGridColumn10});
            ultraGridBand1.Override.AllowColMoving = AllowColMoving.NotAllowed;
            ultraGridBand1.Override.AllowColSwapping = AllowColSwapping.NotAllowed;
            ultraGridBand1.Override.CellClickAction = CellClickAction.EditAndSelectText;
            ultraGridBand1.Override.CellDisplayStyle = CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.Override.ColumnAutoSizeMode = Infragistics.Win.UltraWinGrid.ColumnAutoSizeMode.AllRowsInBand;
            appearance5.TextHAlignAsString = "Center";
            appearance5.TextVAlignAsString = "Middle";
            ultraGridBand1.Override.RowSelectorAppearance = appearance5;
            ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            ultraGridBand1.Override.RowSelectorNumberStyle = RowSelectorNumberStyle.VisibleIndex;
            ultraGridBand1.Override.RowSelectorWidth = 30;
            ultraGridColumn32.Header.Editor = null;
            ultraGridColumn32.Header.VisiblePosition = 0;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn32});
            ultraGridBand2.Hidden = true;
            this.HistoryGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.HistoryGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.HistoryGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.HistoryGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.HistoryGrid.DisplayLayout.MaxRowScrollRegions = 1;
            this.HistoryGrid.DisplayLayout.Override.AllowColMoving = AllowColMoving.NotAllowed;
            this.HistoryGrid.DisplayLayout.Override.AllowColSwapping = AllowColSwapping.NotAllowed;
            this.HistoryGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance6.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.HistoryGrid.DisplayLayout.Override.CellAppearance = appearance6;
            this.HistoryGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.HistoryGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.HistoryGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.HistoryGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.HistoryGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.HistoryGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.HistoryGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.HistoryGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.HistoryGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.HistoryGrid.DisplayLayout.UseFixedHeaders = true;
            this.HistoryGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.HistoryGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.HistoryGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.HistoryGrid.Location = new System.Drawing.Point(0, 0);
            this.HistoryGrid.Name = "HistoryGrid";
            this.HistoryGrid.SheetKey = null;
            this.HistoryGrid.Size = new System.Drawing.Size(804, 245);
            this.HistoryGrid.TabIndex = 0;
            this.HistoryGrid.Text = "history";
            this.HistoryGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.HistoryGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // HistoryGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.HistoryGrid);
            this.Name = "HistoryGridView";
            this.Size = new System.Drawing.Size(804, 245);
            ((System.ComponentModel.ISupportInitialize)(this.HistoryEntityBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.HistoryGrid)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private BasicGrid HistoryGrid;

        private BindingSource HistoryEntityBindingSource;
    }
}
