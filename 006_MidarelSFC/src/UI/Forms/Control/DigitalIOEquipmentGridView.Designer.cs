namespace Midarel.SFC.UI.Forms.Control;

partial class DigitalIOEquipmentGridView
{
    /// <summary>必要なデザイナー変数です。</summary>
    private System.ComponentModel.IContainer components = null;

    /// <summary>使用中のリソースをすべてクリーンアップします。</summary>
    /// <param name="disposing">マネージド リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
    protected override void Dispose(bool disposing)
    {
        if (disposing && (components != null))
        {
            components.Dispose();
        }
        base.Dispose(disposing);
    }

    #region コンポーネント デザイナーで生成されたコード

    private void InitializeComponent()
    {
        this.components = new System.ComponentModel.Container();
        Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("DigitalIOEquipmentSetting", -1);
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeviceOperationMonitoringChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeviceAlarmMonitoringChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeviceOperationOutputChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeviceProhibitedHandOutputChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EquipmentName");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FloorNo");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TenantNo");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AreaNo");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DoorLockChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FireAlarmChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InputStopChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InputOperationChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutputAlarmChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutputOperationChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerMeterChannel");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerFactor");
        Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EquipmentNumber");
        Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowOperationAnswerBack");
        Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn20 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModuleAddress");
        Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
        Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
        System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DigitalIOEquipmentGridView));
        this.DigitalIOEquipmentGrid = new BasicGrid();
        this.DigitalIOEquipmentSettingBindingSource = new System.Windows.Forms.BindingSource(this.components);
        this.DioEquipmentContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
        this.ContextCellCopyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.ContextCellIncrementToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        ((System.ComponentModel.ISupportInitialize)(this.DigitalIOEquipmentGrid)).BeginInit();
        ((System.ComponentModel.ISupportInitialize)(this.DigitalIOEquipmentSettingBindingSource)).BeginInit();
        this.DioEquipmentContextMenuStrip.SuspendLayout();
        this.SuspendLayout();
        // 
        // DigitalIOEquipmentGrid
        // 
        this.DigitalIOEquipmentGrid.DataSource = this.DigitalIOEquipmentSettingBindingSource;
        appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
        this.DigitalIOEquipmentGrid.DisplayLayout.Appearance = appearance1;
        ultraGridColumn1.Header.Editor = null;
        ultraGridColumn1.Header.VisiblePosition = 6;
        ultraGridColumn1.Hidden = true;
        ultraGridColumn2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn2.Header.Editor = null;
        ultraGridColumn2.Header.Fixed = true;
        ultraGridColumn2.Header.VisiblePosition = 0;
        ultraGridColumn2.MinWidth = 50;
        ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn2.Width = 120;
        ultraGridColumn3.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn3.Header.Editor = null;
        ultraGridColumn3.Header.Fixed = true;
        ultraGridColumn3.Header.VisiblePosition = 1;
        ultraGridColumn3.MinWidth = 50;
        ultraGridColumn3.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn3.Width = 120;
        ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn4.Header.Editor = null;
        ultraGridColumn4.Header.Fixed = true;
        ultraGridColumn4.Header.VisiblePosition = 2;
        ultraGridColumn4.MinWidth = 50;
        ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn4.Width = 120;
        ultraGridColumn5.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn5.Header.Editor = null;
        ultraGridColumn5.Header.Fixed = true;
        ultraGridColumn5.Header.VisiblePosition = 3;
        ultraGridColumn5.Hidden = true;
        ultraGridColumn5.MinWidth = 50;
        ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn5.Width = 120;
        ultraGridColumn6.Header.Editor = null;
        ultraGridColumn6.Header.Fixed = true;
        ultraGridColumn6.Header.VisiblePosition = 5;
        ultraGridColumn6.MaxLength = 100;
        ultraGridColumn6.MinWidth = 50;
        ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
        ultraGridColumn6.Width = 120;
        ultraGridColumn7.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn7.Header.Editor = null;
        ultraGridColumn7.Header.VisiblePosition = 7;
        ultraGridColumn7.MinWidth = 50;
        ultraGridColumn7.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn7.Width = 75;
        ultraGridColumn8.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn8.Header.Editor = null;
        ultraGridColumn8.Header.VisiblePosition = 8;
        ultraGridColumn8.MinWidth = 50;
        ultraGridColumn8.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn8.Width = 75;
        ultraGridColumn9.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn9.Header.Editor = null;
        ultraGridColumn9.Header.VisiblePosition = 9;
        ultraGridColumn9.MinWidth = 50;
        ultraGridColumn9.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn9.Width = 75;
        ultraGridColumn10.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn10.Header.Editor = null;
        ultraGridColumn10.Header.VisiblePosition = 10;
        ultraGridColumn10.MinWidth = 50;
        ultraGridColumn10.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn10.Width = 85;
        ultraGridColumn11.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn11.Header.Editor = null;
        ultraGridColumn11.Header.VisiblePosition = 11;
        ultraGridColumn11.MinWidth = 50;
        ultraGridColumn11.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn11.Width = 85;
        ultraGridColumn12.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn12.Header.Editor = null;
        ultraGridColumn12.Header.VisiblePosition = 12;
        ultraGridColumn12.MinWidth = 50;
        ultraGridColumn12.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn12.Width = 85;
        ultraGridColumn13.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn13.Header.Editor = null;
        ultraGridColumn13.Header.VisiblePosition = 13;
        ultraGridColumn13.MinWidth = 50;
        ultraGridColumn13.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn13.Width = 85;
        ultraGridColumn14.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn14.Header.Editor = null;
        ultraGridColumn14.Header.VisiblePosition = 14;
        ultraGridColumn14.MinWidth = 50;
        ultraGridColumn14.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn14.Width = 85;
        ultraGridColumn15.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn15.Header.Editor = null;
        ultraGridColumn15.Header.VisiblePosition = 15;
        ultraGridColumn15.MinWidth = 50;
        ultraGridColumn15.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn15.Width = 85;
        ultraGridColumn16.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn16.Header.Editor = null;
        ultraGridColumn16.Header.VisiblePosition = 16;
        ultraGridColumn16.MinWidth = 50;
        ultraGridColumn16.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn16.Width = 85;
        appearance2.TextHAlignAsString = "Right";
        ultraGridColumn17.CellAppearance = appearance2;
        ultraGridColumn17.Header.Editor = null;
        ultraGridColumn17.Header.VisiblePosition = 17;
        ultraGridColumn17.MaskInput = "{LOC}nnnnn.nn";
        ultraGridColumn17.MaxValue = 99999.99D;
        ultraGridColumn17.MinValue = 0D;
        ultraGridColumn17.MinWidth = 50;
        ultraGridColumn17.PromptChar = ' ';
        ultraGridColumn17.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DoublePositive;
        ultraGridColumn17.Width = 160;
        ultraGridColumn18.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
        appearance3.TextHAlignAsString = "Right";
        ultraGridColumn18.CellAppearance = appearance3;
        ultraGridColumn18.Header.Editor = null;
        ultraGridColumn18.Header.VisiblePosition = 18;
        ultraGridColumn18.MinWidth = 50;
        ultraGridColumn18.Width = 100;
        ultraGridColumn19.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
        ultraGridColumn19.Header.Editor = null;
        ultraGridColumn19.Header.Fixed = true;
        ultraGridColumn19.Header.VisiblePosition = 4;
        ultraGridColumn19.MinWidth = 50;
        ultraGridColumn19.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
        ultraGridColumn19.Width = 120;
        ultraGridColumn20.Header.Editor = null;
        ultraGridColumn20.Header.VisiblePosition = 19;
        ultraGridColumn20.Hidden = true;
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
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18,
            ultraGridColumn19,
            ultraGridColumn20});
        ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
        ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
        ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
        appearance4.TextHAlignAsString = "Center";
        appearance4.TextVAlignAsString = "Middle";
        ultraGridBand1.Override.RowSelectorAppearance = appearance4;
        ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
        ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
        ultraGridBand1.Override.RowSelectorWidth = 30;
        ultraGridBand1.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
        this.DigitalIOEquipmentGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
        this.DigitalIOEquipmentGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
        this.DigitalIOEquipmentGrid.DisplayLayout.MaxColScrollRegions = 1;
        this.DigitalIOEquipmentGrid.DisplayLayout.MaxRowScrollRegions = 1;
        appearance5.AlphaLevel = ((short)(240));
        appearance5.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste)));
        appearance6.BorderColor = System.Drawing.SystemColors.ControlDark;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.CellAppearance = appearance6;
        appearance7.TextHAlignAsString = "Left";
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.EditCellAppearance = appearance7;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.MinRowHeight = 22;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Extended;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.Single;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
        this.DigitalIOEquipmentGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
        this.DigitalIOEquipmentGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = ((System.Drawing.Image)(resources.GetObject("DigitalIOEquipmentGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage")));
        this.DigitalIOEquipmentGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = ((System.Drawing.Image)(resources.GetObject("DigitalIOEquipmentGrid.DisplayLayout.RowSelectorImages.ActiveRowImage")));
        this.DigitalIOEquipmentGrid.DisplayLayout.RowSelectorImages.DataChangedImage = ((System.Drawing.Image)(resources.GetObject("DigitalIOEquipmentGrid.DisplayLayout.RowSelectorImages.DataChangedImage")));
        this.DigitalIOEquipmentGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
        this.DigitalIOEquipmentGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
        this.DigitalIOEquipmentGrid.DisplayLayout.UseFixedHeaders = true;
        this.DigitalIOEquipmentGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
        this.DigitalIOEquipmentGrid.Dock = System.Windows.Forms.DockStyle.Fill;
        this.DigitalIOEquipmentGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
        this.DigitalIOEquipmentGrid.Location = new System.Drawing.Point(0, 0);
        this.DigitalIOEquipmentGrid.Name = "DigitalIOEquipmentGrid";
        this.DigitalIOEquipmentGrid.SheetKey = null;
        this.DigitalIOEquipmentGrid.Size = new System.Drawing.Size(650, 245);
        this.DigitalIOEquipmentGrid.TabIndex = 0;
        this.DigitalIOEquipmentGrid.Text = "s";
        this.DigitalIOEquipmentGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
        this.DigitalIOEquipmentGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
        // 
        // DigitalIOEquipmentSettingBindingSource
        // 
        this.DigitalIOEquipmentSettingBindingSource.DataSource = typeof(Midarel.Entity.DigitalIOEquipmentSetting);
        // 
        // DioEquipmentContextMenuStrip
        // 
        this.DioEquipmentContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ContextCellCopyToolStripMenuItem,
            this.ContextCellIncrementToolStripMenuItem});
        this.DioEquipmentContextMenuStrip.Name = "ModelContextMenuStrip";
        this.DioEquipmentContextMenuStrip.Size = new System.Drawing.Size(198, 48);
        // 
        // ContextCellCopyToolStripMenuItem
        // 
        this.ContextCellCopyToolStripMenuItem.Name = "ContextCellCopyToolStripMenuItem";
        this.ContextCellCopyToolStripMenuItem.Size = new System.Drawing.Size(197, 22);
        this.ContextCellCopyToolStripMenuItem.Text = "cell copy from top";
        // 
        // ContextCellIncrementToolStripMenuItem
        // 
        this.ContextCellIncrementToolStripMenuItem.Name = "ContextCellIncrementToolStripMenuItem";
        this.ContextCellIncrementToolStripMenuItem.Size = new System.Drawing.Size(197, 22);
        this.ContextCellIncrementToolStripMenuItem.Text = "cell increment from top";
        // 
        // DigitalIOEquipmentGridView
        // 
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
        this.Controls.Add(this.DigitalIOEquipmentGrid);
        this.Name = "DigitalIOEquipmentGridView";
        this.Size = new System.Drawing.Size(650, 245);
        ((System.ComponentModel.ISupportInitialize)(this.DigitalIOEquipmentGrid)).EndInit();
        ((System.ComponentModel.ISupportInitialize)(this.DigitalIOEquipmentSettingBindingSource)).EndInit();
        this.DioEquipmentContextMenuStrip.ResumeLayout(false);
        this.ResumeLayout(false);
    }

    #endregion

    private BasicGrid DigitalIOEquipmentGrid;
    private System.Windows.Forms.BindingSource DigitalIOEquipmentSettingBindingSource;
    private System.Windows.Forms.ContextMenuStrip DioEquipmentContextMenuStrip;
    private System.Windows.Forms.ToolStripMenuItem ContextCellCopyToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem ContextCellIncrementToolStripMenuItem;
}
