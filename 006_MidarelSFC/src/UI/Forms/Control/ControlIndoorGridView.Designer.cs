namespace Midarel.SFC.UI.Forms.Control
{
    partial class ControlIndoorGridView
    {
        /// <summary> 
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定します。それ以外の場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region コンポーネント デザイナで生成されたコード

        /// <summary> 
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を 
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("バンド 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn InterfaceNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn LineAddress = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ModelNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelNo");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn UnitName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitName");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_ControlInput);
            Infragistics.Win.UltraWinGrid.UltraGridGroup ultraGridGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup(Key_GroupControlInput, 27194750);
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ControlIndoorGridView));
            Infragistics.Win.UltraWinDataSource.UltraDataColumn interfaceNo = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("InterfaceNo");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn lineAddress = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("LineAddress");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn modelNo = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("ModelNo");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn unitName = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("UnitName");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn1 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn(Key_ControlInput);
            this.ControlIndoorGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.ControlIndoorDataSource = new Infragistics.Win.UltraWinDataSource.UltraDataSource(this.components);
            this.ControlIndoorTopPanel = new System.Windows.Forms.Panel();
            this.ControlReleaseActionButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            this.ControlSetupActionButton = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            this.ControlLevelComboBox = new VALRIVIA.Framework.UI.Forms.Control.BasicComboBox();
            this.ControlLevelLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.ControlIndoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlIndoorDataSource)).BeginInit();
            this.ControlIndoorTopPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // ControlIndoorGrid
            // 
            this.ControlIndoorGrid.DataSource = this.ControlIndoorDataSource;
            appearance1.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.ControlIndoorGrid.DisplayLayout.Appearance = appearance1;
            InterfaceNo.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            InterfaceNo.CellAppearance = appearance2;
            InterfaceNo.Header.Editor = null;
            InterfaceNo.Header.Fixed = true;
            InterfaceNo.Header.VisiblePosition = 0;
            InterfaceNo.MinWidth = 50;
            InterfaceNo.RowLayoutColumnInfo.OriginX = 0;
            InterfaceNo.RowLayoutColumnInfo.OriginY = 0;
            InterfaceNo.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            InterfaceNo.RowLayoutColumnInfo.SpanX = 2;
            InterfaceNo.RowLayoutColumnInfo.SpanY = 4;
            InterfaceNo.Width = 50;
            LineAddress.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance3.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            LineAddress.CellAppearance = appearance3;
            LineAddress.Header.Editor = null;
            LineAddress.Header.Fixed = true;
            LineAddress.Header.VisiblePosition = 1;
            LineAddress.MinWidth = 50;
            LineAddress.RowLayoutColumnInfo.OriginX = 2;
            LineAddress.RowLayoutColumnInfo.OriginY = 0;
            LineAddress.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            LineAddress.RowLayoutColumnInfo.SpanX = 2;
            LineAddress.RowLayoutColumnInfo.SpanY = 4;
            LineAddress.Width = 70;
            ModelNo.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance4.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ModelNo.CellAppearance = appearance4;
            ModelNo.Header.Editor = null;
            ModelNo.Header.Fixed = true;
            ModelNo.Header.VisiblePosition = 2;
            ModelNo.MinWidth = 50;
            ModelNo.RowLayoutColumnInfo.OriginX = 4;
            ModelNo.RowLayoutColumnInfo.OriginY = 0;
            ModelNo.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            ModelNo.RowLayoutColumnInfo.SpanX = 2;
            ModelNo.RowLayoutColumnInfo.SpanY = 4;
            ModelNo.Width = 80;
            UnitName.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance5.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            UnitName.CellAppearance = appearance5;
            UnitName.Header.Editor = null;
            UnitName.Header.Fixed = true;
            UnitName.Header.VisiblePosition = 3;
            UnitName.MinWidth = 50;
            UnitName.RowLayoutColumnInfo.OriginX = 6;
            UnitName.RowLayoutColumnInfo.OriginY = 0;
            UnitName.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 40);
            UnitName.RowLayoutColumnInfo.SpanX = 2;
            UnitName.RowLayoutColumnInfo.SpanY = 4;
            UnitName.Width = 110;
            ultraGridColumn1.CellActivation = Infragistics.Win.UltraWinGrid.Activation.ActivateOnly;
            ultraGridColumn1.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.VisiblePosition = 4;
            ultraGridColumn1.MinWidth = 50;
            ultraGridColumn1.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn1.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn1.RowLayoutColumnInfo.ParentGroupIndex = 0;
            ultraGridColumn1.RowLayoutColumnInfo.ParentGroupKey = Key_GroupControlInput;
            ultraGridColumn1.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn1.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn1.Width = 100;
            ultraGridBand1.Columns.AddRange(new object[] {
            InterfaceNo,
            LineAddress,
            ModelNo,
            UnitName,
            ultraGridColumn1});
            ultraGridGroup1.Key = Key_GroupControlInput;
            ultraGridGroup1.RowLayoutGroupInfo.LabelSpan = 1;
            ultraGridGroup1.RowLayoutGroupInfo.OriginX = 8;
            ultraGridGroup1.RowLayoutGroupInfo.OriginY = 0;
            ultraGridGroup1.RowLayoutGroupInfo.SpanX = 2;
            ultraGridGroup1.RowLayoutGroupInfo.SpanY = 4;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            ultraGridGroup1});
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            this.ControlIndoorGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.ControlIndoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ControlIndoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ControlIndoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance6.AlphaLevel = ((short)(240));
            appearance6.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ControlIndoorGrid.DisplayLayout.Override.ActiveCellAppearance = appearance6;
            this.ControlIndoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.ControlIndoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ControlIndoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.ControlIndoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ControlIndoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ControlIndoorGrid.DisplayLayout.Override.AllowRowLayoutLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            this.ControlIndoorGrid.DisplayLayout.Override.AllowRowLayoutLabelSpanSizing = Infragistics.Win.Layout.GridBagLayoutAllowSpanSizing.Horizontal;
            appearance7.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            appearance7.TextHAlignAsString = "Center";
            appearance7.TextVAlignAsString = "Middle";
            this.ControlIndoorGrid.DisplayLayout.Override.CellAppearance = appearance7;
            this.ControlIndoorGrid.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.ControlIndoorGrid.DisplayLayout.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            this.ControlIndoorGrid.DisplayLayout.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            this.ControlIndoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ControlIndoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ControlIndoorGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.ControlIndoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            appearance8.TextHAlignAsString = "Center";
            appearance8.TextVAlignAsString = "Middle";
            this.ControlIndoorGrid.DisplayLayout.Override.RowSelectorAppearance = appearance8;
            this.ControlIndoorGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            this.ControlIndoorGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            this.ControlIndoorGrid.DisplayLayout.Override.RowSelectorWidth = 30;
            this.ControlIndoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ControlIndoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ControlIndoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.ControlIndoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = ((System.Drawing.Image)(resources.GetObject("ControlIndoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage")));
            this.ControlIndoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = ((System.Drawing.Image)(resources.GetObject("ControlIndoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage")));
            this.ControlIndoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = ((System.Drawing.Image)(resources.GetObject("ControlIndoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage")));
            this.ControlIndoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ControlIndoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ControlIndoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.ControlIndoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ControlIndoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ControlIndoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ControlIndoorGrid.Location = new System.Drawing.Point(0, 27);
            this.ControlIndoorGrid.Name = "ControlIndoorGrid";
            this.ControlIndoorGrid.SheetKey = null;
            this.ControlIndoorGrid.Size = new System.Drawing.Size(780, 218);
            this.ControlIndoorGrid.TabIndex = 0;
            this.ControlIndoorGrid.Text = "control-Indoor";
            this.ControlIndoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.ControlIndoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // ControlIndoorDataSource
            // 
            this.ControlIndoorDataSource.AllowAdd = false;
            this.ControlIndoorDataSource.AllowDelete = false;
            interfaceNo.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            interfaceNo.DefaultValue = "";
            lineAddress.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            lineAddress.DefaultValue = "";
            modelNo.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            modelNo.DefaultValue = "";
            unitName.AllowDBNull = Infragistics.Win.DefaultableBoolean.False;
            unitName.DefaultValue = "";
            ultraDataColumn1.DataType = typeof(object);
            this.ControlIndoorDataSource.Band.Columns.AddRange(new object[] {
            interfaceNo,
            lineAddress,
            modelNo,
            unitName,
            ultraDataColumn1});
            this.ControlIndoorDataSource.Band.Key = "バンド 0";
            // 
            // ControlIndoorTopPanel
            // 
            this.ControlIndoorTopPanel.Controls.Add(this.ControlReleaseActionButton);
            this.ControlIndoorTopPanel.Controls.Add(this.ControlSetupActionButton);
            this.ControlIndoorTopPanel.Controls.Add(this.ControlLevelComboBox);
            this.ControlIndoorTopPanel.Controls.Add(this.ControlLevelLabel);
            this.ControlIndoorTopPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.ControlIndoorTopPanel.Location = new System.Drawing.Point(0, 0);
            this.ControlIndoorTopPanel.Name = "ControlIndoorTopPanel";
            this.ControlIndoorTopPanel.Size = new System.Drawing.Size(780, 27);
            this.ControlIndoorTopPanel.TabIndex = 2;
            // 
            // ControlReleaseActionButton
            // 
            this.ControlReleaseActionButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ControlReleaseActionButton.Location = new System.Drawing.Point(705, 0);
            this.ControlReleaseActionButton.Name = "ControlReleaseActionButton";
            this.ControlReleaseActionButton.Size = new System.Drawing.Size(75, 23);
            this.ControlReleaseActionButton.TabIndex = 3;
            this.ControlReleaseActionButton.Text = "解除";
            this.ControlReleaseActionButton.UseVisualStyleBackColor = true;
            // 
            // ControlSetupActionButton
            // 
            this.ControlSetupActionButton.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.ControlSetupActionButton.Location = new System.Drawing.Point(614, 0);
            this.ControlSetupActionButton.Name = "ControlSetupActionButton";
            this.ControlSetupActionButton.Size = new System.Drawing.Size(75, 23);
            this.ControlSetupActionButton.TabIndex = 2;
            this.ControlSetupActionButton.Text = "設定";
            this.ControlSetupActionButton.UseVisualStyleBackColor = true;
            // 
            // ControlLevelComboBox
            // 
            this.ControlLevelComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ControlLevelComboBox.FormattingEnabled = true;
            this.ControlLevelComboBox.Location = new System.Drawing.Point(63, 1);
            this.ControlLevelComboBox.Name = "ControlLevelComboBox";
            this.ControlLevelComboBox.Size = new System.Drawing.Size(85, 20);
            this.ControlLevelComboBox.TabIndex = 1;
            // 
            // ControlLevelLabel
            // 
            this.ControlLevelLabel.AutoSize = true;
            this.ControlLevelLabel.Location = new System.Drawing.Point(0, 4);
            this.ControlLevelLabel.Margin = new System.Windows.Forms.Padding(0);
            this.ControlLevelLabel.Name = "ControlLevelLabel";
            this.ControlLevelLabel.Size = new System.Drawing.Size(29, 12);
            this.ControlLevelLabel.TabIndex = 0;
            this.ControlLevelLabel.Text = "level";
            // 
            // ControlIndoorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.ControlIndoorGrid);
            this.Controls.Add(this.ControlIndoorTopPanel);
            this.Name = "ControlIndoorGridView";
            this.Size = new System.Drawing.Size(780, 245);
            ((System.ComponentModel.ISupportInitialize)(this.ControlIndoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ControlIndoorDataSource)).EndInit();
            this.ControlIndoorTopPanel.ResumeLayout(false);
            this.ControlIndoorTopPanel.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private BasicGrid ControlIndoorGrid;
        internal System.Windows.Forms.Panel ControlIndoorTopPanel;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicButton ControlReleaseActionButton;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicButton ControlSetupActionButton;
        internal VALRIVIA.Framework.UI.Forms.Control.BasicComboBox ControlLevelComboBox;
        internal System.Windows.Forms.Label ControlLevelLabel;
        private Infragistics.Win.UltraWinDataSource.UltraDataSource ControlIndoorDataSource;
    }
}
