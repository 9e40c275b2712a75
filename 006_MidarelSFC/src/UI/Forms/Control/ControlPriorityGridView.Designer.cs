namespace Midarel.SFC.UI.Forms.Control
{
	partial class ControlPriorityGridView
	{
		/// <summary>
		/// 必要なデザイナー変数
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// 使用中のリソースをすべてクリーンアップ
		/// </summary>
		/// <param name="disposing">マネージ リソースを破棄する場合は true</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ControlPriorityEntity", -1);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Objects");
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Priority");
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			this.ControlPriorityGrid = new BasicGrid();
			this.ControlPriorityEntityBindingSource = new System.Windows.Forms.BindingSource(this.components);
			((System.ComponentModel.ISupportInitialize)(this.ControlPriorityGrid)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.ControlPriorityEntityBindingSource)).BeginInit();
			this.SuspendLayout();
			// 
			// ControlPriorityGrid
			// 
			this.ControlPriorityGrid.DataSource = this.ControlPriorityEntityBindingSource;
			appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
			this.ControlPriorityGrid.DisplayLayout.Appearance = appearance1;
			ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
			ultraGridColumn1.CellAppearance = appearance2;
			ultraGridColumn1.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
			ultraGridColumn1.Header.Editor = null;
			ultraGridColumn1.Header.VisiblePosition = 0;
			ultraGridColumn1.MaxWidth = 300;
			ultraGridColumn1.MinWidth = 150;
			ultraGridColumn1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridColumn2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
			ultraGridColumn2.Header.Editor = null;
			ultraGridColumn2.Header.VisiblePosition = 1;
			ultraGridColumn2.MinWidth = 100;
			ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridBand1.Columns.AddRange(new object[] {
			ultraGridColumn1,
			ultraGridColumn2});
			ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
			ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
			ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
			appearance3.TextHAlignAsString = "Center";
			appearance3.TextVAlignAsString = "Middle";
			ultraGridBand1.Override.RowSelectorAppearance = appearance3;
			ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
			ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
			ultraGridBand1.Override.RowSelectorWidth = 30;
			this.ControlPriorityGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
			this.ControlPriorityGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			this.ControlPriorityGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
			this.ControlPriorityGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
			this.ControlPriorityGrid.DisplayLayout.MaxColScrollRegions = 1;
			this.ControlPriorityGrid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance4.AlphaLevel = ((short)(240));
			appearance4.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
			this.ControlPriorityGrid.DisplayLayout.Override.ActiveCellAppearance = appearance4;
			this.ControlPriorityGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
			this.ControlPriorityGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
			this.ControlPriorityGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
			this.ControlPriorityGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
			this.ControlPriorityGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			appearance5.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
			this.ControlPriorityGrid.DisplayLayout.Override.CellAppearance = appearance5;
			this.ControlPriorityGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
			this.ControlPriorityGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
			this.ControlPriorityGrid.DisplayLayout.Override.MaxSelectedCells = 1;
			this.ControlPriorityGrid.DisplayLayout.Override.MaxSelectedRows = 0;
			this.ControlPriorityGrid.DisplayLayout.Override.MinRowHeight = 22;
			this.ControlPriorityGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
			this.ControlPriorityGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
			this.ControlPriorityGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
			this.ControlPriorityGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
			this.ControlPriorityGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
			this.ControlPriorityGrid.DisplayLayout.RowSelectorImages.DataChangedImage = Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
			this.ControlPriorityGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.ControlPriorityGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.ControlPriorityGrid.DisplayLayout.UseFixedHeaders = true;
			this.ControlPriorityGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
			this.ControlPriorityGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.ControlPriorityGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.ControlPriorityGrid.Location = new System.Drawing.Point(0, 0);
			this.ControlPriorityGrid.Name = "ControlPriorityGrid";
			this.ControlPriorityGrid.SheetKey = null;
			this.ControlPriorityGrid.Size = new System.Drawing.Size(650, 245);
			this.ControlPriorityGrid.TabIndex = 0;
			this.ControlPriorityGrid.Text = "c_priority";
			this.ControlPriorityGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
			this.ControlPriorityGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
			// 
			// ControlPriorityEntityBindingSource
			// 
			this.ControlPriorityEntityBindingSource.DataSource = typeof(Midarel.Entity.ControlPriorityEntity);
			// 
			// ControlPriorityGridView
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Controls.Add(this.ControlPriorityGrid);
			this.Name = "ControlPriorityGridView";
			this.Size = new System.Drawing.Size(650, 245);
			((System.ComponentModel.ISupportInitialize)(this.ControlPriorityGrid)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.ControlPriorityEntityBindingSource)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion

		private BasicGrid ControlPriorityGrid;
		private System.Windows.Forms.BindingSource ControlPriorityEntityBindingSource;
	}
}
