/*
 * Progress bar that paints its Text centred over the bar in TextColor after every value set and
 * every TextColor change.
 */
using System.ComponentModel;
using System;
using System.Drawing;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	public class BasicProgressBar : AbstractProgressBar
	{
		private Color _textColor = System.Drawing.Color.White;

		#region プロパティ定義

		public override string Text
		{
			get
			{
				return base.Text;
			}
			set
			{
				base.Text = value;
			}
		}

		/// <summary>
		/// メッセージの色
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("メッセージ描画色を取得または設定します。")]
		[DefaultValue(typeof(Color), "White")]
		public Color TextColor
		{
			get { return this._textColor; }
			set 
			{ 
				this._textColor = value;
				this.DrawText();
			}
		}
		

		#endregion

		protected override void OnValueChanged(EventArgs e)
		{
			base.OnValueChanged(e);
			this.DrawText();
		}

		/// <summary>
		/// Does nothing for null or empty Text; otherwise it draws at once on a Graphics from
		/// CreateGraphics, not inside a Paint handler.
		/// </summary>
		public void DrawText()
		{
			if (string.IsNullOrEmpty(this.Text))
				return;

			using (Graphics g = this.CreateGraphics())
			{
				// Centres the measured string; e.g. Width 200 and text 60 wide give x = 100 - 30 =
				// 70.
				float x = (this.Width / 2f) - (g.MeasureString(this.Text, this.Font).Width / 2);
				float y = (this.Height / 2f) - (g.MeasureString(this.Text, this.Font).Height / 2);

				g.DrawString(this.Text, this.Font, new System.Drawing.SolidBrush(this.TextColor), x, y);
			}
		}
	}
}
