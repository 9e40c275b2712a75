namespace Midarel.SFC.UI.Forms.Control
{
    partial class OutdoorGridView
    {
        private System.ComponentModel.IContainer components;

        #region Component Designer generated code

        ///<summary>
        ///Required for Designer support - do not modify
        ///the contents of this method with the code editor.
        ///</summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("OutdoorViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_Address = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Address");
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_LineAddress = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CombinatedModel");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_ModelName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_UnitName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_ModelNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelNo");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_PowerMeterChannel = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerMeterChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_LocalSerialNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LocalSerialNo");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_ParentID = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentID");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_ModelID = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelID");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn dataColumn_IsParent = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsParent");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            this.OutdoorGrid = new BasicGrid();
            this.OutdoorViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // OutdoorGrid
            this.OutdoorGrid.DataSource = this.OutdoorViewModelBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.OutdoorGrid.DisplayLayout.Appearance = appearance1;
            dataColumn_Address.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            dataColumn_Address.Header.Editor = null;
            dataColumn_Address.Header.VisiblePosition = 0;
            dataColumn_Address.MinWidth = 50;
            dataColumn_Address.NullText = "_";
            dataColumn_Address.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            dataColumn_Address.Width = 55;
            appearance2.TextHAlignAsString = "Right";
            dataColumn_LineAddress.CellAppearance = appearance2;
            dataColumn_LineAddress.Header.Editor = null;
            dataColumn_LineAddress.Header.VisiblePosition = 1;
            dataColumn_LineAddress.MaskInput = "nn";
            dataColumn_LineAddress.MaxValue = 28;
            dataColumn_LineAddress.MinValue = 1;
            dataColumn_LineAddress.MinWidth = 70;
            dataColumn_LineAddress.PromptChar = ' ';
            dataColumn_LineAddress.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            dataColumn_LineAddress.Width = 70;
            appearance3.Cursor = System.Windows.Forms.Cursors.Hand;
            dataColumn9.CellAppearance = appearance3;
            dataColumn9.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
            dataColumn9.Header.Editor = null;
            dataColumn9.Header.VisiblePosition = 2;
            dataColumn9.MinWidth = 120;
            dataColumn9.Width = 225;
            dataColumn_ModelName.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            dataColumn_ModelName.Header.Editor = null;
            dataColumn_ModelName.Header.VisiblePosition = 3;
            dataColumn_ModelName.MinWidth = 70;
            dataColumn_ModelName.Width = 165;
            dataColumn_UnitName.Header.Editor = null;
            dataColumn_UnitName.Header.VisiblePosition = 4;
            dataColumn_UnitName.MaxLength = 100;
            dataColumn_UnitName.MinWidth = 70;
            dataColumn_UnitName.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            dataColumn_UnitName.Width = 120;
            dataColumn_ModelNo.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance5.TextHAlignAsString = "Right";
            dataColumn_ModelNo.CellAppearance = appearance5;
            dataColumn_ModelNo.Header.Editor = null;
            dataColumn_ModelNo.Header.VisiblePosition = 5;
            dataColumn_ModelNo.MinWidth = 90;
            dataColumn_ModelNo.PromptChar = ' ';
            dataColumn_ModelNo.Width = 110;
            dataColumn_PowerMeterChannel.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            dataColumn_PowerMeterChannel.Header.Editor = null;
            dataColumn_PowerMeterChannel.Header.VisiblePosition = 6;
            dataColumn_PowerMeterChannel.MinWidth = 90;
            dataColumn_PowerMeterChannel.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            dataColumn_PowerMeterChannel.Width = 165;
            appearance4.TextHAlignAsString = "Right";
            dataColumn_LocalSerialNo.CellAppearance = appearance4;
            dataColumn_LocalSerialNo.Header.Editor = null;
            dataColumn_LocalSerialNo.Header.VisiblePosition = 7;
            dataColumn_LocalSerialNo.MaskInput = "nnn";
            dataColumn_LocalSerialNo.MaxValue = 512;
            dataColumn_LocalSerialNo.MinValue = 0;
            dataColumn_LocalSerialNo.MinWidth = 90;
            dataColumn_LocalSerialNo.PromptChar = ' ';
            dataColumn_LocalSerialNo.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerPositiveWithSpin;
            dataColumn_LocalSerialNo.Width = 105;
            dataColumn_ParentID.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance6.TextHAlignAsString = "Right";
            dataColumn_ParentID.CellAppearance = appearance6;
            dataColumn_ParentID.Header.Editor = null;
            dataColumn_ParentID.Header.VisiblePosition = 8;
            dataColumn_ParentID.Hidden = true;
            dataColumn_ParentID.MinWidth = 55;
            dataColumn_ParentID.Width = 70;
            dataColumn_ModelID.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance7.TextHAlignAsString = "Right";
            dataColumn_ModelID.CellAppearance = appearance7;
            dataColumn_ModelID.Header.Editor = null;
            dataColumn_ModelID.Header.VisiblePosition = 9;
            dataColumn_ModelID.Hidden = true;
            dataColumn_ModelID.MinWidth = 55;
            dataColumn_ModelID.Width = 70;
            dataColumn_IsParent.Header.Editor = null;
            dataColumn_IsParent.Header.VisiblePosition = 10;
            dataColumn_IsParent.Hidden = true;
            // OutdoorGrid.DisplayLayout.UltraGridBand0
            ultraGridBand1.Columns.AddRange(new object[] {
            dataColumn_Address,
            dataColumn_LineAddress,
            dataColumn9,
            dataColumn_ModelName,
            dataColumn_UnitName,
            dataColumn_ModelNo,
            dataColumn_PowerMeterChannel,
            dataColumn_LocalSerialNo,
            dataColumn_ParentID,
            dataColumn_ModelID,
            dataColumn_IsParent});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance10.TextHAlignAsString = "Center";
            appearance10.TextVAlignAsString = "Middle";
            ultraGridBand1.Override.RowSelectorAppearance = appearance10;
            ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.VisibleIndex;
            ultraGridBand1.Override.RowSelectorWidth = 30;
            this.OutdoorGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.OutdoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.OutdoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.OutdoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance11.AlphaLevel = ((short)(240));
            appearance11.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.OutdoorGrid.DisplayLayout.Override.ActiveCellAppearance = appearance11;
            this.OutdoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.OutdoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.OutdoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.OutdoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.OutdoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.OutdoorGrid.DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy;
            appearance12.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.OutdoorGrid.DisplayLayout.Override.CellAppearance = appearance12;
            appearance8.TextHAlignAsString = "Left";
            this.OutdoorGrid.DisplayLayout.Override.EditCellAppearance = appearance8;
            this.OutdoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.OutdoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.OutdoorGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.OutdoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.OutdoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.OutdoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.OutdoorGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.OutdoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.OutdoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.OutdoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.OutdoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.OutdoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.OutdoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.OutdoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.OutdoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.OutdoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.OutdoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.OutdoorGrid.Location = new System.Drawing.Point(0, 0);
            this.OutdoorGrid.Name = "OutdoorGrid";
            this.OutdoorGrid.SheetKey = null;
            this.OutdoorGrid.Size = new System.Drawing.Size(650, 245);
            this.OutdoorGrid.TabIndex = 0;
            this.OutdoorGrid.Text = "outdoor";
            this.OutdoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.OutdoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // OutdoorViewModelBindingSource
            this.OutdoorViewModelBindingSource.DataSource = typeof(Models.OutdoorViewModel);
            // OutdoorGridView
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.OutdoorGrid);
            this.Name = "OutdoorGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.OutdoorViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private BasicGrid OutdoorGrid;
        private System.Windows.Forms.BindingSource OutdoorViewModelBindingSource;
    }
}
