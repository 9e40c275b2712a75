using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
    partial class ConnectedDeviceListGridView
    {
        private System.ComponentModel.IContainer components = null;

        private BasicGrid ConnectedTccLinkGrid;
        private System.Windows.Forms.BindingSource ConnectedDeviceListBindingSource;

        private System.Windows.Forms.TableLayoutPanel BaseTableLayoutPanel;
        private System.Windows.Forms.GroupBox TccLinkGroupBox;
        private System.Windows.Forms.GroupBox ParentIndoorGroupBox;
        private BasicGrid ConnectedParentIndoorGrid;
        private System.Windows.Forms.GroupBox LineAddressGroupBox;
        private BasicGrid ConnectedLinkAddressGrid;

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
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ConnectedDeviceListViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentIndoorNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ConnectedIndoorCount");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TargetDeviceNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCautionData");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ConnectedDeviceListViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentIndoorNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ConnectedIndoorCount");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TargetDeviceNo");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCautionData");
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand3 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ConnectedDeviceListViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentIndoorNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ConnectedIndoorCount");
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TargetDeviceNo");
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCautionData");
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            this.BaseTableLayoutPanel = new System.Windows.Forms.TableLayoutPanel();
            this.ParentIndoorGroupBox = new System.Windows.Forms.GroupBox();
            this.ConnectedParentIndoorGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.ConnectedDeviceListBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.LineAddressGroupBox = new System.Windows.Forms.GroupBox();
            this.ConnectedLinkAddressGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.TccLinkGroupBox = new System.Windows.Forms.GroupBox();
            this.ConnectedTccLinkGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.BaseTableLayoutPanel.SuspendLayout();
            this.ParentIndoorGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedParentIndoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedDeviceListBindingSource)).BeginInit();
            this.LineAddressGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedLinkAddressGrid)).BeginInit();
            this.TccLinkGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedTccLinkGrid)).BeginInit();
            this.SuspendLayout();
            // 
            // BaseTableLayoutPanel
            // 
            this.BaseTableLayoutPanel.ColumnCount = 3;
            this.BaseTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 27.65095F));
            this.BaseTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.64773F));
            this.BaseTableLayoutPanel.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 38.70132F));
            this.BaseTableLayoutPanel.Controls.Add(this.ParentIndoorGroupBox, 2, 0);
            this.BaseTableLayoutPanel.Controls.Add(this.LineAddressGroupBox, 1, 0);
            this.BaseTableLayoutPanel.Controls.Add(this.TccLinkGroupBox, 0, 0);
            this.BaseTableLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.BaseTableLayoutPanel.Location = new System.Drawing.Point(0, 0);
            this.BaseTableLayoutPanel.Margin = new System.Windows.Forms.Padding(0);
            this.BaseTableLayoutPanel.Name = "BaseTableLayoutPanel";
            this.BaseTableLayoutPanel.RowCount = 1;
            this.BaseTableLayoutPanel.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.BaseTableLayoutPanel.Size = new System.Drawing.Size(970, 497);
            this.BaseTableLayoutPanel.TabIndex = 1;
            // 
            // ParentIndoorGroupBox
            // 
            this.ParentIndoorGroupBox.Controls.Add(this.ConnectedParentIndoorGrid);
            this.ParentIndoorGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ParentIndoorGroupBox.Location = new System.Drawing.Point(598, 6);
            this.ParentIndoorGroupBox.Margin = new System.Windows.Forms.Padding(4, 6, 4, 6);
            this.ParentIndoorGroupBox.Name = "ParentIndoorGroupBox";
            this.ParentIndoorGroupBox.Padding = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.ParentIndoorGroupBox.Size = new System.Drawing.Size(368, 485);
            this.ParentIndoorGroupBox.TabIndex = 2;
            this.ParentIndoorGroupBox.TabStop = false;
            this.ParentIndoorGroupBox.Text = "parent indoor";
            // 
            // ConnectedParentIndoorGrid
            //
            this.ConnectedParentIndoorGrid.DataSource = this.ConnectedDeviceListBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            appearance1.ForeColorDisabled = System.Drawing.Color.Red;
            this.ConnectedParentIndoorGrid.DisplayLayout.Appearance = appearance1;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.Hidden = true;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.Hidden = true;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.Hidden = true;
            ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance2.TextHAlignAsString = "Center";
            ultraGridColumn4.CellAppearance = appearance2;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 4;
            ultraGridColumn4.Width = 140;
            ultraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance3.TextHAlignAsString = "Center";
            ultraGridColumn5.CellAppearance = appearance3;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 3;
            ultraGridColumn5.Width = 120;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.Override.RowSelectorWidth = 35;
            this.ConnectedParentIndoorGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.ConnectedParentIndoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ConnectedParentIndoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ConnectedParentIndoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.AlphaLevel = ((short)(240));
            appearance5.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 0;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste)));
            appearance6.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.CellAppearance = appearance6;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedParentIndoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.ConnectedParentIndoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = Resources.RowSelectorBlankImage;
            this.ConnectedParentIndoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Resources.RowSelectorBlankImage;
            this.ConnectedParentIndoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = Resources.RowSelectorBlankImage;
            this.ConnectedParentIndoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.ConnectedParentIndoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ConnectedParentIndoorGrid.DisplayLayout.SelectionOverlayBorderThickness = 0;
            this.ConnectedParentIndoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.ConnectedParentIndoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ConnectedParentIndoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ConnectedParentIndoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ConnectedParentIndoorGrid.Location = new System.Drawing.Point(4, 16);
            this.ConnectedParentIndoorGrid.Name = "ConnectedParentIndoorGrid";
            this.ConnectedParentIndoorGrid.SheetKey = null;
            this.ConnectedParentIndoorGrid.Size = new System.Drawing.Size(360, 465);
            this.ConnectedParentIndoorGrid.TabIndex = 0;
            this.ConnectedParentIndoorGrid.Text = "tcclink";
            this.ConnectedParentIndoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.ConnectedParentIndoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // ConnectedDeviceListBindingSource
            // 
            this.ConnectedDeviceListBindingSource.DataSource = typeof(Models.ConnectedDeviceListViewModel);
            // 
            // LineAddressGroupBox
            // 
            this.LineAddressGroupBox.Controls.Add(this.ConnectedLinkAddressGrid);
            this.LineAddressGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.LineAddressGroupBox.Location = new System.Drawing.Point(272, 6);
            this.LineAddressGroupBox.Margin = new System.Windows.Forms.Padding(4, 6, 4, 6);
            this.LineAddressGroupBox.Name = "LineAddressGroupBox";
            this.LineAddressGroupBox.Padding = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.LineAddressGroupBox.Size = new System.Drawing.Size(318, 485);
            this.LineAddressGroupBox.TabIndex = 1;
            this.LineAddressGroupBox.TabStop = false;
            this.LineAddressGroupBox.Text = "line address";
            // 
            // ConnectedLinkAddressGrid
            //
            this.ConnectedLinkAddressGrid.DataSource = this.ConnectedDeviceListBindingSource;
            appearance7.BackColor = System.Drawing.SystemColors.AppWorkspace;
            appearance7.ForeColorDisabled = System.Drawing.Color.Red;
            this.ConnectedLinkAddressGrid.DisplayLayout.Appearance = appearance7;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.VisiblePosition = 0;
            ultraGridColumn7.Hidden = true;
            ultraGridColumn8.Header.Editor = null;
            ultraGridColumn8.Header.VisiblePosition = 1;
            ultraGridColumn8.Hidden = true;
            ultraGridColumn9.Header.Editor = null;
            ultraGridColumn9.Header.VisiblePosition = 2;
            ultraGridColumn9.Hidden = true;
            ultraGridColumn10.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance8.TextHAlignAsString = "Center";
            ultraGridColumn10.CellAppearance = appearance8;
            ultraGridColumn10.Header.Editor = null;
            ultraGridColumn10.Header.VisiblePosition = 4;
            ultraGridColumn10.Width = 140;
            ultraGridColumn11.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance9.TextHAlignAsString = "Center";
            ultraGridColumn11.CellAppearance = appearance9;
            ultraGridColumn11.Header.Editor = null;
            ultraGridColumn11.Header.VisiblePosition = 3;
            ultraGridColumn11.Width = 120;
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.Header.VisiblePosition = 5;
            ultraGridColumn12.Hidden = true;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn7,
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12});
            ultraGridBand2.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridBand2.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand2.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand2.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand2.Override.RowSelectorWidth = 35;
            this.ConnectedLinkAddressGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.ConnectedLinkAddressGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ConnectedLinkAddressGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ConnectedLinkAddressGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance10.AlphaLevel = ((short)(240));
            appearance10.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.ActiveCellAppearance = appearance10;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.ActiveCellBorderThickness = 0;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste)));
            appearance11.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.CellAppearance = appearance11;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedLinkAddressGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.ConnectedLinkAddressGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = Resources.RowSelectorBlankImage;
            this.ConnectedLinkAddressGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Resources.RowSelectorBlankImage;
            this.ConnectedLinkAddressGrid.DisplayLayout.RowSelectorImages.DataChangedImage = Resources.RowSelectorBlankImage;
            this.ConnectedLinkAddressGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.ConnectedLinkAddressGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ConnectedLinkAddressGrid.DisplayLayout.SelectionOverlayBorderThickness = 0;
            this.ConnectedLinkAddressGrid.DisplayLayout.UseFixedHeaders = true;
            this.ConnectedLinkAddressGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ConnectedLinkAddressGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ConnectedLinkAddressGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ConnectedLinkAddressGrid.Location = new System.Drawing.Point(4, 16);
            this.ConnectedLinkAddressGrid.Name = "ConnectedLinkAddressGrid";
            this.ConnectedLinkAddressGrid.SheetKey = null;
            this.ConnectedLinkAddressGrid.Size = new System.Drawing.Size(310, 465);
            this.ConnectedLinkAddressGrid.TabIndex = 0;
            this.ConnectedLinkAddressGrid.Text = "tcclink";
            this.ConnectedLinkAddressGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.ConnectedLinkAddressGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // TccLinkGroupBox
            // 
            this.TccLinkGroupBox.Controls.Add(this.ConnectedTccLinkGrid);
            this.TccLinkGroupBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.TccLinkGroupBox.Location = new System.Drawing.Point(4, 6);
            this.TccLinkGroupBox.Margin = new System.Windows.Forms.Padding(4, 6, 4, 6);
            this.TccLinkGroupBox.Name = "TccLinkGroupBox";
            this.TccLinkGroupBox.Padding = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.TccLinkGroupBox.Size = new System.Drawing.Size(260, 485);
            this.TccLinkGroupBox.TabIndex = 0;
            this.TccLinkGroupBox.TabStop = false;
            this.TccLinkGroupBox.Text = "tcc link line";
            // 
            // ConnectedTccLinkGrid
            //
            this.ConnectedTccLinkGrid.DataSource = this.ConnectedDeviceListBindingSource;
            appearance12.BackColor = System.Drawing.SystemColors.AppWorkspace;
            appearance12.ForeColorDisabled = System.Drawing.Color.Red;
            this.ConnectedTccLinkGrid.DisplayLayout.Appearance = appearance12;
            ultraGridColumn13.Header.Editor = null;
            ultraGridColumn13.Header.VisiblePosition = 0;
            ultraGridColumn13.Hidden = true;
            ultraGridColumn14.Header.Editor = null;
            ultraGridColumn14.Header.VisiblePosition = 1;
            ultraGridColumn14.Hidden = true;
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.Header.VisiblePosition = 2;
            ultraGridColumn15.Hidden = true;
            ultraGridColumn16.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance13.TextHAlignAsString = "Center";
            ultraGridColumn16.CellAppearance = appearance13;
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.Header.VisiblePosition = 4;
            ultraGridColumn16.Width = 140;
            ultraGridColumn17.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance14.TextHAlignAsString = "Center";
            ultraGridColumn17.CellAppearance = appearance14;
            ultraGridColumn17.Header.Editor = null;
            ultraGridColumn17.Header.VisiblePosition = 3;
            ultraGridColumn17.Width = 120;
            ultraGridColumn18.Header.Editor = null;
            ultraGridColumn18.Header.VisiblePosition = 5;
            ultraGridColumn18.Hidden = true;
            ultraGridBand3.Columns.AddRange(new object[] {
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18});
            ultraGridBand3.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridBand3.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand3.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand3.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand3.Override.RowSelectorWidth = 35;
            this.ConnectedTccLinkGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand3);
            this.ConnectedTccLinkGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ConnectedTccLinkGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ConnectedTccLinkGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance15.AlphaLevel = ((short)(240));
            appearance15.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.ActiveCellAppearance = appearance15;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.ActiveCellBorderThickness = 0;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste)));
            appearance16.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.CellAppearance = appearance16;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.ConnectedTccLinkGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.ConnectedTccLinkGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = Resources.RowSelectorBlankImage;
            this.ConnectedTccLinkGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Resources.RowSelectorBlankImage;
            this.ConnectedTccLinkGrid.DisplayLayout.RowSelectorImages.DataChangedImage = Resources.RowSelectorBlankImage;
            this.ConnectedTccLinkGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.ConnectedTccLinkGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ConnectedTccLinkGrid.DisplayLayout.SelectionOverlayBorderThickness = 0;
            this.ConnectedTccLinkGrid.DisplayLayout.UseFixedHeaders = true;
            this.ConnectedTccLinkGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ConnectedTccLinkGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ConnectedTccLinkGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ConnectedTccLinkGrid.Location = new System.Drawing.Point(4, 16);
            this.ConnectedTccLinkGrid.Name = "ConnectedTccLinkGrid";
            this.ConnectedTccLinkGrid.SheetKey = null;
            this.ConnectedTccLinkGrid.Size = new System.Drawing.Size(252, 465);
            this.ConnectedTccLinkGrid.TabIndex = 0;
            this.ConnectedTccLinkGrid.Text = "tcclink";
            this.ConnectedTccLinkGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.ConnectedTccLinkGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // ConnectedDeviceListGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.BaseTableLayoutPanel);
            this.Name = "ConnectedDeviceListGridView";
            this.Size = new System.Drawing.Size(970, 497);
            this.BaseTableLayoutPanel.ResumeLayout(false);
            this.ParentIndoorGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedParentIndoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedDeviceListBindingSource)).EndInit();
            this.LineAddressGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedLinkAddressGrid)).EndInit();
            this.TccLinkGroupBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ConnectedTccLinkGrid)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
