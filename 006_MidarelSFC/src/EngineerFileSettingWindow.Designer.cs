namespace Midarel.SFC
{
    partial class EngineerFileSettingWindow
    {
        /// <summary> デザイナー サポートに必要なメソッドです。</summary>
        private void InitializeComponent()
        {
            this.SettingTabControl = new global::System.Windows.Forms.TabControl();
            this.ObjectUsageTabPage = new global::System.Windows.Forms.TabPage();
            this.ObjectUsageSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.ObjectNameTabPage = new global::System.Windows.Forms.TabPage();
            this.ObjectNameSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.ObjectStatusTabPage = new global::System.Windows.Forms.TabPage();
            this.ObjectStatusSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.OtherTabPage = new global::System.Windows.Forms.TabPage();
            this.OtherSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.CaptionLabel = new global::System.Windows.Forms.Label();
            this.ButtonFlowLayoutPanel = new global::System.Windows.Forms.FlowLayoutPanel();
            this.CancelSettingButton = new global::System.Windows.Forms.Button();
            this.SaveButton = new global::System.Windows.Forms.Button();
            this.DefaultButton = new global::System.Windows.Forms.Button();
            this.SettingTabControl.SuspendLayout();
            this.ObjectUsageTabPage.SuspendLayout();
            this.ObjectNameTabPage.SuspendLayout();
            this.ObjectStatusTabPage.SuspendLayout();
            this.OtherTabPage.SuspendLayout();
            this.ButtonFlowLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // SettingTabControl
            // 
            this.SettingTabControl.Controls.Add(this.ObjectUsageTabPage);
            this.SettingTabControl.Controls.Add(this.ObjectNameTabPage);
            this.SettingTabControl.Controls.Add(this.ObjectStatusTabPage);
            this.SettingTabControl.Controls.Add(this.OtherTabPage);
            this.SettingTabControl.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.SettingTabControl.Location = new global::System.Drawing.Point(0, 0);
            this.SettingTabControl.Name = "SettingTabControl";
            this.SettingTabControl.SelectedIndex = 0;
            this.SettingTabControl.Size = new global::System.Drawing.Size(704, 400);
            this.SettingTabControl.TabIndex = 0;
            // 
            // ObjectUsageTabPage
            // 
            this.ObjectUsageTabPage.Controls.Add(this.ObjectUsageSheet);
            this.ObjectUsageTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.ObjectUsageTabPage.Name = "ObjectUsageTabPage";
            this.ObjectUsageTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.ObjectUsageTabPage.Size = new global::System.Drawing.Size(696, 374);
            this.ObjectUsageTabPage.TabIndex = 0;
            this.ObjectUsageTabPage.Text = "object use";
            this.ObjectUsageTabPage.UseVisualStyleBackColor = true;
            // 
            // ObjectUsageSheet
            // 
            this.ObjectUsageSheet.AllowDragDropRange = false;
            this.ObjectUsageSheet.AllowDropDown = true;
            this.ObjectUsageSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.ObjectUsageSheet.Location = new global::System.Drawing.Point(3, 3);
            this.ObjectUsageSheet.Name = "ObjectUsageSheet";
            this.ObjectUsageSheet.Size = new global::System.Drawing.Size(690, 368);
            this.ObjectUsageSheet.SortEnabled = false;
            this.ObjectUsageSheet.TabIndex = 0;
            // 
            // ObjectNameTabPage
            // 
            this.ObjectNameTabPage.Controls.Add(this.ObjectNameSheet);
            this.ObjectNameTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.ObjectNameTabPage.Name = "ObjectNameTabPage";
            this.ObjectNameTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.ObjectNameTabPage.Size = new global::System.Drawing.Size(696, 374);
            this.ObjectNameTabPage.TabIndex = 1;
            this.ObjectNameTabPage.Text = "object name";
            this.ObjectNameTabPage.UseVisualStyleBackColor = true;
            // 
            // ObjectNameSheet
            // 
            this.ObjectNameSheet.AllowDragDropRange = false;
            this.ObjectNameSheet.AllowDropDown = true;
            this.ObjectNameSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.ObjectNameSheet.Location = new global::System.Drawing.Point(3, 3);
            this.ObjectNameSheet.Name = "ObjectNameSheet";
            this.ObjectNameSheet.Size = new global::System.Drawing.Size(690, 368);
            this.ObjectNameSheet.SortEnabled = false;
            this.ObjectNameSheet.TabIndex = 0;
            // 
            // ObjectStatusTabPage
            // 
            this.ObjectStatusTabPage.Controls.Add(this.ObjectStatusSheet);
            this.ObjectStatusTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.ObjectStatusTabPage.Name = "ObjectStatusTabPage";
            this.ObjectStatusTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.ObjectStatusTabPage.Size = new global::System.Drawing.Size(696, 374);
            this.ObjectStatusTabPage.TabIndex = 2;
            this.ObjectStatusTabPage.Text = "status text";
            this.ObjectStatusTabPage.UseVisualStyleBackColor = true;
            // 
            // ObjectStatusSheet
            // 
            this.ObjectStatusSheet.AllowDragDropRange = false;
            this.ObjectStatusSheet.AllowDropDown = true;
            this.ObjectStatusSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.ObjectStatusSheet.Location = new global::System.Drawing.Point(3, 3);
            this.ObjectStatusSheet.Name = "ObjectStatusSheet";
            this.ObjectStatusSheet.Size = new global::System.Drawing.Size(690, 368);
            this.ObjectStatusSheet.SortEnabled = false;
            this.ObjectStatusSheet.TabIndex = 0;
            // 
            // OtherTabPage
            // 
            this.OtherTabPage.Controls.Add(this.OtherSheet);
            this.OtherTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.OtherTabPage.Name = "OtherTabPage";
            this.OtherTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.OtherTabPage.Size = new global::System.Drawing.Size(696, 374);
            this.OtherTabPage.TabIndex = 3;
            this.OtherTabPage.Text = "other";
            this.OtherTabPage.UseVisualStyleBackColor = true;
            // 
            // OtherSheet
            // 
            this.OtherSheet.AllowDragDropRange = false;
            this.OtherSheet.AllowDropDown = true;
            this.OtherSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.OtherSheet.Location = new global::System.Drawing.Point(3, 3);
            this.OtherSheet.Name = "OtherSheet";
            this.OtherSheet.Size = new global::System.Drawing.Size(690, 368);
            this.OtherSheet.SortEnabled = false;
            this.OtherSheet.TabIndex = 0;
            // 
            // CaptionLabel
            // 
            this.CaptionLabel.Dock = global::System.Windows.Forms.DockStyle.Bottom;
            this.CaptionLabel.Location = new global::System.Drawing.Point(0, 400);
            this.CaptionLabel.Name = "CaptionLabel";
            this.CaptionLabel.Padding = new global::System.Windows.Forms.Padding(6, 0, 6, 0);
            this.CaptionLabel.Size = new global::System.Drawing.Size(704, 40);
            this.CaptionLabel.TabIndex = 1;
            // 
            // ButtonFlowLayoutPanel
            // 
            this.ButtonFlowLayoutPanel.AutoSize = true;
            this.ButtonFlowLayoutPanel.Controls.Add(this.CancelSettingButton);
            this.ButtonFlowLayoutPanel.Controls.Add(this.SaveButton);
            this.ButtonFlowLayoutPanel.Controls.Add(this.DefaultButton);
            this.ButtonFlowLayoutPanel.Dock = global::System.Windows.Forms.DockStyle.Bottom;
            this.ButtonFlowLayoutPanel.FlowDirection = global::System.Windows.Forms.FlowDirection.RightToLeft;
            this.ButtonFlowLayoutPanel.Name = "ButtonFlowLayoutPanel";
            this.ButtonFlowLayoutPanel.Padding = new global::System.Windows.Forms.Padding(6);
            this.ButtonFlowLayoutPanel.TabIndex = 2;
            // 
            // CancelSettingButton
            // 
            this.CancelSettingButton.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
            this.CancelSettingButton.Name = "CancelSettingButton";
            this.CancelSettingButton.Size = new global::System.Drawing.Size(90, 26);
            this.CancelSettingButton.TabIndex = 2;
            this.CancelSettingButton.Text = "cancel";
            this.CancelSettingButton.UseVisualStyleBackColor = true;
            // 
            // SaveButton
            // 
            this.SaveButton.Name = "SaveButton";
            this.SaveButton.Size = new global::System.Drawing.Size(90, 26);
            this.SaveButton.TabIndex = 1;
            this.SaveButton.Text = "ok";
            this.SaveButton.UseVisualStyleBackColor = true;
            // 
            // DefaultButton
            // 
            this.DefaultButton.Name = "DefaultButton";
            this.DefaultButton.Size = new global::System.Drawing.Size(90, 26);
            this.DefaultButton.TabIndex = 0;
            this.DefaultButton.Text = "default";
            this.DefaultButton.UseVisualStyleBackColor = true;
            // 
            // EngineerFileSettingWindow
            // 
            this.CancelButton = this.CancelSettingButton;
            this.ClientSize = new global::System.Drawing.Size(704, 480);
            this.Controls.Add(this.SettingTabControl);
            this.Controls.Add(this.CaptionLabel);
            this.Controls.Add(this.ButtonFlowLayoutPanel);
            this.MinimizeBox = false;
            this.Name = "EngineerFileSettingWindow";
            this.ShowInTaskbar = false;
            this.Text = "import setting";
            this.SettingTabControl.ResumeLayout(false);
            this.ObjectUsageTabPage.ResumeLayout(false);
            this.ObjectNameTabPage.ResumeLayout(false);
            this.ObjectStatusTabPage.ResumeLayout(false);
            this.OtherTabPage.ResumeLayout(false);
            this.ButtonFlowLayoutPanel.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private global::System.Windows.Forms.TabControl SettingTabControl;
        private global::System.Windows.Forms.TabPage ObjectUsageTabPage;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet ObjectUsageSheet;
        private global::System.Windows.Forms.TabPage ObjectNameTabPage;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet ObjectNameSheet;
        private global::System.Windows.Forms.TabPage ObjectStatusTabPage;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet ObjectStatusSheet;
        private global::System.Windows.Forms.TabPage OtherTabPage;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet OtherSheet;
        private global::System.Windows.Forms.Label CaptionLabel;
        private global::System.Windows.Forms.FlowLayoutPanel ButtonFlowLayoutPanel;
        private global::System.Windows.Forms.Button CancelSettingButton;
        private global::System.Windows.Forms.Button SaveButton;
        private global::System.Windows.Forms.Button DefaultButton;
    }
}
