using VALRIVIA.Framework.UI.Forms.Control;

namespace Midarel.SFC.UI.Forms.Control
{
    partial class PeakcutOutdoorGridView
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
        /// デザイナー サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("PeakcutOutdoorViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelName");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitName");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Threshold1");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Threshold2");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Threshold3");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Threshold4");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsParent");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            VALRIVIA.Framework.Globalization.Formatter.CustomFormatter customFormatter1 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            VALRIVIA.Framework.Globalization.Formatter.CustomFormatter customFormatter2 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            this.PeakcutOutdoorGrid = new BasicGrid();
            this.PeakcutOutdoorViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.PeakcutOutdoorTopPanel = new System.Windows.Forms.FlowLayoutPanel();
            this.PeakcutOutdoorHeadLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.PeakcutOutdoorComboBox = new VALRIVIA.Framework.UI.Forms.Control.BasicComboBox();
            this.PeakcutOutdoorUnitLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.PeakcutOutdoorSetupActionButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutOutdoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutOutdoorViewModelBindingSource)).BeginInit();
            this.PeakcutOutdoorTopPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // PeakcutOutdoorGrid
            // 
            this.PeakcutOutdoorGrid.DataSource = this.PeakcutOutdoorViewModelBindingSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.PeakcutOutdoorGrid.DisplayLayout.Appearance = appearance1;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
            appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn1.CellAppearance = appearance2;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.MinWidth = 50;
            ultraGridColumn1.Width = 65;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
            appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn2.CellAppearance = appearance3;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.MinWidth = 50;
            ultraGridColumn2.Width = 80;
            ultraGridColumn3.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
            appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn3.CellAppearance = appearance4;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.MinWidth = 50;
            ultraGridColumn3.Width = 160;
            ultraGridColumn4.CellActivation = Infragistics.Win.UltraWinGrid.Activation.Disabled;
            appearance5.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridColumn4.CellAppearance = appearance5;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn4.MinWidth = 50;
            ultraGridColumn4.Width = 110;
            ultraGridColumn5.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.MinWidth = 50;
            ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn5.Width = 165;
            ultraGridColumn6.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.MinWidth = 50;
            ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn6.Width = 165;
            ultraGridColumn7.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.MinWidth = 50;
            ultraGridColumn7.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn7.Width = 165;
            ultraGridColumn8.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            ultraGridColumn8.Header.Editor = null;
            ultraGridColumn8.Header.VisiblePosition = 7;
            ultraGridColumn8.MinWidth = 50;
            ultraGridColumn8.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn8.Width = 165;
            ultraGridColumn9.Header.Editor = null;
            ultraGridColumn9.Header.VisiblePosition = 8;
            ultraGridColumn9.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8,
            ultraGridColumn9});
            appearance6.TextHAlignAsString = "Center";
            appearance6.TextVAlignAsString = "Middle";
            ultraGridBand1.Override.CellAppearance = appearance6;
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance7.TextHAlignAsString = "Center";
            appearance7.TextVAlignAsString = "Middle";
            ultraGridBand1.Override.RowSelectorAppearance = appearance7;
            ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            ultraGridBand1.Override.RowSelectorWidth = 30;
            this.PeakcutOutdoorGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.PeakcutOutdoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.PeakcutOutdoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.PeakcutOutdoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance8.AlphaLevel = ((short)(240));
            appearance8.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.ActiveCellAppearance = appearance8;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance9.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.CellAppearance = appearance9;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance10.TextHAlignAsString = "Left";
            this.PeakcutOutdoorGrid.DisplayLayout.Override.EditCellAppearance = appearance10;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.RowSelectorWidth = 30;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.None;
            this.PeakcutOutdoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.PeakcutOutdoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.PeakcutOutdoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.PeakcutOutdoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.PeakcutOutdoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.PeakcutOutdoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.PeakcutOutdoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.PeakcutOutdoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.PeakcutOutdoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PeakcutOutdoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.PeakcutOutdoorGrid.Location = new System.Drawing.Point(0, 27);
            this.PeakcutOutdoorGrid.Name = "PeakcutOutdoorGrid";
            this.PeakcutOutdoorGrid.SheetKey = null;
            this.PeakcutOutdoorGrid.Size = new System.Drawing.Size(650, 218);
            this.PeakcutOutdoorGrid.TabIndex = 0;
            this.PeakcutOutdoorGrid.Text = "peakcut_out";
            this.PeakcutOutdoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.PeakcutOutdoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // PeakcutOutdoorViewModelBindingSource
            // 
            this.PeakcutOutdoorViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.PeakcutOutdoorViewModel);
            // 
            // PeakcutOutdoorTopPanel
            // 
            this.PeakcutOutdoorTopPanel.Controls.Add(this.PeakcutOutdoorHeadLabel);
            this.PeakcutOutdoorTopPanel.Controls.Add(this.PeakcutOutdoorComboBox);
            this.PeakcutOutdoorTopPanel.Controls.Add(this.PeakcutOutdoorUnitLabel);
            this.PeakcutOutdoorTopPanel.Controls.Add(this.PeakcutOutdoorSetupActionButton);
            this.PeakcutOutdoorTopPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.PeakcutOutdoorTopPanel.Location = new System.Drawing.Point(0, 0);
            this.PeakcutOutdoorTopPanel.Name = "PeakcutOutdoorTopPanel";
            this.PeakcutOutdoorTopPanel.Size = new System.Drawing.Size(650, 27);
            this.PeakcutOutdoorTopPanel.TabIndex = 3;
            // 
            // PeakcutOutdoorHeadLabel
            // 
            customFormatter1.FormatPattern = "";
            this.PeakcutOutdoorHeadLabel.CustomFormatter = customFormatter1;
            this.PeakcutOutdoorHeadLabel.Location = new System.Drawing.Point(0, 0);
            this.PeakcutOutdoorHeadLabel.Margin = new System.Windows.Forms.Padding(0);
            this.PeakcutOutdoorHeadLabel.Name = "PeakcutOutdoorHeadLabel";
            this.PeakcutOutdoorHeadLabel.Size = new System.Drawing.Size(130, 25);
            this.PeakcutOutdoorHeadLabel.TabIndex = 3;
            this.PeakcutOutdoorHeadLabel.Text = "デマンド率";
            this.PeakcutOutdoorHeadLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.PeakcutOutdoorHeadLabel.Value = "デマンド率";
            // 
            // PeakcutOutdoorComboBox
            // 
            this.PeakcutOutdoorComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.PeakcutOutdoorComboBox.FormattingEnabled = true;
            this.PeakcutOutdoorComboBox.Location = new System.Drawing.Point(133, 1);
            this.PeakcutOutdoorComboBox.Margin = new System.Windows.Forms.Padding(3, 1, 3, 3);
            this.PeakcutOutdoorComboBox.Name = "PeakcutOutdoorComboBox";
            this.PeakcutOutdoorComboBox.Size = new System.Drawing.Size(70, 20);
            this.PeakcutOutdoorComboBox.TabIndex = 4;
            // 
            // PeakcutOutdoorUnitLabel
            // 
            customFormatter2.FormatPattern = "";
            this.PeakcutOutdoorUnitLabel.CustomFormatter = customFormatter2;
            this.PeakcutOutdoorUnitLabel.Location = new System.Drawing.Point(206, 3);
            this.PeakcutOutdoorUnitLabel.Margin = new System.Windows.Forms.Padding(0, 3, 3, 3);
            this.PeakcutOutdoorUnitLabel.Name = "PeakcutOutdoorUnitLabel";
            this.PeakcutOutdoorUnitLabel.Size = new System.Drawing.Size(16, 22);
            this.PeakcutOutdoorUnitLabel.TabIndex = 5;
            this.PeakcutOutdoorUnitLabel.Text = "%";
            this.PeakcutOutdoorUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.PeakcutOutdoorUnitLabel.Value = "%";
            // 
            // PeakcutOutdoorSetupActionButton
            // 
            this.PeakcutOutdoorSetupActionButton.Location = new System.Drawing.Point(230, 1);
            this.PeakcutOutdoorSetupActionButton.Margin = new System.Windows.Forms.Padding(5, 1, 5, 1);
            this.PeakcutOutdoorSetupActionButton.Name = "PeakcutOutdoorSetupActionButton";
            this.PeakcutOutdoorSetupActionButton.Size = new System.Drawing.Size(75, 23);
            this.PeakcutOutdoorSetupActionButton.TabIndex = 1;
            this.PeakcutOutdoorSetupActionButton.Text = "設定";
            this.PeakcutOutdoorSetupActionButton.UseVisualStyleBackColor = true;
            // 
            // PeakcutOutdoorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.PeakcutOutdoorGrid);
            this.Controls.Add(this.PeakcutOutdoorTopPanel);
            this.Name = "PeakcutOutdoorGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutOutdoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PeakcutOutdoorViewModelBindingSource)).EndInit();
            this.PeakcutOutdoorTopPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private BasicGrid PeakcutOutdoorGrid;
        private System.Windows.Forms.BindingSource PeakcutOutdoorViewModelBindingSource;
        internal System.Windows.Forms.FlowLayoutPanel PeakcutOutdoorTopPanel;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicLabel PeakcutOutdoorUnitLabel;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicButton PeakcutOutdoorSetupActionButton;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicLabel PeakcutOutdoorHeadLabel;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicComboBox PeakcutOutdoorComboBox;
    }
}
