using System.Collections.Generic;
using System.Linq;
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace Midarel.SFC.UI.Forms.Control
{
    public class PulseCheckGridView : AbstractGridView
    {
        /// <summary> 
        /// 必需的设计器变量。
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private BasicGrid PulseCheckGrid;
        private System.Windows.Forms.BindingSource PulseCheckEntityBindingSource;

        public override BasicGrid Grid
        {
            get { return this.PulseCheckGrid; }
        }

        public PulseCheckGridView()
        {
            InitializeComponent();
        }

        public void SetValue(IEnumerable<Entity.PulseCheckEntity> pulseData)
        {
            try
            {
                Grid.BeginUpdate();
                PulseCheckGrid.DataSource = pulseData.ToArray();
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region 组件设计器生成的代码

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("PulseCheckEntity", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn No = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.UltraWinGrid.UltraGridColumn DeviceID = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeviceID");
            Infragistics.Win.UltraWinGrid.UltraGridColumn InterfaceNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InterfaceNo");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ChannelNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ChannelNo");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ConstantPulse = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ConstantPulse");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PulseStartValue = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulseStartValue");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PulsePresentValue = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulsePresentValue");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PulseCountValue = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulseCountValue");
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PowerStartValue = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerStartValue");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PowerPresentValue = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerPresentValue");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PowerCountValue = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerCountValue");
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn IsFirst = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsFirst");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Control.PulseCheckGridView));
            PulseCheckGrid = new BasicGrid();
            this.PulseCheckEntityBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.PulseCheckGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.PulseCheckEntityBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // PulseCheckGrid
            // 
            this.PulseCheckGrid.DataSource = this.PulseCheckEntityBindingSource;
            appearance9.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.PulseCheckGrid.DisplayLayout.Appearance = appearance9;
            No.Header.Editor = null;
            No.Header.VisiblePosition = 0;
            No.Hidden = true;
            No.MinWidth = 8;
            DeviceID.Header.Editor = null;
            DeviceID.Header.VisiblePosition = 1;
            DeviceID.Hidden = true;
            DeviceID.MinWidth = 8;
            InterfaceNo.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance6.TextHAlignAsString = "Center";
            InterfaceNo.CellAppearance = appearance6;
            InterfaceNo.Format = "0";
            InterfaceNo.Header.Editor = null;
            InterfaceNo.Header.VisiblePosition = 2;
            InterfaceNo.MinWidth = 30;
            InterfaceNo.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            InterfaceNo.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            InterfaceNo.Width = 45;
            ChannelNo.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance7.TextHAlignAsString = "Center";
            ChannelNo.CellAppearance = appearance7;
            ChannelNo.Format = "0";
            ChannelNo.Header.Editor = null;
            ChannelNo.Header.VisiblePosition = 3;
            ChannelNo.MinWidth = 30;
            ChannelNo.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            ChannelNo.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            ChannelNo.Width = 45;
            ConstantPulse.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance4.TextHAlignAsString = "Right";
            ConstantPulse.CellAppearance = appearance4;
            ConstantPulse.Format = "0.0";
            ConstantPulse.Header.Editor = null;
            ConstantPulse.Header.VisiblePosition = 4;
            ConstantPulse.MinWidth = 45;
            ConstantPulse.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            ConstantPulse.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Decimal;
            ConstantPulse.Width = 70;
            PulseStartValue.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance5.TextHAlignAsString = "Right";
            PulseStartValue.CellAppearance = appearance5;
            PulseStartValue.Format = "0";
            PulseStartValue.Header.Editor = null;
            PulseStartValue.Header.VisiblePosition = 5;
            PulseStartValue.MinWidth = 60;
            PulseStartValue.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            PulseStartValue.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            PulseStartValue.Width = 100;
            PulsePresentValue.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance8.TextHAlignAsString = "Right";
            PulsePresentValue.CellAppearance = appearance8;
            PulsePresentValue.Format = "0";
            PulsePresentValue.Header.Editor = null;
            PulsePresentValue.Header.VisiblePosition = 6;
            PulsePresentValue.MinWidth = 60;
            PulsePresentValue.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            PulsePresentValue.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            PulsePresentValue.Width = 100;
            PulseCountValue.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance1.TextHAlignAsString = "Right";
            PulseCountValue.CellAppearance = appearance1;
            PulseCountValue.Format = "0";
            PulseCountValue.Header.Editor = null;
            PulseCountValue.Header.VisiblePosition = 7;
            PulseCountValue.MinWidth = 60;
            PulseCountValue.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            PulseCountValue.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Double;
            PulseCountValue.Width = 100;
            PowerStartValue.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance2.TextHAlignAsString = "Right";
            PowerStartValue.CellAppearance = appearance2;
            PowerStartValue.Format = "0.00";
            PowerStartValue.Header.Editor = null;
            PowerStartValue.Header.VisiblePosition = 8;
            PowerStartValue.MinWidth = 60;
            PowerStartValue.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            PowerStartValue.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Decimal;
            PowerStartValue.Width = 100;
            PowerPresentValue.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance3.TextHAlignAsString = "Right";
            PowerPresentValue.CellAppearance = appearance3;
            PowerPresentValue.Format = "0.00";
            PowerPresentValue.Header.Editor = null;
            PowerPresentValue.Header.VisiblePosition = 9;
            PowerPresentValue.MinWidth = 60;
            PowerPresentValue.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            PowerPresentValue.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Decimal;
            PowerPresentValue.Width = 100;
            PowerCountValue.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance10.TextHAlignAsString = "Right";
            PowerCountValue.CellAppearance = appearance10;
            PowerCountValue.Format = "0.00";
            PowerCountValue.Header.Editor = null;
            PowerCountValue.Header.VisiblePosition = 10;
            PowerCountValue.MinWidth = 60;
            PowerCountValue.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 43);
            PowerCountValue.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Decimal;
            PowerCountValue.Width = 100;
            IsFirst.Header.Editor = null;
            IsFirst.Header.VisiblePosition = 11;
            IsFirst.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            No,
            DeviceID,
            InterfaceNo,
            ChannelNo,
            ConstantPulse,
            PulseStartValue,
            PulsePresentValue,
            PulseCountValue,
            PowerStartValue,
            PowerPresentValue,
            PowerCountValue,
            IsFirst});
            appearance12.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            ultraGridBand1.Override.CellAppearance = appearance12;
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.ColumnLayout;
            this.PulseCheckGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.PulseCheckGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.PulseCheckGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.PulseCheckGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.PulseCheckGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.PulseCheckGrid.DisplayLayout.MaxRowScrollRegions = 1;
            this.PulseCheckGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.PulseCheckGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.PulseCheckGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.PulseCheckGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.PulseCheckGrid.DisplayLayout.Override.AutoEditMode = Infragistics.Win.DefaultableBoolean.False;
            appearance14.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.PulseCheckGrid.DisplayLayout.Override.CellAppearance = appearance14;
            this.PulseCheckGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.PulseCheckGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.PulseCheckGrid.DisplayLayout.Override.MaxSelectedRows = 1;
            this.PulseCheckGrid.DisplayLayout.Override.MinRowHeight = 22;
            appearance13.TextHAlignAsString = "Center";
            appearance13.TextVAlignAsString = "Middle";
            this.PulseCheckGrid.DisplayLayout.Override.RowSelectorAppearance = appearance13;
            this.PulseCheckGrid.DisplayLayout.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            this.PulseCheckGrid.DisplayLayout.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            this.PulseCheckGrid.DisplayLayout.Override.RowSelectorWidth = 30;
            this.PulseCheckGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.PulseCheckGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.PulseCheckGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.PulseCheckGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = ((System.Drawing.Image)(resources.GetObject("PulseCheckGrid.DisplayLayout.RowSelectorImages.ActiveRowImage")));
            this.PulseCheckGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.PulseCheckGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.PulseCheckGrid.DisplayLayout.UseFixedHeaders = true;
            this.PulseCheckGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.PulseCheckGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.PulseCheckGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.PulseCheckGrid.Location = new System.Drawing.Point(0, 0);
            this.PulseCheckGrid.Name = "PulseCheckGrid";
            this.PulseCheckGrid.SheetKey = null;
            this.PulseCheckGrid.Size = new System.Drawing.Size(610, 245);
            this.PulseCheckGrid.TabIndex = 0;
            this.PulseCheckGrid.Text = "pulsecheck";
            this.PulseCheckGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.PulseCheckGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // PulseCheckEntityBindingSource
            // 
            this.PulseCheckEntityBindingSource.DataSource = typeof(Entity.PulseCheckEntity);
            // 
            // PulseCheckGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.PulseCheckGrid);
            this.Name = "PulseCheckGridView";
            this.Size = new System.Drawing.Size(610, 245);
            ((System.ComponentModel.ISupportInitialize)(this.PulseCheckGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.PulseCheckEntityBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
