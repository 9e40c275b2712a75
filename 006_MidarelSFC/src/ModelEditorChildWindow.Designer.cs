namespace Midarel.SFC
{
    partial class ModelEditorChildWindow
    {
        /// <summary>必要なデザイナー変数です。</summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>容量入力シート</summary>
        private Midarel.SFC.UI.Forms.Control.ModelSheet ModelSheet;

        /// <summary> リソースをクリーンアップ</summary>
        /// <param name="disposing">マネージ リソースは破棄する場合は true、破棄しない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) { components.Dispose(); }
            base.Dispose(disposing);
        }

        /// <summary> デザイナー サポートに必要なメソッドです。</summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ModelEditorChildWindow));
            VALRIVIA.Framework.UI.Forms.Control.ColumnCompare columnCompare1 = new VALRIVIA.Framework.UI.Forms.Control.ColumnCompare();
            this.ModelSheet = new Midarel.SFC.UI.Forms.Control.ModelSheet();
            ((System.ComponentModel.ISupportInitialize)(this.ModelSheet)).BeginInit();
            this.SuspendLayout();
            // 
            // ModelSheet
            // 
            this.ModelSheet.AllowDragDropRange = false;
            this.ModelSheet.AllowDropDown = true;
            this.ModelSheet.Data = ((GrapeCity.Win.ElTabelleSheet.SheetData)(resources.GetObject("ModelSheet.Data")));
            this.ModelSheet.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ModelSheet.Location = new System.Drawing.Point(0, 0);
            this.ModelSheet.Name = "ModelSheet";
            this.ModelSheet.Size = new System.Drawing.Size(584, 322);
            this.ModelSheet.SortEnabled = false;
            this.ModelSheet.SortKey = -1;
            this.ModelSheet.SortKeyCompare = columnCompare1;
            this.ModelSheet.SortKeyOrder = GrapeCity.Win.ElTabelleSheet.SortOrder.Ascending;
            this.ModelSheet.TabIndex = 0;
            // 
            // ModelEditorChildWindow
            // 
            this.ClientSize = new System.Drawing.Size(584, 322);
            this.Controls.Add(this.ModelSheet);
            this.MinimumSize = new System.Drawing.Size(400, 280);
            this.Name = "ModelEditorChildWindow";
            ((System.ComponentModel.ISupportInitialize)(this.ModelSheet)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
