namespace Midarel.SFC
{
    partial class EngineerFileMainWindow
    {
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナーで生成されたコード

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディターで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new global::System.ComponentModel.ComponentResourceManager(typeof(EngineerFileMainWindow));
            var columnCompare1 = new global::VALRIVIA.Framework.UI.Forms.Control.ColumnCompare();
            var columnCompare2 = new global::VALRIVIA.Framework.UI.Forms.Control.ColumnCompare();
            var columnCompare3 = new global::VALRIVIA.Framework.UI.Forms.Control.ColumnCompare();
            var columnCompare4 = new global::VALRIVIA.Framework.UI.Forms.Control.ColumnCompare();
            var columnCompare5 = new global::VALRIVIA.Framework.UI.Forms.Control.ColumnCompare();
            this.BaseMenuStrip = new global::System.Windows.Forms.MenuStrip();
            this.FileToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.FileNewToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.FileOpenToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.MenuToolStripSeparator1 = new global::System.Windows.Forms.ToolStripSeparator();
            this.FileSaveToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.FileSaveAsToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.MenuToolStripSeparator2 = new global::System.Windows.Forms.ToolStripSeparator();
            this.FileImportToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.FileOutputToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.MenuToolStripSeparator3 = new global::System.Windows.Forms.ToolStripSeparator();
            this.FileExitToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.ProjectToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.ProjectImportSettingToolStripMenuItem = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem();
            this.BaseToolStrip = new global::System.Windows.Forms.ToolStrip();
            this.FileNewToolStripButton = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton();
            this.FileOpenToolStripButton = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton();
            this.ButtonToolStripSeparator1 = new global::System.Windows.Forms.ToolStripSeparator();
            this.ImportToolStripButton = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton();
            this.OutputCsvToolStripButton = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton();
            this.ButtonToolStripSeparator2 = new global::System.Windows.Forms.ToolStripSeparator();
            this.ImportSettingToolStripButton = new global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton();
            this.CsvFileTabControl = new global::System.Windows.Forms.TabControl();
            this.IeiejFileTabPage = new global::System.Windows.Forms.TabPage();
            this.IeiejFileSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.ObjTypeFileTabPage = new global::System.Windows.Forms.TabPage();
            this.ObjTypeFileSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.UnitsFileTabPage = new global::System.Windows.Forms.TabPage();
            this.UnitsFileSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.StateFileTabPage = new global::System.Windows.Forms.TabPage();
            this.StateFileSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.EdeFileTabPage = new global::System.Windows.Forms.TabPage();
            this.EdeFileSheet = new global::Midarel.SFC.UI.Forms.Control.ModelSheet();
            this.BaseStatusStrip = new global::System.Windows.Forms.StatusStrip();
            this.StatusBarLabel = new global::System.Windows.Forms.ToolStripStatusLabel();
            this.ManagerBackgroundWorker = new global::System.ComponentModel.BackgroundWorker();
            this.BaseMenuStrip.SuspendLayout();
            this.BaseToolStrip.SuspendLayout();
            this.CsvFileTabControl.SuspendLayout();
            this.IeiejFileTabPage.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.IeiejFileSheet)).BeginInit();
            this.ObjTypeFileTabPage.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.ObjTypeFileSheet)).BeginInit();
            this.UnitsFileTabPage.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.UnitsFileSheet)).BeginInit();
            this.StateFileTabPage.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.StateFileSheet)).BeginInit();
            this.EdeFileTabPage.SuspendLayout();
            ((global::System.ComponentModel.ISupportInitialize)(this.EdeFileSheet)).BeginInit();
            this.BaseStatusStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // BaseMenuStrip
            // 
            this.BaseMenuStrip.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            this.FileToolStripMenuItem,
            this.ProjectToolStripMenuItem});
            this.BaseMenuStrip.Location = new global::System.Drawing.Point(0, 0);
            this.BaseMenuStrip.Name = "BaseMenuStrip";
            this.BaseMenuStrip.Size = new global::System.Drawing.Size(724, 26);
            this.BaseMenuStrip.TabIndex = 0;
            this.BaseMenuStrip.Text = "menuStrip1";
            // 
            // FileToolStripMenuItem
            // 
            this.FileToolStripMenuItem.DropDownItems.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            this.FileNewToolStripMenuItem,
            this.FileOpenToolStripMenuItem,
            this.MenuToolStripSeparator1,
            this.FileSaveToolStripMenuItem,
            this.FileSaveAsToolStripMenuItem,
            this.MenuToolStripSeparator2,
            this.FileImportToolStripMenuItem,
            this.FileOutputToolStripMenuItem,
            this.MenuToolStripSeparator3,
            this.FileExitToolStripMenuItem});
            this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
            this.FileToolStripMenuItem.Size = new global::System.Drawing.Size(37, 22);
            this.FileToolStripMenuItem.Text = "file";
            // 
            // FileNewToolStripMenuItem
            // 
            this.FileNewToolStripMenuItem.Image = global::Midarel.SFC.Properties.Resources.New16;
            this.FileNewToolStripMenuItem.Name = "FileNewToolStripMenuItem";
            this.FileNewToolStripMenuItem.Size = new global::System.Drawing.Size(120, 22);
            this.FileNewToolStripMenuItem.Text = "new";
            // 
            // FileOpenToolStripMenuItem
            // 
            this.FileOpenToolStripMenuItem.Image = global::Midarel.SFC.Properties.Resources.Open16;
            this.FileOpenToolStripMenuItem.Name = "FileOpenToolStripMenuItem";
            this.FileOpenToolStripMenuItem.Size = new global::System.Drawing.Size(120, 22);
            this.FileOpenToolStripMenuItem.Text = "open";
            // 
            // MenuToolStripSeparator1
            // 
            this.MenuToolStripSeparator1.Name = "MenuToolStripSeparator1";
            this.MenuToolStripSeparator1.Size = new global::System.Drawing.Size(117, 6);
            // 
            // FileSaveToolStripMenuItem
            // 
            this.FileSaveToolStripMenuItem.Image = global::Midarel.SFC.Properties.Resources.Save16;
            this.FileSaveToolStripMenuItem.Name = "FileSaveToolStripMenuItem";
            this.FileSaveToolStripMenuItem.Size = new global::System.Drawing.Size(120, 22);
            this.FileSaveToolStripMenuItem.Text = "save";
            // 
            // FileSaveAsToolStripMenuItem
            // 
            this.FileSaveAsToolStripMenuItem.Name = "FileSaveAsToolStripMenuItem";
            this.FileSaveAsToolStripMenuItem.Size = new global::System.Drawing.Size(120, 22);
            this.FileSaveAsToolStripMenuItem.Text = "save as";
            // 
            // MenuToolStripSeparator2
            // 
            this.MenuToolStripSeparator2.Name = "MenuToolStripSeparator2";
            this.MenuToolStripSeparator2.Size = new global::System.Drawing.Size(117, 6);
            // 
            // FileImportToolStripMenuItem
            // 
            this.FileImportToolStripMenuItem.Image = global::Midarel.SFC.Properties.Resources.DownloadFile16;
            this.FileImportToolStripMenuItem.Name = "FileImportToolStripMenuItem";
            this.FileImportToolStripMenuItem.Size = new global::System.Drawing.Size(120, 22);
            this.FileImportToolStripMenuItem.Text = "import";
            // 
            // FileOutputToolStripMenuItem
            // 
            this.FileOutputToolStripMenuItem.Image = global::Midarel.SFC.Properties.Resources.Download16;
            this.FileOutputToolStripMenuItem.Name = "FileOutputToolStripMenuItem";
            this.FileOutputToolStripMenuItem.Size = new global::System.Drawing.Size(120, 22);
            this.FileOutputToolStripMenuItem.Text = "output";
            // 
            // MenuToolStripSeparator3
            // 
            this.MenuToolStripSeparator3.Name = "MenuToolStripSeparator3";
            this.MenuToolStripSeparator3.Size = new global::System.Drawing.Size(117, 6);
            // 
            // FileExitToolStripMenuItem
            // 
            this.FileExitToolStripMenuItem.Image = global::Midarel.SFC.Properties.Resources.Exit;
            this.FileExitToolStripMenuItem.Name = "FileExitToolStripMenuItem";
            this.FileExitToolStripMenuItem.Size = new global::System.Drawing.Size(120, 22);
            this.FileExitToolStripMenuItem.Text = "exit";
            // 
            // ProjectToolStripMenuItem
            // 
            this.ProjectToolStripMenuItem.DropDownItems.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            this.ProjectImportSettingToolStripMenuItem});
            this.ProjectToolStripMenuItem.Name = "ProjectToolStripMenuItem";
            this.ProjectToolStripMenuItem.Size = new global::System.Drawing.Size(61, 22);
            this.ProjectToolStripMenuItem.Text = "project";
            // 
            // ProjectImportSettingToolStripMenuItem
            // 
            this.ProjectImportSettingToolStripMenuItem.Image = global::Midarel.SFC.Properties.Resources.Settings16;
            this.ProjectImportSettingToolStripMenuItem.Name = "ProjectImportSettingToolStripMenuItem";
            this.ProjectImportSettingToolStripMenuItem.Size = new global::System.Drawing.Size(159, 22);
            this.ProjectImportSettingToolStripMenuItem.Text = "import setting";
            // 
            // BaseToolStrip
            // 
            this.BaseToolStrip.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            this.FileNewToolStripButton,
            this.FileOpenToolStripButton,
            this.ButtonToolStripSeparator1,
            this.ImportToolStripButton,
            this.OutputCsvToolStripButton,
            this.ButtonToolStripSeparator2,
            this.ImportSettingToolStripButton});
            this.BaseToolStrip.Location = new global::System.Drawing.Point(0, 26);
            this.BaseToolStrip.Name = "BaseToolStrip";
            this.BaseToolStrip.Size = new global::System.Drawing.Size(724, 25);
            this.BaseToolStrip.TabIndex = 1;
            this.BaseToolStrip.Text = "toolStrip1";
            // 
            // FileNewToolStripButton
            // 
            this.FileNewToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.FileNewToolStripButton.Image = global::Midarel.SFC.Properties.Resources.New16;
            this.FileNewToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            this.FileNewToolStripButton.Name = "FileNewToolStripButton";
            this.FileNewToolStripButton.Size = new global::System.Drawing.Size(23, 22);
            this.FileNewToolStripButton.Text = "new";
            // 
            // FileOpenToolStripButton
            // 
            this.FileOpenToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.FileOpenToolStripButton.Image = global::Midarel.SFC.Properties.Resources.Open16;
            this.FileOpenToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            this.FileOpenToolStripButton.Name = "FileOpenToolStripButton";
            this.FileOpenToolStripButton.Size = new global::System.Drawing.Size(23, 22);
            this.FileOpenToolStripButton.Text = "open";
            // 
            // ButtonToolStripSeparator1
            // 
            this.ButtonToolStripSeparator1.Name = "ButtonToolStripSeparator1";
            this.ButtonToolStripSeparator1.Size = new global::System.Drawing.Size(6, 25);
            // 
            // ImportToolStripButton
            // 
            this.ImportToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.ImportToolStripButton.Image = global::Midarel.SFC.Properties.Resources.DownloadFile16;
            this.ImportToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            this.ImportToolStripButton.Name = "ImportToolStripButton";
            this.ImportToolStripButton.Size = new global::System.Drawing.Size(23, 22);
            this.ImportToolStripButton.Text = "import";
            // 
            // OutputCsvToolStripButton
            // 
            this.OutputCsvToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.OutputCsvToolStripButton.Image = global::Midarel.SFC.Properties.Resources.Download16;
            this.OutputCsvToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            this.OutputCsvToolStripButton.Name = "OutputCsvToolStripButton";
            this.OutputCsvToolStripButton.Size = new global::System.Drawing.Size(23, 22);
            this.OutputCsvToolStripButton.Text = "output";
            // 
            // ButtonToolStripSeparator2
            // 
            this.ButtonToolStripSeparator2.Name = "ButtonToolStripSeparator2";
            this.ButtonToolStripSeparator2.Size = new global::System.Drawing.Size(6, 25);
            // 
            // ImportSettingToolStripButton
            // 
            this.ImportSettingToolStripButton.DisplayStyle = global::System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.ImportSettingToolStripButton.Image = global::Midarel.SFC.Properties.Resources.Settings16;
            this.ImportSettingToolStripButton.ImageTransparentColor = global::System.Drawing.Color.Magenta;
            this.ImportSettingToolStripButton.Name = "ImportSettingToolStripButton";
            this.ImportSettingToolStripButton.Size = new global::System.Drawing.Size(23, 22);
            this.ImportSettingToolStripButton.Text = "import setting";
            // 
            // CsvFileTabControl
            // 
            this.CsvFileTabControl.Controls.Add(this.IeiejFileTabPage);
            this.CsvFileTabControl.Controls.Add(this.ObjTypeFileTabPage);
            this.CsvFileTabControl.Controls.Add(this.UnitsFileTabPage);
            this.CsvFileTabControl.Controls.Add(this.StateFileTabPage);
            this.CsvFileTabControl.Controls.Add(this.EdeFileTabPage);
            this.CsvFileTabControl.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.CsvFileTabControl.Location = new global::System.Drawing.Point(0, 51);
            this.CsvFileTabControl.Name = "CsvFileTabControl";
            this.CsvFileTabControl.SelectedIndex = 0;
            this.CsvFileTabControl.Size = new global::System.Drawing.Size(724, 423);
            this.CsvFileTabControl.TabIndex = 2;
            // 
            // IeiejFileTabPage
            // 
            this.IeiejFileTabPage.Controls.Add(this.IeiejFileSheet);
            this.IeiejFileTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.IeiejFileTabPage.Name = "IeiejFileTabPage";
            this.IeiejFileTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.IeiejFileTabPage.Size = new global::System.Drawing.Size(716, 397);
            this.IeiejFileTabPage.TabIndex = 0;
            this.IeiejFileTabPage.Text = "***.csv";
            this.IeiejFileTabPage.UseVisualStyleBackColor = true;
            // 
            // IeiejFileSheet
            // 
            this.IeiejFileSheet.AllowDragDropRange = false;
            this.IeiejFileSheet.AllowDropDown = true;
            this.IeiejFileSheet.Data = ((global::GrapeCity.Win.ElTabelleSheet.SheetData)(resources.GetObject("IeiejFileSheet.Data")));
            this.IeiejFileSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.IeiejFileSheet.Location = new global::System.Drawing.Point(3, 3);
            this.IeiejFileSheet.Name = "IeiejFileSheet";
            this.IeiejFileSheet.SheetKey = "IeiejFileName";
            this.IeiejFileSheet.Size = new global::System.Drawing.Size(710, 391);
            this.IeiejFileSheet.SortEnabled = true;
            this.IeiejFileSheet.SortKey = -1;
            this.IeiejFileSheet.SortKeyCompare = columnCompare1;
            this.IeiejFileSheet.SortKeyOrder = global::GrapeCity.Win.ElTabelleSheet.SortOrder.None;
            this.IeiejFileSheet.TabIndex = 6;
            // 
            // ObjTypeFileTabPage
            // 
            this.ObjTypeFileTabPage.Controls.Add(this.ObjTypeFileSheet);
            this.ObjTypeFileTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.ObjTypeFileTabPage.Name = "ObjTypeFileTabPage";
            this.ObjTypeFileTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.ObjTypeFileTabPage.Size = new global::System.Drawing.Size(716, 397);
            this.ObjTypeFileTabPage.TabIndex = 1;
            this.ObjTypeFileTabPage.Text = "obj";
            this.ObjTypeFileTabPage.UseVisualStyleBackColor = true;
            // 
            // ObjTypeFileSheet
            // 
            this.ObjTypeFileSheet.AllowDragDropRange = false;
            this.ObjTypeFileSheet.AllowDropDown = true;
            this.ObjTypeFileSheet.Data = ((global::GrapeCity.Win.ElTabelleSheet.SheetData)(resources.GetObject("ObjTypeFileSheet.Data")));
            this.ObjTypeFileSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.ObjTypeFileSheet.Location = new global::System.Drawing.Point(3, 3);
            this.ObjTypeFileSheet.Name = "ObjTypeFileSheet";
            this.ObjTypeFileSheet.SheetKey = "ObjectTypeFileName";
            this.ObjTypeFileSheet.Size = new global::System.Drawing.Size(710, 391);
            this.ObjTypeFileSheet.SortEnabled = true;
            this.ObjTypeFileSheet.SortKey = -1;
            this.ObjTypeFileSheet.SortKeyCompare = columnCompare2;
            this.ObjTypeFileSheet.SortKeyOrder = global::GrapeCity.Win.ElTabelleSheet.SortOrder.None;
            this.ObjTypeFileSheet.TabIndex = 7;
            // 
            // UnitsFileTabPage
            // 
            this.UnitsFileTabPage.Controls.Add(this.UnitsFileSheet);
            this.UnitsFileTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.UnitsFileTabPage.Name = "UnitsFileTabPage";
            this.UnitsFileTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.UnitsFileTabPage.Size = new global::System.Drawing.Size(716, 397);
            this.UnitsFileTabPage.TabIndex = 2;
            this.UnitsFileTabPage.Text = "unit";
            this.UnitsFileTabPage.UseVisualStyleBackColor = true;
            // 
            // UnitsFileSheet
            // 
            this.UnitsFileSheet.AllowDragDropRange = false;
            this.UnitsFileSheet.AllowDropDown = true;
            this.UnitsFileSheet.Data = ((global::GrapeCity.Win.ElTabelleSheet.SheetData)(resources.GetObject("UnitsFileSheet.Data")));
            this.UnitsFileSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.UnitsFileSheet.Location = new global::System.Drawing.Point(3, 3);
            this.UnitsFileSheet.Name = "UnitsFileSheet";
            this.UnitsFileSheet.SheetKey = "UnitsFileName";
            this.UnitsFileSheet.Size = new global::System.Drawing.Size(710, 391);
            this.UnitsFileSheet.SortEnabled = true;
            this.UnitsFileSheet.SortKey = -1;
            this.UnitsFileSheet.SortKeyCompare = columnCompare3;
            this.UnitsFileSheet.SortKeyOrder = global::GrapeCity.Win.ElTabelleSheet.SortOrder.None;
            this.UnitsFileSheet.TabIndex = 7;
            // 
            // StateFileTabPage
            // 
            this.StateFileTabPage.Controls.Add(this.StateFileSheet);
            this.StateFileTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.StateFileTabPage.Name = "StateFileTabPage";
            this.StateFileTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.StateFileTabPage.Size = new global::System.Drawing.Size(716, 397);
            this.StateFileTabPage.TabIndex = 3;
            this.StateFileTabPage.Text = "state";
            this.StateFileTabPage.UseVisualStyleBackColor = true;
            // 
            // StateFileSheet
            // 
            this.StateFileSheet.AllowDragDropRange = false;
            this.StateFileSheet.AllowDropDown = true;
            this.StateFileSheet.Data = ((global::GrapeCity.Win.ElTabelleSheet.SheetData)(resources.GetObject("StateFileSheet.Data")));
            this.StateFileSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.StateFileSheet.Location = new global::System.Drawing.Point(3, 3);
            this.StateFileSheet.Name = "StateFileSheet";
            this.StateFileSheet.SheetKey = "StateTextsFileName";
            this.StateFileSheet.Size = new global::System.Drawing.Size(710, 391);
            this.StateFileSheet.SortEnabled = true;
            this.StateFileSheet.SortKey = -1;
            this.StateFileSheet.SortKeyCompare = columnCompare4;
            this.StateFileSheet.SortKeyOrder = global::GrapeCity.Win.ElTabelleSheet.SortOrder.None;
            this.StateFileSheet.TabIndex = 7;
            // 
            // EdeFileTabPage
            // 
            this.EdeFileTabPage.Controls.Add(this.EdeFileSheet);
            this.EdeFileTabPage.Location = new global::System.Drawing.Point(4, 22);
            this.EdeFileTabPage.Name = "EdeFileTabPage";
            this.EdeFileTabPage.Padding = new global::System.Windows.Forms.Padding(3);
            this.EdeFileTabPage.Size = new global::System.Drawing.Size(716, 397);
            this.EdeFileTabPage.TabIndex = 4;
            this.EdeFileTabPage.Text = "ede";
            this.EdeFileTabPage.UseVisualStyleBackColor = true;
            // 
            // EdeFileSheet
            // 
            this.EdeFileSheet.AllowDragDropRange = false;
            this.EdeFileSheet.AllowDropDown = true;
            this.EdeFileSheet.Data = ((global::GrapeCity.Win.ElTabelleSheet.SheetData)(resources.GetObject("EdeFileSheet.Data")));
            this.EdeFileSheet.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.EdeFileSheet.Location = new global::System.Drawing.Point(3, 3);
            this.EdeFileSheet.Name = "EdeFileSheet";
            this.EdeFileSheet.SheetKey = "EdeFileName";
            this.EdeFileSheet.Size = new global::System.Drawing.Size(710, 391);
            this.EdeFileSheet.SortEnabled = true;
            this.EdeFileSheet.SortKey = -1;
            this.EdeFileSheet.SortKeyCompare = columnCompare5;
            this.EdeFileSheet.SortKeyOrder = global::GrapeCity.Win.ElTabelleSheet.SortOrder.None;
            this.EdeFileSheet.TabIndex = 7;
            // 
            // BaseStatusStrip
            // 
            this.BaseStatusStrip.Items.AddRange(new global::System.Windows.Forms.ToolStripItem[] {
            this.StatusBarLabel});
            this.BaseStatusStrip.Location = new global::System.Drawing.Point(0, 474);
            this.BaseStatusStrip.Name = "BaseStatusStrip";
            this.BaseStatusStrip.Size = new global::System.Drawing.Size(724, 22);
            this.BaseStatusStrip.TabIndex = 3;
            this.BaseStatusStrip.Text = "statusStrip1";
            // 
            // StatusBarLabel
            // 
            this.StatusBarLabel.Name = "StatusBarLabel";
            this.StatusBarLabel.Size = new global::System.Drawing.Size(0, 17);
            // 
            // EngineerFileMainWindow
            // 
            this.ClientSize = new global::System.Drawing.Size(724, 496);
            this.Controls.Add(this.CsvFileTabControl);
            this.Controls.Add(this.BaseStatusStrip);
            this.Controls.Add(this.BaseToolStrip);
            this.Controls.Add(this.BaseMenuStrip);
            this.MainMenuStrip = this.BaseMenuStrip;
            this.Name = "EngineerFileMainWindow";
            this.BaseMenuStrip.ResumeLayout(false);
            this.BaseMenuStrip.PerformLayout();
            this.BaseToolStrip.ResumeLayout(false);
            this.BaseToolStrip.PerformLayout();
            this.CsvFileTabControl.ResumeLayout(false);
            this.IeiejFileTabPage.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)(this.IeiejFileSheet)).EndInit();
            this.ObjTypeFileTabPage.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)(this.ObjTypeFileSheet)).EndInit();
            this.UnitsFileTabPage.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)(this.UnitsFileSheet)).EndInit();
            this.StateFileTabPage.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)(this.StateFileSheet)).EndInit();
            this.EdeFileTabPage.ResumeLayout(false);
            ((global::System.ComponentModel.ISupportInitialize)(this.EdeFileSheet)).EndInit();
            this.BaseStatusStrip.ResumeLayout(false);
            this.BaseStatusStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private global::System.Windows.Forms.MenuStrip BaseMenuStrip;
        private global::System.Windows.Forms.ToolStrip BaseToolStrip;
        private global::System.Windows.Forms.TabControl CsvFileTabControl;
        private global::System.Windows.Forms.TabPage IeiejFileTabPage;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem ProjectToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileNewToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileOpenToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileSaveToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileSaveAsToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileOutputToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileExitToolStripMenuItem;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem ProjectImportSettingToolStripMenuItem;
        private global::System.Windows.Forms.ToolStripSeparator MenuToolStripSeparator1;
        private global::System.Windows.Forms.ToolStripSeparator MenuToolStripSeparator2;
        private global::System.Windows.Forms.ToolStripSeparator MenuToolStripSeparator3;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton FileNewToolStripButton;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton FileOpenToolStripButton;
        private global::System.Windows.Forms.ToolStripSeparator ButtonToolStripSeparator1;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton ImportToolStripButton;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton OutputCsvToolStripButton;
        private global::System.Windows.Forms.ToolStripSeparator ButtonToolStripSeparator2;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripButton ImportSettingToolStripButton;
        private global::Midarel.SFC.UI.Forms.Control.BindableToolStripMenuItem FileImportToolStripMenuItem;
        private global::System.Windows.Forms.StatusStrip BaseStatusStrip;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet IeiejFileSheet;
        private global::System.ComponentModel.BackgroundWorker ManagerBackgroundWorker;
        private global::System.Windows.Forms.ToolStripStatusLabel StatusBarLabel;
        private global::System.Windows.Forms.TabPage ObjTypeFileTabPage;
        private global::System.Windows.Forms.TabPage UnitsFileTabPage;
        private global::System.Windows.Forms.TabPage StateFileTabPage;
        private global::System.Windows.Forms.TabPage EdeFileTabPage;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet ObjTypeFileSheet;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet UnitsFileSheet;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet StateFileSheet;
        private global::Midarel.SFC.UI.Forms.Control.ModelSheet EdeFileSheet;
    }
}
