namespace Midarel.SFC
{
    partial class EngineerFileOutputDialog
    {
        /// <summary> デザイナー サポートに必要なメソッドです。</summary>
        private void InitializeComponent()
        {
            this.InputTableLayoutPanel = new global::System.Windows.Forms.TableLayoutPanel();
            this.OutputDirectoryLabel = new global::System.Windows.Forms.Label();
            this.OutputDirectoryTextBox = new global::System.Windows.Forms.TextBox();
            this.IeiejFileNameLabel = new global::System.Windows.Forms.Label();
            this.IeiejFileNameTextBox = new global::System.Windows.Forms.TextBox();
            this.EdeFileNameLabel = new global::System.Windows.Forms.Label();
            this.EdeFileNameTextBox = new global::System.Windows.Forms.TextBox();
            this.StateTextsFileNameLabel = new global::System.Windows.Forms.Label();
            this.StateTextsFileNameTextBox = new global::System.Windows.Forms.TextBox();
            this.UnitsFileNameLabel = new global::System.Windows.Forms.Label();
            this.UnitsFileNameTextBox = new global::System.Windows.Forms.TextBox();
            this.ObjectTypeFileNameLabel = new global::System.Windows.Forms.Label();
            this.ObjectTypeFileNameTextBox = new global::System.Windows.Forms.TextBox();
            this.OutputDirectoryButton = new global::System.Windows.Forms.Button();
            this.ButtonFlowLayoutPanel = new global::System.Windows.Forms.FlowLayoutPanel();
            this.CancelOutputButton = new global::System.Windows.Forms.Button();
            this.OutputButton = new global::System.Windows.Forms.Button();
            this.InputTableLayoutPanel.SuspendLayout();
            this.ButtonFlowLayoutPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // InputTableLayoutPanel
            // 
            this.InputTableLayoutPanel.AutoSize = true;
            this.InputTableLayoutPanel.ColumnCount = 3;
            this.InputTableLayoutPanel.ColumnStyles.Add(new global::System.Windows.Forms.ColumnStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.ColumnStyles.Add(new global::System.Windows.Forms.ColumnStyle(global::System.Windows.Forms.SizeType.Percent, 100F));
            this.InputTableLayoutPanel.ColumnStyles.Add(new global::System.Windows.Forms.ColumnStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.Controls.Add(this.OutputDirectoryLabel, 0, 0);
            this.InputTableLayoutPanel.Controls.Add(this.OutputDirectoryTextBox, 1, 0);
            this.InputTableLayoutPanel.Controls.Add(this.IeiejFileNameLabel, 0, 1);
            this.InputTableLayoutPanel.Controls.Add(this.IeiejFileNameTextBox, 1, 1);
            this.InputTableLayoutPanel.Controls.Add(this.EdeFileNameLabel, 0, 2);
            this.InputTableLayoutPanel.Controls.Add(this.EdeFileNameTextBox, 1, 2);
            this.InputTableLayoutPanel.Controls.Add(this.StateTextsFileNameLabel, 0, 3);
            this.InputTableLayoutPanel.Controls.Add(this.StateTextsFileNameTextBox, 1, 3);
            this.InputTableLayoutPanel.Controls.Add(this.UnitsFileNameLabel, 0, 4);
            this.InputTableLayoutPanel.Controls.Add(this.UnitsFileNameTextBox, 1, 4);
            this.InputTableLayoutPanel.Controls.Add(this.ObjectTypeFileNameLabel, 0, 5);
            this.InputTableLayoutPanel.Controls.Add(this.ObjectTypeFileNameTextBox, 1, 5);
            this.InputTableLayoutPanel.Controls.Add(this.OutputDirectoryButton, 2, 0);
            this.InputTableLayoutPanel.Dock = global::System.Windows.Forms.DockStyle.Top;
            this.InputTableLayoutPanel.Location = new global::System.Drawing.Point(0, 0);
            this.InputTableLayoutPanel.Name = "InputTableLayoutPanel";
            this.InputTableLayoutPanel.Padding = new global::System.Windows.Forms.Padding(6);
            this.InputTableLayoutPanel.RowCount = 6;
            this.InputTableLayoutPanel.RowStyles.Add(new global::System.Windows.Forms.RowStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.RowStyles.Add(new global::System.Windows.Forms.RowStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.RowStyles.Add(new global::System.Windows.Forms.RowStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.RowStyles.Add(new global::System.Windows.Forms.RowStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.RowStyles.Add(new global::System.Windows.Forms.RowStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.RowStyles.Add(new global::System.Windows.Forms.RowStyle(global::System.Windows.Forms.SizeType.AutoSize));
            this.InputTableLayoutPanel.Size = new global::System.Drawing.Size(464, 180);
            this.InputTableLayoutPanel.TabIndex = 0;
            // 
            // OutputDirectoryLabel
            // 
            this.OutputDirectoryLabel.Anchor = global::System.Windows.Forms.AnchorStyles.Left;
            this.OutputDirectoryLabel.AutoSize = true;
            this.OutputDirectoryLabel.Name = "OutputDirectoryLabel";
            this.OutputDirectoryLabel.TabIndex = 1;
            this.OutputDirectoryLabel.Text = "output folder";
            // 
            // OutputDirectoryTextBox
            // 
            this.OutputDirectoryTextBox.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.OutputDirectoryTextBox.Name = "OutputDirectoryTextBox";
            this.OutputDirectoryTextBox.TabIndex = 2;
            // 
            // IeiejFileNameLabel
            // 
            this.IeiejFileNameLabel.Anchor = global::System.Windows.Forms.AnchorStyles.Left;
            this.IeiejFileNameLabel.AutoSize = true;
            this.IeiejFileNameLabel.Name = "IeiejFileNameLabel";
            this.IeiejFileNameLabel.TabIndex = 3;
            this.IeiejFileNameLabel.Text = "file name";
            // 
            // IeiejFileNameTextBox
            // 
            this.IeiejFileNameTextBox.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.IeiejFileNameTextBox.Name = "IeiejFileNameTextBox";
            this.IeiejFileNameTextBox.TabIndex = 4;
            // 
            // EdeFileNameLabel
            // 
            this.EdeFileNameLabel.Anchor = global::System.Windows.Forms.AnchorStyles.Left;
            this.EdeFileNameLabel.AutoSize = true;
            this.EdeFileNameLabel.Name = "EdeFileNameLabel";
            this.EdeFileNameLabel.TabIndex = 5;
            this.EdeFileNameLabel.Text = "EDE file";
            // 
            // EdeFileNameTextBox
            // 
            this.EdeFileNameTextBox.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.EdeFileNameTextBox.Name = "EdeFileNameTextBox";
            this.EdeFileNameTextBox.TabIndex = 6;
            // 
            // StateTextsFileNameLabel
            // 
            this.StateTextsFileNameLabel.Anchor = global::System.Windows.Forms.AnchorStyles.Left;
            this.StateTextsFileNameLabel.AutoSize = true;
            this.StateTextsFileNameLabel.Name = "StateTextsFileNameLabel";
            this.StateTextsFileNameLabel.TabIndex = 7;
            this.StateTextsFileNameLabel.Text = "StateTexts file";
            // 
            // StateTextsFileNameTextBox
            // 
            this.StateTextsFileNameTextBox.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.StateTextsFileNameTextBox.Name = "StateTextsFileNameTextBox";
            this.StateTextsFileNameTextBox.TabIndex = 8;
            // 
            // UnitsFileNameLabel
            // 
            this.UnitsFileNameLabel.Anchor = global::System.Windows.Forms.AnchorStyles.Left;
            this.UnitsFileNameLabel.AutoSize = true;
            this.UnitsFileNameLabel.Name = "UnitsFileNameLabel";
            this.UnitsFileNameLabel.TabIndex = 9;
            this.UnitsFileNameLabel.Text = "Units file";
            // 
            // UnitsFileNameTextBox
            // 
            this.UnitsFileNameTextBox.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.UnitsFileNameTextBox.Name = "UnitsFileNameTextBox";
            this.UnitsFileNameTextBox.TabIndex = 10;
            // 
            // ObjectTypeFileNameLabel
            // 
            this.ObjectTypeFileNameLabel.Anchor = global::System.Windows.Forms.AnchorStyles.Left;
            this.ObjectTypeFileNameLabel.AutoSize = true;
            this.ObjectTypeFileNameLabel.Name = "ObjectTypeFileNameLabel";
            this.ObjectTypeFileNameLabel.TabIndex = 11;
            this.ObjectTypeFileNameLabel.Text = "ObjTypes file";
            // 
            // ObjectTypeFileNameTextBox
            // 
            this.ObjectTypeFileNameTextBox.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.ObjectTypeFileNameTextBox.Name = "ObjectTypeFileNameTextBox";
            this.ObjectTypeFileNameTextBox.TabIndex = 12;
            // 
            // OutputDirectoryButton
            // 
            this.OutputDirectoryButton.AutoSize = true;
            this.OutputDirectoryButton.Name = "OutputDirectoryButton";
            this.OutputDirectoryButton.TabIndex = 13;
            this.OutputDirectoryButton.Text = "...";
            this.OutputDirectoryButton.UseVisualStyleBackColor = true;
            // 
            // ButtonFlowLayoutPanel
            // 
            this.ButtonFlowLayoutPanel.AutoSize = true;
            this.ButtonFlowLayoutPanel.Controls.Add(this.CancelOutputButton);
            this.ButtonFlowLayoutPanel.Controls.Add(this.OutputButton);
            this.ButtonFlowLayoutPanel.Dock = global::System.Windows.Forms.DockStyle.Bottom;
            this.ButtonFlowLayoutPanel.FlowDirection = global::System.Windows.Forms.FlowDirection.RightToLeft;
            this.ButtonFlowLayoutPanel.Name = "ButtonFlowLayoutPanel";
            this.ButtonFlowLayoutPanel.Padding = new global::System.Windows.Forms.Padding(6);
            this.ButtonFlowLayoutPanel.TabIndex = 14;
            // 
            // CancelOutputButton
            // 
            this.CancelOutputButton.DialogResult = global::System.Windows.Forms.DialogResult.Cancel;
            this.CancelOutputButton.Name = "CancelOutputButton";
            this.CancelOutputButton.Size = new global::System.Drawing.Size(90, 26);
            this.CancelOutputButton.TabIndex = 1;
            this.CancelOutputButton.Text = "cancel";
            this.CancelOutputButton.UseVisualStyleBackColor = true;
            // 
            // OutputButton
            // 
            this.OutputButton.Name = "OutputButton";
            this.OutputButton.Size = new global::System.Drawing.Size(90, 26);
            this.OutputButton.TabIndex = 0;
            this.OutputButton.Text = "output";
            this.OutputButton.UseVisualStyleBackColor = true;
            // 
            // EngineerFileOutputDialog
            // 
            this.AcceptButton = this.OutputButton;
            this.CancelButton = this.CancelOutputButton;
            this.ClientSize = new global::System.Drawing.Size(464, 230);
            this.Controls.Add(this.InputTableLayoutPanel);
            this.Controls.Add(this.ButtonFlowLayoutPanel);
            this.FormBorderStyle = global::System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EngineerFileOutputDialog";
            this.ShowInTaskbar = false;
            this.Text = "output";
            this.InputTableLayoutPanel.ResumeLayout(false);
            this.InputTableLayoutPanel.PerformLayout();
            this.ButtonFlowLayoutPanel.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private global::System.Windows.Forms.TableLayoutPanel InputTableLayoutPanel;
        private global::System.Windows.Forms.Label OutputDirectoryLabel;
        private global::System.Windows.Forms.TextBox OutputDirectoryTextBox;
        private global::System.Windows.Forms.Label IeiejFileNameLabel;
        private global::System.Windows.Forms.TextBox IeiejFileNameTextBox;
        private global::System.Windows.Forms.Label EdeFileNameLabel;
        private global::System.Windows.Forms.TextBox EdeFileNameTextBox;
        private global::System.Windows.Forms.Label StateTextsFileNameLabel;
        private global::System.Windows.Forms.TextBox StateTextsFileNameTextBox;
        private global::System.Windows.Forms.Label UnitsFileNameLabel;
        private global::System.Windows.Forms.TextBox UnitsFileNameTextBox;
        private global::System.Windows.Forms.Label ObjectTypeFileNameLabel;
        private global::System.Windows.Forms.TextBox ObjectTypeFileNameTextBox;
        private global::System.Windows.Forms.Button OutputDirectoryButton;
        private global::System.Windows.Forms.FlowLayoutPanel ButtonFlowLayoutPanel;
        private global::System.Windows.Forms.Button OutputButton;
        private global::System.Windows.Forms.Button CancelOutputButton;
    }
}
