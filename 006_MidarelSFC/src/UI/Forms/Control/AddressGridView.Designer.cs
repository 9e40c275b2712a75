namespace Midarel.SFC.UI.Forms.Control
{
    partial class AddressGridView
    {
        private System.ComponentModel.IContainer components;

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
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("AddressViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SystemName");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Type");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Index");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitNo");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Address");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsTcsNet");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsDigitalIO");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsPulse");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            this.TscNetNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.InterfaceAddressGrid = new BasicGrid();
            this.AddressViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.DigitalIoNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.PulseNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            ((System.ComponentModel.ISupportInitialize)(this.TscNetNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.InterfaceAddressGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.AddressViewModelBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DigitalIoNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PulseNumericEditor)).BeginInit();
            this.SuspendLayout();
            // 
            // TscNetNumericEditor
            // 
            appearance1.TextHAlignAsString = "Right";
            this.TscNetNumericEditor.Appearance = appearance1;
            this.TscNetNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.TscNetNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.TscNetNumericEditor.Location = new System.Drawing.Point(547, 223);
            this.TscNetNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.TscNetNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.TscNetNumericEditor.MaskInput = "nn";
            this.TscNetNumericEditor.MaxValue = 12;
            this.TscNetNumericEditor.MinValue = 1;
            this.TscNetNumericEditor.Name = "TscNetNumericEditor";
            this.TscNetNumericEditor.NullText = "0";
            this.TscNetNumericEditor.PromptChar = ' ';
            this.TscNetNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.TscNetNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnFocus;
            this.TscNetNumericEditor.SpinIncrement = 1;
            this.TscNetNumericEditor.TabIndex = 1;
            this.TscNetNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.TscNetNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.TscNetNumericEditor.Visible = false;
            // 
            // InterfaceAddressGrid
            // 
            this.InterfaceAddressGrid.DataSource = this.AddressViewModelBindingSource;
            appearance2.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.InterfaceAddressGrid.DisplayLayout.Appearance = appearance2;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance3.BackColor = System.Drawing.SystemColors.Control;
            appearance3.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance3.TextHAlignAsString = "Center";
            appearance3.TextVAlignAsString = "Middle";
            ultraGridColumn1.CellAppearance = appearance3;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.Fixed = true;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.MaxWidth = 300;
            ultraGridColumn1.MergedCellEvaluationType = Infragistics.Win.UltraWinGrid.MergedCellEvaluationType.MergeSameText;
            ultraGridColumn1.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
            ultraGridColumn1.MinWidth = 300;
            ultraGridColumn1.Width = 300;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance4.BackColor = System.Drawing.SystemColors.Control;
            appearance4.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance4.TextHAlignAsString = "Center";
            appearance4.TextVAlignAsString = "Middle";
            ultraGridColumn2.CellAppearance = appearance4;
            ultraGridColumn2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.Fixed = true;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.MaxWidth = 195;
            ultraGridColumn2.MergedCellEvaluationType = Infragistics.Win.UltraWinGrid.MergedCellEvaluationType.MergeSameText;
            ultraGridColumn2.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
            ultraGridColumn2.MinWidth = 195;
            ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn2.Width = 195;
            ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance5.BackColor = System.Drawing.SystemColors.Control;
            appearance5.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance5.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance5.TextHAlignAsString = "Center";
            appearance5.TextVAlignAsString = "Middle";
            ultraGridColumn3.CellAppearance = appearance5;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 3;
            ultraGridColumn3.Hidden = true;
            ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance6.BackColor = System.Drawing.SystemColors.Control;
            appearance6.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance6.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance6.TextHAlignAsString = "Center";
            appearance6.TextVAlignAsString = "Middle";
            ultraGridColumn4.CellAppearance = appearance6;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.Fixed = true;
            ultraGridColumn4.Header.VisiblePosition = 2;
            ultraGridColumn4.MaxWidth = 85;
            ultraGridColumn4.MinWidth = 85;
            ultraGridColumn4.Width = 85;
            appearance7.TextHAlignAsString = "Right";
            ultraGridColumn5.CellAppearance = appearance7;
            ultraGridColumn5.EditorComponent = this.TscNetNumericEditor;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.MinWidth = 70;
            ultraGridColumn5.Width = 125;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.Hidden = true;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.Hidden = true;
            ultraGridColumn8.Header.Editor = null;
            ultraGridColumn8.Header.VisiblePosition = 7;
            ultraGridColumn8.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.InterfaceAddressGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.InterfaceAddressGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.InterfaceAddressGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.InterfaceAddressGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.InterfaceAddressGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.InterfaceAddressGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance8.AlphaLevel = ((short)(240));
            appearance8.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.InterfaceAddressGrid.DisplayLayout.Override.ActiveCellAppearance = appearance8;
            this.InterfaceAddressGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.InterfaceAddressGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.InterfaceAddressGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.InterfaceAddressGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.InterfaceAddressGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance9.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.InterfaceAddressGrid.DisplayLayout.Override.CellAppearance = appearance9;
            this.InterfaceAddressGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.None;
            this.InterfaceAddressGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.InterfaceAddressGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.InterfaceAddressGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.InterfaceAddressGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.InterfaceAddressGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.InterfaceAddressGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.InterfaceAddressGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.InterfaceAddressGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.InterfaceAddressGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.InterfaceAddressGrid.DisplayLayout.UseFixedHeaders = true;
            this.InterfaceAddressGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.InterfaceAddressGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.InterfaceAddressGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.InterfaceAddressGrid.Location = new System.Drawing.Point(0, 0);
            this.InterfaceAddressGrid.Name = "InterfaceAddressGrid";
            this.InterfaceAddressGrid.SheetKey = null;
            this.InterfaceAddressGrid.Size = new System.Drawing.Size(650, 245);
            this.InterfaceAddressGrid.TabIndex = 0;
            this.InterfaceAddressGrid.Text = "address";
            this.InterfaceAddressGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.InterfaceAddressGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // AddressViewModelBindingSource
            // 
            this.AddressViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.AddressViewModel);
            // 
            // DigitalIoNumericEditor
            // 
            appearance10.TextHAlignAsString = "Right";
            this.DigitalIoNumericEditor.Appearance = appearance10;
            this.DigitalIoNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.DigitalIoNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.DigitalIoNumericEditor.Location = new System.Drawing.Point(441, 223);
            this.DigitalIoNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.DigitalIoNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.DigitalIoNumericEditor.MaskInput = "n";
            this.DigitalIoNumericEditor.MaxValue = 4;
            this.DigitalIoNumericEditor.MinValue = 1;
            this.DigitalIoNumericEditor.Name = "DigitalIoNumericEditor";
            this.DigitalIoNumericEditor.NullText = "0";
            this.DigitalIoNumericEditor.PromptChar = ' ';
            this.DigitalIoNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.DigitalIoNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnFocus;
            this.DigitalIoNumericEditor.SpinIncrement = 1;
            this.DigitalIoNumericEditor.TabIndex = 2;
            this.DigitalIoNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.DigitalIoNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.DigitalIoNumericEditor.Visible = false;
            // 
            // PulseNumericEditor
            // 
            appearance11.TextHAlignAsString = "Right";
            this.PulseNumericEditor.Appearance = appearance11;
            this.PulseNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.PulseNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.PulseNumericEditor.Location = new System.Drawing.Point(335, 223);
            this.PulseNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.PulseNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.PulseNumericEditor.MaskInput = "n";
            this.PulseNumericEditor.MaxValue = 4;
            this.PulseNumericEditor.MinValue = 1;
            this.PulseNumericEditor.Name = "PulseNumericEditor";
            this.PulseNumericEditor.NullText = "0";
            this.PulseNumericEditor.PromptChar = ' ';
            this.PulseNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.PulseNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnFocus;
            this.PulseNumericEditor.SpinIncrement = 1;
            this.PulseNumericEditor.TabIndex = 3;
            this.PulseNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.PulseNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.PulseNumericEditor.Visible = false;
            // 
            // AddressGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.PulseNumericEditor);
            this.Controls.Add(this.DigitalIoNumericEditor);
            this.Controls.Add(this.TscNetNumericEditor);
            this.Controls.Add(this.InterfaceAddressGrid);
            this.Name = "AddressGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.TscNetNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.InterfaceAddressGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.AddressViewModelBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DigitalIoNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PulseNumericEditor)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private BasicGrid InterfaceAddressGrid;
        private System.Windows.Forms.BindingSource AddressViewModelBindingSource;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor TscNetNumericEditor;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor DigitalIoNumericEditor;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor PulseNumericEditor;
    }
}
