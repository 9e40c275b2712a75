namespace Midarel.SFC.UI.Forms.Control
{
    partial class DemandControlIndoorGridView
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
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

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance layoutAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand band = new Infragistics.Win.UltraWinGrid.UltraGridBand("DemandControlIndoorViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn interfaceNoColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.Appearance interfaceNoAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn lineAddressColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.Appearance lineAddressAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn modelNoColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelNo");
            Infragistics.Win.Appearance modelNoAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn parentIdColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentID");
            Infragistics.Win.Appearance parentIdAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn modelNameColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelName");
            Infragistics.Win.Appearance modelNameAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn unitNameColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitName");
            Infragistics.Win.Appearance unitNameAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn targetFunctionColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TargetFunction");
            Infragistics.Win.Appearance targetFunctionAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn coolingCapacityColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CoolingCapacity");
            Infragistics.Win.Appearance coolingCapacityAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn heatingCapacityColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("HeatingCapacity");
            Infragistics.Win.Appearance heatingCapacityAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn isParentColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsParent");
            Infragistics.Win.UltraWinGrid.UltraGridColumn canEditCapacityColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CanEditCapacity");
            Infragistics.Win.Appearance bandCellAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance rowSelectorAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance activeCellAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance cellAppearance = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance editCellAppearance = new Infragistics.Win.Appearance();
            this.DemandControlIndoorGrid = new BasicGrid();
            this.DemandControlIndoorViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.DemandControlIndoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DemandControlIndoorViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // DemandControlIndoorGrid
            // 
            this.DemandControlIndoorGrid.DataSource = this.DemandControlIndoorViewModelBindingSource;
            layoutAppearance.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.DemandControlIndoorGrid.DisplayLayout.Appearance = layoutAppearance;
            interfaceNoColumn.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            interfaceNoAppearance.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            interfaceNoColumn.CellAppearance = interfaceNoAppearance;
            interfaceNoColumn.Header.Editor = null;
            interfaceNoColumn.Header.VisiblePosition = 0;
            interfaceNoColumn.MinWidth = 30;
            interfaceNoColumn.Width = 50;
            lineAddressColumn.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            lineAddressAppearance.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            lineAddressColumn.CellAppearance = lineAddressAppearance;
            lineAddressColumn.Header.Editor = null;
            lineAddressColumn.Header.VisiblePosition = 1;
            lineAddressColumn.MinWidth = 30;
            lineAddressColumn.Width = 70;
            modelNoColumn.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            modelNoAppearance.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            modelNoColumn.CellAppearance = modelNoAppearance;
            modelNoColumn.Header.Editor = null;
            modelNoColumn.Header.VisiblePosition = 2;
            modelNoColumn.MinWidth = 30;
            modelNoColumn.Width = 70;
            parentIdColumn.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            parentIdAppearance.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            parentIdColumn.CellAppearance = parentIdAppearance;
            parentIdColumn.Header.Editor = null;
            parentIdColumn.Header.VisiblePosition = 3;
            parentIdColumn.MinWidth = 30;
            parentIdColumn.Width = 70;
            modelNameColumn.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            modelNameAppearance.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            modelNameColumn.CellAppearance = modelNameAppearance;
            modelNameColumn.Header.Editor = null;
            modelNameColumn.Header.VisiblePosition = 4;
            modelNameColumn.MinWidth = 50;
            modelNameColumn.Width = 120;
            unitNameColumn.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            unitNameAppearance.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            unitNameColumn.CellAppearance = unitNameAppearance;
            unitNameColumn.Header.Editor = null;
            unitNameColumn.Header.VisiblePosition = 5;
            unitNameColumn.MinWidth = 50;
            unitNameColumn.Width = 120;
            targetFunctionAppearance.TextHAlignAsString = "Left";
            targetFunctionColumn.CellAppearance = targetFunctionAppearance;
            targetFunctionColumn.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            targetFunctionColumn.Header.Editor = null;
            targetFunctionColumn.Header.VisiblePosition = 6;
            targetFunctionColumn.MinWidth = 50;
            targetFunctionColumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            targetFunctionColumn.Width = 100;
            coolingCapacityAppearance.TextHAlignAsString = "Right";
            coolingCapacityColumn.CellAppearance = coolingCapacityAppearance;
            coolingCapacityColumn.Header.Editor = null;
            coolingCapacityColumn.Header.VisiblePosition = 7;
            coolingCapacityColumn.MaskInput = "nnn.nn";
            coolingCapacityColumn.MaxValue = 999D;
            coolingCapacityColumn.MinValue = 0D;
            coolingCapacityColumn.MinWidth = 50;
            coolingCapacityColumn.PromptChar = ' ';
            coolingCapacityColumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DoubleWithSpin;
            coolingCapacityColumn.Width = 100;
            heatingCapacityAppearance.TextHAlignAsString = "Right";
            heatingCapacityColumn.CellAppearance = heatingCapacityAppearance;
            heatingCapacityColumn.Header.Editor = null;
            heatingCapacityColumn.Header.VisiblePosition = 8;
            heatingCapacityColumn.MaskInput = "nnn.nn";
            heatingCapacityColumn.MaxValue = 999D;
            heatingCapacityColumn.MinValue = 0D;
            heatingCapacityColumn.MinWidth = 50;
            heatingCapacityColumn.PromptChar = ' ';
            heatingCapacityColumn.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DoubleWithSpin;
            heatingCapacityColumn.Width = 100;
            isParentColumn.Header.Editor = null;
            isParentColumn.Header.VisiblePosition = 9;
            isParentColumn.Hidden = true;
            canEditCapacityColumn.Header.Editor = null;
            canEditCapacityColumn.Header.VisiblePosition = 10;
            canEditCapacityColumn.Hidden = true;
            band.Columns.AddRange(new object[] {
            interfaceNoColumn,
            lineAddressColumn,
            modelNoColumn,
            parentIdColumn,
            modelNameColumn,
            unitNameColumn,
            targetFunctionColumn,
            coolingCapacityColumn,
            heatingCapacityColumn,
            isParentColumn,
            canEditCapacityColumn});
            bandCellAppearance.TextHAlignAsString = "Center";
            bandCellAppearance.TextVAlignAsString = "Middle";
            band.Override.CellAppearance = bandCellAppearance;
            band.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            band.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            band.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            rowSelectorAppearance.TextHAlignAsString = "Center";
            rowSelectorAppearance.TextVAlignAsString = "Middle";
            band.Override.RowSelectorAppearance = rowSelectorAppearance;
            band.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            band.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            band.Override.RowSelectorWidth = 30;
            band.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            band.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.DemandControlIndoorGrid.DisplayLayout.BandsSerializer.Add(band);
            this.DemandControlIndoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.DemandControlIndoorGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.DemandControlIndoorGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.DemandControlIndoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.DemandControlIndoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            activeCellAppearance.AlphaLevel = ((short)(240));
            activeCellAppearance.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.DemandControlIndoorGrid.DisplayLayout.Override.ActiveCellAppearance = activeCellAppearance;
            this.DemandControlIndoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.DemandControlIndoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.DemandControlIndoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.DemandControlIndoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.DemandControlIndoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            cellAppearance.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.DemandControlIndoorGrid.DisplayLayout.Override.CellAppearance = cellAppearance;
            editCellAppearance.TextHAlignAsString = "Left";
            this.DemandControlIndoorGrid.DisplayLayout.Override.EditCellAppearance = editCellAppearance;
            this.DemandControlIndoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
            this.DemandControlIndoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.DemandControlIndoorGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.DemandControlIndoorGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.DemandControlIndoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.DemandControlIndoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.DemandControlIndoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.DemandControlIndoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.DemandControlIndoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.DemandControlIndoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.DemandControlIndoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.DemandControlIndoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.DemandControlIndoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.DemandControlIndoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.DemandControlIndoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.DemandControlIndoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.DemandControlIndoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.DemandControlIndoorGrid.Location = new System.Drawing.Point(0, 0);
            this.DemandControlIndoorGrid.Name = "DemandControlIndoorGrid";
            this.DemandControlIndoorGrid.SheetKey = null;
            this.DemandControlIndoorGrid.Size = new System.Drawing.Size(650, 245);
            this.DemandControlIndoorGrid.TabIndex = 0;
            this.DemandControlIndoorGrid.Text = "control_mode";
            this.DemandControlIndoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.DemandControlIndoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // DemandControlIndoorViewModelBindingSource
            // 
            this.DemandControlIndoorViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.DemandControlIndoorViewModel);
            // 
            // DemandControlIndoorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.DemandControlIndoorGrid);
            this.Name = "DemandControlIndoorGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.DemandControlIndoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DemandControlIndoorViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private BasicGrid DemandControlIndoorGrid;
        private System.Windows.Forms.BindingSource DemandControlIndoorViewModelBindingSource;
    }
}
