namespace Midarel.SFC.UI.Forms.Control
{
	partial class CustomGridView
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
			Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("CustomViewModel", -1);
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelID");
			Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelName");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutdoorUnitAddress");
			Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerMeterChannel");
			Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutdoorUnitNo");
			Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
			Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
			this.CustomGrid = new BasicGrid();
			this.CustomViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
			((System.ComponentModel.ISupportInitialize)(this.CustomGrid)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.CustomViewModelBindingSource)).BeginInit();
			this.SuspendLayout();
			// 
			// CustomGrid
			// 
			this.CustomGrid.DataSource = this.CustomViewModelBindingSource;
			appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
			appearance1.BorderColor = System.Drawing.SystemColors.ControlDark;
			this.CustomGrid.DisplayLayout.Appearance = appearance1;
			ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			appearance2.TextHAlignAsString = "Right";
			ultraGridColumn1.CellAppearance = appearance2;
			ultraGridColumn1.Header.Editor = null;
			ultraGridColumn1.Header.VisiblePosition = 0;
			ultraGridColumn1.MinWidth = 70;
			ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			ultraGridColumn2.Header.Editor = null;
			ultraGridColumn2.Header.VisiblePosition = 1;
			ultraGridColumn2.MinWidth = 120;
			ultraGridColumn2.Width = 240;
			ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			appearance3.TextHAlignAsString = "Right";
			ultraGridColumn3.CellAppearance = appearance3;
			ultraGridColumn3.Header.Editor = null;
			ultraGridColumn3.Header.VisiblePosition = 2;
			ultraGridColumn3.MinWidth = 70;
			ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
			ultraGridColumn4.Header.Editor = null;
			ultraGridColumn4.Header.VisiblePosition = 3;
			ultraGridColumn4.MinWidth = 70;
			ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
			ultraGridColumn4.Width = 150;
			ultraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
			appearance4.TextHAlignAsString = "Right";
			ultraGridColumn5.CellAppearance = appearance4;
			ultraGridColumn5.Header.Editor = null;
			ultraGridColumn5.Header.VisiblePosition = 4;
			ultraGridColumn5.MinWidth = 70;
			ultraGridBand1.Columns.AddRange(new object[] {
			ultraGridColumn1,
			ultraGridColumn2,
			ultraGridColumn3,
			ultraGridColumn4,
			ultraGridColumn5});
			ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
			ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
			ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
			appearance5.TextHAlignAsString = "Center";
			appearance5.TextVAlignAsString = "Middle";
			ultraGridBand1.Override.RowSelectorAppearance = appearance5;
			ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
			ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
			ultraGridBand1.Override.RowSelectorWidth = 30;
			this.CustomGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
			this.CustomGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
			this.CustomGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
			this.CustomGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
			this.CustomGrid.DisplayLayout.MaxColScrollRegions = 1;
			this.CustomGrid.DisplayLayout.MaxRowScrollRegions = 1;
			appearance6.AlphaLevel = ((short)(240));
			appearance6.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
			this.CustomGrid.DisplayLayout.Override.ActiveCellAppearance = appearance6;
			this.CustomGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
			this.CustomGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
			this.CustomGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
			this.CustomGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
			this.CustomGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
			appearance7.BackColor = System.Drawing.SystemColors.ControlLight;
			this.CustomGrid.DisplayLayout.Override.CardAreaAppearance = appearance7;
			appearance8.BorderColor = System.Drawing.SystemColors.ControlDark;
			this.CustomGrid.DisplayLayout.Override.CellAppearance = appearance8;
			appearance9.TextHAlignAsString = "Left";
			appearance9.TextVAlignAsString = "Middle";
			this.CustomGrid.DisplayLayout.Override.EditCellAppearance = appearance9;
			this.CustomGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
			this.CustomGrid.DisplayLayout.Override.MaxSelectedCells = 1;
			this.CustomGrid.DisplayLayout.Override.MaxSelectedRows = 0;
			this.CustomGrid.DisplayLayout.Override.MinRowHeight = 22;
			this.CustomGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
			this.CustomGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
			this.CustomGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
			this.CustomGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
			this.CustomGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
			this.CustomGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
			this.CustomGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
			this.CustomGrid.Dock = System.Windows.Forms.DockStyle.Fill;
			this.CustomGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
			this.CustomGrid.Location = new System.Drawing.Point(0, 0);
			this.CustomGrid.Name = "CustomGrid";
			this.CustomGrid.SheetKey = null;
			this.CustomGrid.Size = new System.Drawing.Size(650, 245);
			this.CustomGrid.TabIndex = 0;
			this.CustomGrid.Text = "custom";
			this.CustomGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
			this.CustomGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
			// 
			// CustomViewModelBindingSource
			// 
			this.CustomViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.CustomViewModel);
			// 
			// CustomGridView
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
			this.Controls.Add(this.CustomGrid);
			this.Name = "CustomGridView";
			this.Size = new System.Drawing.Size(650, 245);
			((System.ComponentModel.ISupportInitialize)(this.CustomGrid)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.CustomViewModelBindingSource)).EndInit();
			this.ResumeLayout(false);
		}

		#endregion

		private BasicGrid CustomGrid;
		private System.Windows.Forms.BindingSource CustomViewModelBindingSource;
	}
}
