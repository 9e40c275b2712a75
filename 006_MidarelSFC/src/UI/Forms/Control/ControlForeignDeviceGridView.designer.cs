using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinMaskedEdit;
using VALRIVIA.Framework.UI.Forms.Control;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Midarel.Entity;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
    partial class ControlForeignDeviceGridView
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private BasicGrid ControlForeignDeviceGrid;
        private System.Windows.Forms.BindingSource ControlForeignDeviceEntityBindingSource;
        internal System.Windows.Forms.Panel ControlForeignDeviceRightPanel;
        internal BasicButton ControlForeignDeviceDeleteButton;
        internal BasicButton ControlForeignDeviceAddButton;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("ControlForeignDeviceEntity", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn No = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.UltraWinGrid.UltraGridColumn IPAddress = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IPAddress");
            Infragistics.Win.UltraWinGrid.UltraGridColumn SubnetMask = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SubnetMask");
            Infragistics.Win.UltraWinGrid.UltraGridColumn PortNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PortNo");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TransmissionInterval = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TransmissionInterval");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            this.ControlForeignDeviceGrid = new BasicGrid();
            this.ControlForeignDeviceEntityBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.ControlForeignDeviceRightPanel = new System.Windows.Forms.Panel();
            this.ControlForeignDeviceDeleteButton = new BasicButton();
            this.ControlForeignDeviceAddButton = new BasicButton();
            ((System.ComponentModel.ISupportInitialize)(this.ControlForeignDeviceGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlForeignDeviceEntityBindingSource)).BeginInit();
            this.ControlForeignDeviceRightPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ControlForeignDeviceGrid
            // 
            this.ControlForeignDeviceGrid.DataSource = this.ControlForeignDeviceEntityBindingSource;
            appearance11.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.ControlForeignDeviceGrid.DisplayLayout.Appearance = appearance11;
            No.Header.Editor = null;
            No.Header.VisiblePosition = 0;
            No.Hidden = true;
            IPAddress.Header.Editor = null;
            IPAddress.Header.VisiblePosition = 1;
            IPAddress.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            IPAddress.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            IPAddress.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            IPAddress.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
            IPAddress.MinWidth = 100;
            IPAddress.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            IPAddress.Width = 150;
            SubnetMask.Header.Editor = null;
            SubnetMask.Header.VisiblePosition = 2;
            SubnetMask.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            SubnetMask.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            SubnetMask.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            SubnetMask.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
            SubnetMask.MinWidth = 100;
            SubnetMask.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            SubnetMask.Width = 150;
            appearance2.TextHAlignAsString = "Right";
            PortNo.CellAppearance = appearance2;
            PortNo.Header.Editor = null;
            PortNo.Header.VisiblePosition = 3;
            PortNo.MaxValue = 65535;
            PortNo.MinValue = 0;
            PortNo.MinWidth = 80;
            PortNo.PromptChar = ' ';
            PortNo.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            PortNo.Width = 95;
            appearance3.TextHAlignAsString = "Right";
            appearance3.TextVAlignAsString = "Top";
            TransmissionInterval.CellAppearance = appearance3;
            TransmissionInterval.Header.Editor = null;
            TransmissionInterval.Header.VisiblePosition = 4;
            TransmissionInterval.MaxValue = 65535;
            TransmissionInterval.MergedCellContentArea = Infragistics.Win.UltraWinGrid.MergedCellContentArea.VisibleRect;
            TransmissionInterval.MergedCellEvaluationType = Infragistics.Win.UltraWinGrid.MergedCellEvaluationType.MergeSameText;
            TransmissionInterval.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Never;
            TransmissionInterval.MinValue = 60;
            TransmissionInterval.MinWidth = 80;
            TransmissionInterval.PromptChar = ' ';
            TransmissionInterval.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            TransmissionInterval.Width = 120;
            ultraGridBand1.Columns.AddRange(new object[] {
            No,
            IPAddress,
            SubnetMask,
            PortNo,
            TransmissionInterval});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance4.TextHAlignAsString = "Center";
            appearance4.TextVAlignAsString = "Middle";
            ultraGridBand1.Override.RowSelectorAppearance = appearance4;
            ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.VisibleIndex;
            ultraGridBand1.Override.RowSelectorWidth = 30;
            this.ControlForeignDeviceGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.ControlForeignDeviceGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ControlForeignDeviceGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ControlForeignDeviceGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.AlphaLevel = ((short)(240));
            appearance5.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance6.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.CellAppearance = appearance6;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.MaxSelectedCells = 0;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ControlForeignDeviceGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.ControlForeignDeviceGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlForeignDeviceGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlForeignDeviceGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ControlForeignDeviceGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.ControlForeignDeviceGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ControlForeignDeviceGrid.DisplayLayout.UseFixedHeaders = true;
            this.ControlForeignDeviceGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ControlForeignDeviceGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ControlForeignDeviceGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ControlForeignDeviceGrid.Location = new System.Drawing.Point(0, 0);
            this.ControlForeignDeviceGrid.Name = "ControlForeignDeviceGrid";
            this.ControlForeignDeviceGrid.SheetKey = null;
            this.ControlForeignDeviceGrid.Size = new System.Drawing.Size(570, 245);
            this.ControlForeignDeviceGrid.TabIndex = 0;
            this.ControlForeignDeviceGrid.Text = "c_foreign";
            this.ControlForeignDeviceGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.ControlForeignDeviceGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // ControlForeignDeviceEntityBindingSource
            // 
            this.ControlForeignDeviceEntityBindingSource.DataSource = typeof(ControlForeignDeviceEntity);
            // 
            // ControlForeignDeviceRightPanel
            // 
            this.ControlForeignDeviceRightPanel.Controls.Add(this.ControlForeignDeviceDeleteButton);
            this.ControlForeignDeviceRightPanel.Controls.Add(this.ControlForeignDeviceAddButton);
            this.ControlForeignDeviceRightPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.ControlForeignDeviceRightPanel.Location = new System.Drawing.Point(570, 0);
            this.ControlForeignDeviceRightPanel.Margin = new System.Windows.Forms.Padding(3, 0, 0, 3);
            this.ControlForeignDeviceRightPanel.Name = "ControlForeignDeviceRightPanel";
            this.ControlForeignDeviceRightPanel.Size = new System.Drawing.Size(80, 245);
            this.ControlForeignDeviceRightPanel.TabIndex = 2;
            // 
            // ControlForeignDeviceDeleteButton
            // 
            this.ControlForeignDeviceDeleteButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ControlForeignDeviceDeleteButton.Location = new System.Drawing.Point(5, 37);
            this.ControlForeignDeviceDeleteButton.Name = "ControlForeignDeviceDeleteButton";
            this.ControlForeignDeviceDeleteButton.Size = new System.Drawing.Size(75, 23);
            this.ControlForeignDeviceDeleteButton.TabIndex = 4;
            this.ControlForeignDeviceDeleteButton.Text = "delete";
            this.ControlForeignDeviceDeleteButton.UseVisualStyleBackColor = true;
            // 
            // ControlForeignDeviceAddButton
            // 
            this.ControlForeignDeviceAddButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.ControlForeignDeviceAddButton.Location = new System.Drawing.Point(5, 0);
            this.ControlForeignDeviceAddButton.Name = "ControlForeignDeviceAddButton";
            this.ControlForeignDeviceAddButton.Size = new System.Drawing.Size(75, 23);
            this.ControlForeignDeviceAddButton.TabIndex = 3;
            this.ControlForeignDeviceAddButton.Text = "add";
            this.ControlForeignDeviceAddButton.UseVisualStyleBackColor = true;
            // 
            // ControlForeignDeviceGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.ControlForeignDeviceGrid);
            this.Controls.Add(this.ControlForeignDeviceRightPanel);
            this.Name = "ControlForeignDeviceGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.ControlForeignDeviceGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlForeignDeviceEntityBindingSource)).EndInit();
            this.ControlForeignDeviceRightPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
