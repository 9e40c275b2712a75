/*
 * Fills in the splash window once its control is created and picks the clickable rectangle from
 * the AreaName app setting.
 */
using VALRIVIA.Framework.Globalization.Formatter;
using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Util;
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Midarel.SFC.Properties;
namespace Midarel.SFC.UI {
	public partial class SplashWindow : SplashForm {
		public SplashWindow() {
			InitializeComponent();
		}
		protected override void OnCreateControl() {
			base.OnCreateControl();

			// 上書き用の画像が存在するチェック
			var path = String.Format(@"{0}\image\splash.png", AppUtils.GetAppPath());
			// An image/splash.png file under the application path replaces the background when it
			// is present.
			if (File.Exists(path)) {
				this.BackgroundImage = Image.FromFile(path);
			}

			this.CopyrightLabel.Text = this.Copyright.Replace(". ", ". \r\n");
			this.VersionLabel.Text = String.Format("Version {0}", this.Version);
		}
		protected override void OnPaint(PaintEventArgs e) {
			base.OnPaint(e);
		}
		public void SetClickableRange() {
			var name = AppUtils.GetAppSetting("AreaName");
			// MULTI and NORTHAMERICA, matched without regard to case, take their own rectangles.
			// Any other or missing name keeps this one.
			var range = new Rectangle(32, 16, 16, 20);
			if (name != null) {
				if (name.Equals("MULTI", StringComparison.OrdinalIgnoreCase)) {
					range = new Rectangle(37, 18, 18, 21);
				} else if (name.Equals("NORTHAMERICA", StringComparison.OrdinalIgnoreCase)) {
					range = new Rectangle(33, 19, 12, 14);
				}
			}
			this.ClickableRange = range;
		}
	}
}
