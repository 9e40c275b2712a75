namespace Midarel.SFC.UI {
	partial class SplashWindow {
		/// <summary>
		/// 必要なデザイナ変数です。
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// 使用中のリソースをすべてクリーンアップします。
		/// </summary>
		/// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
		protected override void Dispose(bool disposing) {
			try {
				if (disposing && (components != null)) {
					components.Dispose();
				}
			} finally {
				base.Dispose(disposing);
			}
		}

		#region Windows フォーム デザイナで生成されたコード

		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent() {
			this.CopyrightLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
			this.VersionLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
			this.ProductNameLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
			this.SuspendLayout();
			// 
			// CopyrightLabel
			// 
			this.CopyrightLabel.BackColor = System.Drawing.Color.Transparent;
			this.CopyrightLabel.CustomFormatter = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter() {
				FormatPattern = ""
			};
			this.CopyrightLabel.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.CopyrightLabel.ForeColor = System.Drawing.Color.Black;
			this.CopyrightLabel.Location = new System.Drawing.Point(12, 296);
			this.CopyrightLabel.Name = "CopyrightLabel";
			this.CopyrightLabel.Size = new System.Drawing.Size(320, 30);
			this.CopyrightLabel.TabIndex = 1;
			this.CopyrightLabel.Text = "Copyright 2010 Contoso Climate Ltd.";
			this.CopyrightLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.CopyrightLabel.Value = "Copyright 2010 Contoso Climate Ltd.";
			// 
			// VersionLabel
			// 
			this.VersionLabel.BackColor = System.Drawing.Color.Transparent;
			this.VersionLabel.CustomFormatter = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter() {
				FormatPattern = ""
			};
			this.VersionLabel.Font = new System.Drawing.Font("Arial", 12F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.VersionLabel.Location = new System.Drawing.Point(152, 268);
			this.VersionLabel.Name = "VersionLabel";
			this.VersionLabel.Size = new System.Drawing.Size(180, 20);
			this.VersionLabel.TabIndex = 0;
			this.VersionLabel.Text = "Version X.X.X";
			this.VersionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			this.VersionLabel.Value = "Version X.X.X";
			// 
			// ProductNameLabel
			// 
			this.ProductNameLabel.AutoSize = true;
			this.ProductNameLabel.BackColor = System.Drawing.Color.Transparent;
			this.ProductNameLabel.CustomFormatter = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter() {
				FormatPattern = ""
			};
			this.ProductNameLabel.Font = new System.Drawing.Font("Arial", 15.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.ProductNameLabel.Location = new System.Drawing.Point(13, 63);
			this.ProductNameLabel.Name = "ProductNameLabel";
			this.ProductNameLabel.Size = new System.Drawing.Size(285, 24);
			this.ProductNameLabel.TabIndex = 2;
			this.ProductNameLabel.Text = "";
			this.ProductNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.ProductNameLabel.Value = "";
			// 
			// SplashWindow
			// 
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
			this.ClientSize = new System.Drawing.Size(344, 342);
			this.Controls.Add(this.ProductNameLabel);
			this.Controls.Add(this.CopyrightLabel);
			this.Controls.Add(this.VersionLabel);
			this.DropShadow = true;
			this.Name = "SplashWindow";
			this.Text = "SplashWindow";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		internal VALRIVIA.Framework.UI.Forms.Control.BasicLabel CopyrightLabel;
		internal VALRIVIA.Framework.UI.Forms.Control.BasicLabel VersionLabel;
		internal VALRIVIA.Framework.UI.Forms.Control.BasicLabel ProductNameLabel;
		#endregion
	}
}
