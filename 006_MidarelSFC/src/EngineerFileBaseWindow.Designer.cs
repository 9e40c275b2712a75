namespace Midarel.SFC
{
    partial class EngineerFileBaseWindow
    {
        /// <summary>必要なデザイナー変数です。</summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> デザイナー サポートに必要なメソッドです。</summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // EngineerFileBaseWindow
            // 
            this.ClientSize = new System.Drawing.Size(384, 262);
            this.Name = "EngineerFileBaseWindow";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.ResumeLayout(false);
        }
    }
}
