namespace Midarel.SFC.UI.Forms.Control
{
    partial class DemandOutdoorGridView
    {
        private const string Key_DemandInput = "DemandInput";

        private const string Key_GroupDemandInput = "Group_Interface";

        private System.ComponentModel.IContainer components;

        private BasicGrid DemandOutdoorGrid;

        private Infragistics.Win.UltraWinDataSource.UltraDataSource DemandOutdoorDataSource;

        internal System.Windows.Forms.FlowLayoutPanel DemandOutdoorTopPanel;

        internal VALRIVIA.Framework.UI.Forms.Control.BasicLabel DemandOutdoorUnitLabel;

        internal VALRIVIA.Framework.UI.Forms.Control.BasicButton DemandOutdoorReleaseActionButton;

        internal VALRIVIA.Framework.UI.Forms.Control.BasicButton DemandOutdoorSetupActionButton;

        internal VALRIVIA.Framework.UI.Forms.Control.BasicLabel DemandOutdoorHeadLabel;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicComboBox DemandOutdoorComboBox;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicComboBox DetailedDemandOutdoorComboBox;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("バンド 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinatedModel");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitName");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_DemandInput);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup(Key_GroupDemandInput, 84384719);
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DemandOutdoorGridView));
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn1 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("InterfaceNo");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn2 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("LineAddress");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn3 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("CombinatedModel");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn4 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("UnitName");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn5 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn(Key_DemandInput);
            VALRIVIA.Framework.Globalization.Formatter.CustomFormatter customFormatter1 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            VALRIVIA.Framework.Globalization.Formatter.CustomFormatter customFormatter2 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            this.DemandOutdoorGrid = new BasicGrid();
            this.DemandOutdoorDataSource = new Infragistics.Win.UltraWinDataSource.UltraDataSource(this.components);
            this.DemandOutdoorTopPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.DemandOutdoorHeadLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.DemandOutdoorComboBox = new VALRIVIA.Framework.UI.Forms.Control.BasicComboBox();
            this.DetailedDemandOutdoorComboBox = new VALRIVIA.Framework.UI.Forms.Control.BasicComboBox();
            this.DemandOutdoorUnitLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.DemandOutdoorSetupActionButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            this.DemandOutdoorReleaseActionButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            ((System.ComponentModel.ISupportInitialize)(this.DemandOutdoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DemandOutdoorDataSource)).BeginInit();
            this.DemandOutdoorTopPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // DemandOutdoorGrid
            // 
            this.DemandOutdoorGrid.DataSource = this.DemandOutdoorDataSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.DemandOutdoorGrid.DisplayLayout.Appearance = appearance1;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn1.CellAppearance = appearance2;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.Fixed = true;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.MinWidth = 50;
            ultraGridColumn1.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn1.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn1.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn1.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn1.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn1.Width = 65;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn2.CellAppearance = appearance3;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.Fixed = true;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.MinWidth = 50;
            ultraGridColumn2.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn2.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn2.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn2.Width = 80;
            ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn3.CellAppearance = appearance4;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.Fixed = true;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.MinWidth = 50;
            ultraGridColumn3.RowLayoutColumnInfo.OriginX = 4;
            ultraGridColumn3.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn3.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ultraGridColumn3.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn3.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn3.Width = 160;
            ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance5.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn4.CellAppearance = appearance5;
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
            ultraGridColumn5.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.MinWidth = 50;
            ultraGridColumn5.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn5.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn5.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn5.RowLayoutColumnInfo.ParentGroupKey = Key_GroupDemandInput;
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
            ultraGridGroup1.Key = Key_GroupDemandInput;
            ultraGridGroup1.RowLayoutGroupInfo.LabelSpan = 1;
            ultraGridGroup1.RowLayoutGroupInfo.OriginX = 8;
            ultraGridGroup1.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup1.RowLayoutGroupInfo.SpanX = 2;
            ultraGridGroup1.RowLayoutGroupInfo.SpanY = 4;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup1});
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            this.DemandOutdoorGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.DemandOutdoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.DemandOutdoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.DemandOutdoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance6.AlphaLevel = ((short)(240));
            appearance6.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.DemandOutdoorGrid.DisplayLayout.Override.ActiveCellAppearance = appearance6;
            this.DemandOutdoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.DemandOutdoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.DemandOutdoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.DemandOutdoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.DemandOutdoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.DemandOutdoorGrid.DisplayLayout.Override.AllowRowLayoutLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            this.DemandOutdoorGrid.DisplayLayout.Override.AllowRowLayoutLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.None;
            appearance7.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance7.TextHAlignAsString = "Center";
            appearance7.TextVAlignAsString = "Middle";
            this.DemandOutdoorGrid.DisplayLayout.Override.CellAppearance = appearance7;
            this.DemandOutdoorGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.DemandOutdoorGrid.DisplayLayout.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            this.DemandOutdoorGrid.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            this.DemandOutdoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
            this.DemandOutdoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.DemandOutdoorGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.DemandOutdoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            appearance8.TextHAlignAsString = "Center";
            appearance8.TextVAlignAsString = "Middle";
            this.DemandOutdoorGrid.DisplayLayout.Override.RowSelectorAppearance = appearance8;
            this.DemandOutdoorGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            this.DemandOutdoorGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            this.DemandOutdoorGrid.DisplayLayout.Override.RowSelectorWidth = 30;
            this.DemandOutdoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.DemandOutdoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.DemandOutdoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.DemandOutdoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = ((System.Drawing.Image)(resources.GetObject("DemandOutdoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage")));
            this.DemandOutdoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = ((System.Drawing.Image)(resources.GetObject("DemandOutdoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage")));
            this.DemandOutdoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = ((System.Drawing.Image)(resources.GetObject("DemandOutdoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage")));
            this.DemandOutdoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.DemandOutdoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.DemandOutdoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.DemandOutdoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.DemandOutdoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DemandOutdoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.DemandOutdoorGrid.Location = new System.Drawing.Point(0, 27);
            this.DemandOutdoorGrid.Name = "DemandOutdoorGrid";
            this.DemandOutdoorGrid.SheetKey = null;
            this.DemandOutdoorGrid.Size = new System.Drawing.Size(780, 218);
            this.DemandOutdoorGrid.TabIndex = 0;
            this.DemandOutdoorGrid.Text = "demand_outdoor";
            this.DemandOutdoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.DemandOutdoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // DemandOutdoorDataSource
            // 
            this.DemandOutdoorDataSource.AllowAdd = false;
            this.DemandOutdoorDataSource.AllowDelete = false;
            ultraDataColumn1.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn1.DefaultValue = "";
            ultraDataColumn2.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn2.DefaultValue = "";
            ultraDataColumn3.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn3.DefaultValue = "";
            ultraDataColumn4.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            ultraDataColumn4.DefaultValue = "";
            ultraDataColumn5.DataType = typeof(object);
            this.DemandOutdoorDataSource.Band.Columns.AddRange(new object[] {
            ultraDataColumn1,
            ultraDataColumn2,
            ultraDataColumn3,
            ultraDataColumn4,
            ultraDataColumn5});
            this.DemandOutdoorDataSource.Band.Key = "バンド 0";
            // 
            // DemandOutdoorTopPanel
            // 
            this.DemandOutdoorTopPanel.Controls.Add(this.DemandOutdoorHeadLabel);
            this.DemandOutdoorTopPanel.Controls.Add(this.DemandOutdoorComboBox);
            this.DemandOutdoorTopPanel.Controls.Add(this.DetailedDemandOutdoorComboBox);
            this.DemandOutdoorTopPanel.Controls.Add(this.DemandOutdoorUnitLabel);
            this.DemandOutdoorTopPanel.Controls.Add(this.DemandOutdoorSetupActionButton);
            this.DemandOutdoorTopPanel.Controls.Add(this.DemandOutdoorReleaseActionButton);
            this.DemandOutdoorTopPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.DemandOutdoorTopPanel.Location = new System.Drawing.Point(0, 0);
            this.DemandOutdoorTopPanel.Name = "DemandOutdoorTopPanel";
            this.DemandOutdoorTopPanel.Size = new System.Drawing.Size(780, 27);
            this.DemandOutdoorTopPanel.TabIndex = 2;
            // 
            // DemandOutdoorHeadLabel
            // 
            customFormatter1.FormatPattern = "";
            this.DemandOutdoorHeadLabel.CustomFormatter = customFormatter1;
            this.DemandOutdoorHeadLabel.Location = new System.Drawing.Point(0, 0);
            this.DemandOutdoorHeadLabel.Margin = new System.Windows.Forms.Padding(0);
            this.DemandOutdoorHeadLabel.Name = "DemandOutdoorHeadLabel";
            this.DemandOutdoorHeadLabel.Size = new System.Drawing.Size(130, 25);
            this.DemandOutdoorHeadLabel.TabIndex = 0;
            this.DemandOutdoorHeadLabel.Text = "デマンド率";
            this.DemandOutdoorHeadLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.DemandOutdoorHeadLabel.Value = "デマンド率";
            // 
            // DemandOutdoorComboBox
            // 
            this.DemandOutdoorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.DemandOutdoorComboBox.FormattingEnabled = true;
            this.DemandOutdoorComboBox.Location = new System.Drawing.Point(133, 1);
            this.DemandOutdoorComboBox.Margin = new System.Windows.Forms.Padding(3, 1, 3, 3);
            this.DemandOutdoorComboBox.Name = "DemandOutdoorComboBox";
            this.DemandOutdoorComboBox.Size = new System.Drawing.Size(70, 20);
            this.DemandOutdoorComboBox.TabIndex = 4;
            // 
            // DetailedDemandOutdoorComboBox
            // 
            this.DetailedDemandOutdoorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.DetailedDemandOutdoorComboBox.FormattingEnabled = true;
            this.DetailedDemandOutdoorComboBox.Location = new System.Drawing.Point(133, 1);
            this.DetailedDemandOutdoorComboBox.Margin = new System.Windows.Forms.Padding(3, 1, 3, 3);
            this.DetailedDemandOutdoorComboBox.Name = "DetailedDemandOutdoorComboBox";
            this.DetailedDemandOutdoorComboBox.Size = new System.Drawing.Size(70, 20);
            this.DetailedDemandOutdoorComboBox.Visible = false;
            // 
            // DemandOutdoorUnitLabel
            // 
            customFormatter2.FormatPattern = "";
            this.DemandOutdoorUnitLabel.CustomFormatter = customFormatter2;
            this.DemandOutdoorUnitLabel.Location = new System.Drawing.Point(206, 3);
            this.DemandOutdoorUnitLabel.Margin = new System.Windows.Forms.Padding(0, 3, 3, 3);
            this.DemandOutdoorUnitLabel.Name = "DemandOutdoorUnitLabel";
            this.DemandOutdoorUnitLabel.Size = new System.Drawing.Size(16, 22);
            this.DemandOutdoorUnitLabel.TabIndex = 5;
            this.DemandOutdoorUnitLabel.Text = "%";
            this.DemandOutdoorUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.DemandOutdoorUnitLabel.Value = "%";
            // 
            // DemandOutdoorSetupActionButton
            // 
            this.DemandOutdoorSetupActionButton.Location = new System.Drawing.Point(230, 1);
            this.DemandOutdoorSetupActionButton.Margin = new System.Windows.Forms.Padding(5, 1, 5, 1);
            this.DemandOutdoorSetupActionButton.Name = "DemandOutdoorSetupActionButton";
            this.DemandOutdoorSetupActionButton.Size = new System.Drawing.Size(75, 23);
            this.DemandOutdoorSetupActionButton.TabIndex = 1;
            this.DemandOutdoorSetupActionButton.Text = "設定";
            this.DemandOutdoorSetupActionButton.UseVisualStyleBackColor = true;
            // 
            // DemandOutdoorReleaseActionButton
            // 
            this.DemandOutdoorReleaseActionButton.Location = new System.Drawing.Point(315, 1);
            this.DemandOutdoorReleaseActionButton.Margin = new System.Windows.Forms.Padding(5, 1, 5, 1);
            this.DemandOutdoorReleaseActionButton.Name = "DemandOutdoorReleaseActionButton";
            this.DemandOutdoorReleaseActionButton.Size = new System.Drawing.Size(75, 23);
            this.DemandOutdoorReleaseActionButton.TabIndex = 2;
            this.DemandOutdoorReleaseActionButton.Text = "解除";
            this.DemandOutdoorReleaseActionButton.UseVisualStyleBackColor = true;
            // 
            // DemandOutdoorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.DemandOutdoorGrid);
            this.Controls.Add(this.DemandOutdoorTopPanel);
            this.Name = "DemandOutdoorGridView";
            this.Size = new System.Drawing.Size(780, 245);
            ((System.ComponentModel.ISupportInitialize)(this.DemandOutdoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DemandOutdoorDataSource)).EndInit();
            this.DemandOutdoorTopPanel.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
