namespace Midarel.SFC.UI.Forms.Control
{
    using System.Windows.Forms;
    using Infragistics.Win;
    using Infragistics.Win.Layout;
    using Infragistics.Win.UltraWinDataSource;
    using Infragistics.Win.UltraWinGrid;
    using VALRIVIA.Framework.UI.Forms.Control;
    using System.Drawing;

    partial class DemandIndoorGridView
    {
        #region コンポーネント デザイナーで生成されたコード

        /// <summary> 
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// シートビュー
        /// </summary>
        private BasicGrid DemandIndoorGrid = null;
        internal FlowLayoutPanel DemandIndoorTopPanel;
        internal Label DemandIndoorModeLabel;
        internal BasicComboBox DemandIndoorComboBox;
        internal BasicButton DemandIndoorReleaseActionButton;
        internal BasicButton DemandIndoorSetupActionButton;
        private UltraDataSource DemandIndoorDataSource;

        /// <summary> 
        /// 使用されているリソースに後処理を実行します。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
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
        /// デザイナー サポートに必要なメソッドです。このメソッドの内容を 
        /// コード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("バンド 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Floor");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Tenant");
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Area");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitName");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DemandInput");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Interface", 16582485);
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DemandIndoorGridView));
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn1 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("Floor");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn2 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("Tenant");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn3 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("Area");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn4 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("UnitName");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn5 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("DemandInput");
            this.DemandIndoorGrid = new BasicGrid();
            this.DemandIndoorDataSource = new Infragistics.Win.UltraWinDataSource.UltraDataSource(this.components);
            this.DemandIndoorTopPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.DemandIndoorModeLabel = new System.Windows.Forms.Label();
            this.DemandIndoorComboBox = new VALRIVIA.Framework.UI.Forms.Control.BasicComboBox();
            this.DemandIndoorSetupActionButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            this.DemandIndoorReleaseActionButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            ((System.ComponentModel.ISupportInitialize)(this.DemandIndoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DemandIndoorDataSource)).BeginInit();
            this.DemandIndoorTopPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // DemandIndoorGrid
            // 
            this.DemandIndoorGrid.DataSource = this.DemandIndoorDataSource;
            appearance11.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.DemandIndoorGrid.DisplayLayout.Appearance = appearance11;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance13.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn1.CellAppearance = appearance13;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.Fixed = true;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.MinWidth = 50;
            ultraGridColumn1.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn1.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn1.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn1.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn1.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn1.Width = 90;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance14.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn2.CellAppearance = appearance14;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.Fixed = true;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.MinWidth = 50;
            ultraGridColumn2.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn2.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn2.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn2.Width = 90;
            ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance15.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn3.CellAppearance = appearance15;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.Fixed = true;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.MinWidth = 50;
            ultraGridColumn3.RowLayoutColumnInfo.OriginX = 4;
            ultraGridColumn3.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn3.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn3.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn3.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn3.Width = 90;
            ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance16.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn4.CellAppearance = appearance16;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.Fixed = true;
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn4.MinWidth = 50;
            ultraGridColumn4.RowLayoutColumnInfo.OriginX = 6;
            ultraGridColumn4.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn4.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn4.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn4.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn4.Width = 110;
            ultraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            appearance18.TextHAlignAsString = "Left";
            ultraGridColumn5.CellAppearance = appearance18;
            ultraGridColumn5.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.MinWidth = 50;
            ultraGridColumn5.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn5.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn5.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn5.RowLayoutColumnInfo.ParentGroupKey = "Group_Interface";
            ultraGridColumn5.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn5.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn5.Width = 100;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5});
            ultraGridGroup1.Key = "Group_Interface";
            ultraGridGroup1.RowLayoutGroupInfo.LabelSpan = 1;
            ultraGridGroup1.RowLayoutGroupInfo.OriginX = 8;
            ultraGridGroup1.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup1.RowLayoutGroupInfo.SpanX = 2;
            ultraGridGroup1.RowLayoutGroupInfo.SpanY = 4;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup1});
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            this.DemandIndoorGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.DemandIndoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.DemandIndoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.DemandIndoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance8.AlphaLevel = ((short)(240));
            appearance8.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.DemandIndoorGrid.DisplayLayout.Override.ActiveCellAppearance = appearance8;
            this.DemandIndoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.DemandIndoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.DemandIndoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.DemandIndoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.DemandIndoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.DemandIndoorGrid.DisplayLayout.Override.AllowRowLayoutLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            this.DemandIndoorGrid.DisplayLayout.Override.AllowRowLayoutLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.None;
            appearance9.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance9.TextHAlignAsString = "Center";
            appearance9.TextVAlignAsString = "Middle";
            this.DemandIndoorGrid.DisplayLayout.Override.CellAppearance = appearance9;
            this.DemandIndoorGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.DemandIndoorGrid.DisplayLayout.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            this.DemandIndoorGrid.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            this.DemandIndoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.DemandIndoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.DemandIndoorGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.DemandIndoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            appearance7.TextHAlignAsString = "Center";
            appearance7.TextVAlignAsString = "Middle";
            this.DemandIndoorGrid.DisplayLayout.Override.RowSelectorAppearance = appearance7;
            this.DemandIndoorGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.ExtendFirstColumn;
            this.DemandIndoorGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            this.DemandIndoorGrid.DisplayLayout.Override.RowSelectorWidth = 30;
            this.DemandIndoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.DemandIndoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.DemandIndoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.DemandIndoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = ((System.Drawing.Image)(resources.GetObject("DemandIndoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage")));
            this.DemandIndoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = ((System.Drawing.Image)(resources.GetObject("DemandIndoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage")));
            this.DemandIndoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = ((System.Drawing.Image)(resources.GetObject("DemandIndoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage")));
            this.DemandIndoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.DemandIndoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.DemandIndoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.DemandIndoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.DemandIndoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DemandIndoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.DemandIndoorGrid.Location = new System.Drawing.Point(0, 27);
            this.DemandIndoorGrid.Name = "DemandIndoorGrid";
            this.DemandIndoorGrid.SheetKey = null;
            this.DemandIndoorGrid.Size = new System.Drawing.Size(780, 218);
            this.DemandIndoorGrid.TabIndex = 0;
            this.DemandIndoorGrid.Text = "demand_indoor";
            this.DemandIndoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.DemandIndoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // DemandIndoorDataSource
            // 
            this.DemandIndoorDataSource.AllowAdd = false;
            this.DemandIndoorDataSource.AllowDelete = false;
            ultraDataColumn1.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn1.DefaultValue = "";
            ultraDataColumn2.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn2.DefaultValue = "";
            ultraDataColumn3.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn3.DefaultValue = "";
            ultraDataColumn4.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn4.DefaultValue = "";
            ultraDataColumn5.DataType = typeof(object);
            this.DemandIndoorDataSource.Band.Columns.AddRange(new object[] {
            ultraDataColumn1,
            ultraDataColumn2,
            ultraDataColumn3,
            ultraDataColumn4,
            ultraDataColumn5});
            this.DemandIndoorDataSource.Band.Key = "バンド 0";
            // 
            // DemandIndoorTopPanel
            // 
            this.DemandIndoorTopPanel.Controls.Add(this.DemandIndoorModeLabel);
            this.DemandIndoorTopPanel.Controls.Add(this.DemandIndoorComboBox);
            this.DemandIndoorTopPanel.Controls.Add(this.DemandIndoorSetupActionButton);
            this.DemandIndoorTopPanel.Controls.Add(this.DemandIndoorReleaseActionButton);
            this.DemandIndoorTopPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.DemandIndoorTopPanel.Location = new System.Drawing.Point(0, 0);
            this.DemandIndoorTopPanel.Name = "DemandIndoorTopPanel";
            this.DemandIndoorTopPanel.Size = new System.Drawing.Size(780, 27);
            this.DemandIndoorTopPanel.TabIndex = 1;
            this.DemandIndoorTopPanel.WrapContents = false;
            // 
            // DemandIndoorModeLabel
            // 
            this.DemandIndoorModeLabel.Location = new System.Drawing.Point(0, 0);
            this.DemandIndoorModeLabel.Margin = new System.Windows.Forms.Padding(0);
            this.DemandIndoorModeLabel.Name = "DemandIndoorModeLabel";
            this.DemandIndoorModeLabel.Size = new System.Drawing.Size(130, 25);
            this.DemandIndoorModeLabel.TabIndex = 3;
            this.DemandIndoorModeLabel.Text = "制御 モード";
            this.DemandIndoorModeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // DemandIndoorComboBox
            // 
            this.DemandIndoorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.DemandIndoorComboBox.FormattingEnabled = true;
            this.DemandIndoorComboBox.Location = new System.Drawing.Point(133, 1);
            this.DemandIndoorComboBox.Margin = new System.Windows.Forms.Padding(3, 1, 3, 3);
            this.DemandIndoorComboBox.Name = "DemandIndoorComboBox";
            this.DemandIndoorComboBox.Size = new System.Drawing.Size(450, 20);
            this.DemandIndoorComboBox.TabIndex = 1;
            // 
            // DemandIndoorSetupActionButton
            // 
            this.DemandIndoorSetupActionButton.Location = new System.Drawing.Point(591, 1);
            this.DemandIndoorSetupActionButton.Margin = new System.Windows.Forms.Padding(5, 1, 5, 1);
            this.DemandIndoorSetupActionButton.Name = "DemandIndoorSetupActionButton";
            this.DemandIndoorSetupActionButton.Size = new System.Drawing.Size(75, 23);
            this.DemandIndoorSetupActionButton.TabIndex = 1;
            this.DemandIndoorSetupActionButton.Text = "設定";
            this.DemandIndoorSetupActionButton.UseVisualStyleBackColor = true;
            // 
            // DemandIndoorReleaseActionButton
            // 
            this.DemandIndoorReleaseActionButton.Location = new System.Drawing.Point(676, 1);
            this.DemandIndoorReleaseActionButton.Margin = new System.Windows.Forms.Padding(5, 1, 5, 1);
            this.DemandIndoorReleaseActionButton.Name = "DemandIndoorReleaseActionButton";
            this.DemandIndoorReleaseActionButton.Size = new System.Drawing.Size(75, 23);
            this.DemandIndoorReleaseActionButton.TabIndex = 2;
            this.DemandIndoorReleaseActionButton.Text = "解除";
            this.DemandIndoorReleaseActionButton.UseVisualStyleBackColor = true;
            // 
            // DemandIndoorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.DemandIndoorGrid);
            this.Controls.Add(this.DemandIndoorTopPanel);
            this.Name = "DemandIndoorGridView";
            this.Size = new System.Drawing.Size(780, 245);
            ((System.ComponentModel.ISupportInitialize)(this.DemandIndoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DemandIndoorDataSource)).EndInit();
            this.DemandIndoorTopPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }

    #endregion
}
