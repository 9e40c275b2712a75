/*
 * Panel that paints its own rounded body in OnPaintBackground. In order it draws an optional soft
 * shadow offset to the lower right, a solid or linear-gradient fill, an optional border and an
 * optional unscaled image. Each appearance setter stores its value and calls Invalidate, so the
 * next paint uses it. BackColor, BackgroundImage, BackgroundImageLayout and BorderStyle are pinned
 * to fixed values and hidden from the designer. GetRoundPath builds the outline that both the
 * shadow and the body fill.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    public class RoundedPanel : BasicPanel
	{
		#region 事前定義変数

		private int _borderWidth;
		private Color _borderColor;
		private int _shadowOffSet;
		private int _roundCornerRadius;
		private Color _fillColor;
		private Color _gradientStartColor;
		private Color _gradientEndColor;
		/// <summary>
		/// A value of this namespace's LinearGradientMode, not System.Drawing's; its none member
		/// selects a solid fill.
		/// </summary>
		private LinearGradientMode _gradientMode = LinearGradientMode.BackwardDiagonal;
		private Image _image;
		private Point _imageLocation;

		#endregion

		#region プロパティ定義

		// 背景色を非表示
		[System.ComponentModel.Browsable(false)]
		public override Color BackColor
		{
			// Always reports Color.Empty and discards assignments, so the body colour comes only
			// from FillColor or the gradient colours.
			get { return Color.Empty; }
			set { }
		}

		// 背景イメージを非表示
		[System.ComponentModel.Browsable(false)]
		public override Image BackgroundImage
		{
			get { return null; }
			set { }
		}

		// 背景イメージ配置方法を非表示
		[System.ComponentModel.Browsable(false)]
		public override ImageLayout BackgroundImageLayout
		{
			get { return ImageLayout.Tile; }
			set { }
		}

		// ボーダーラインの色と幅
		public int BorderWidth
		{
			get { return this._borderWidth; }
			set { this._borderWidth = value; this.Invalidate(); }
		}
		public Color BorderColor
		{
			get { return this._borderColor; }
			set { this._borderColor = value; this.Invalidate(); }
		}

		// ボーダースタイルを非表示
		[System.ComponentModel.Browsable(false)]
		public BorderStyle BorderStyle
		{
			// Declared without override, so it hides Panel.BorderStyle only when the control is
			// reached through this type.
			get { return BorderStyle.None; }
			set { }
		}

		// 影の幅
		public int ShadowOffSet
		{
			get { return this._shadowOffSet; }
			// Stored as an absolute value, so -5 becomes 5; int.MinValue makes Math.Abs throw
			// OverflowException.
			set { this._shadowOffSet = Math.Abs(value); this.Invalidate(); }
		}

		// 角丸の半径
		public int RoundCornerRadius
		{
			get { return this._roundCornerRadius; }
			set { this._roundCornerRadius = Math.Abs(value); this.Invalidate(); }
		}

		// パネル塗りつぶし色
		public Color FillColor
		{
			get { return this._fillColor; }
			set { this._fillColor = value; this.Invalidate(); }
		}

		// グラデーション初期色
		public Color GradientStartColor
		{
			get { return this._gradientStartColor; }
			set { this._gradientStartColor = value; this.Invalidate(); }
		}

		// グラデーション終了色
		public Color GradientEndColor
		{
			get { return this._gradientEndColor; }
			set { this._gradientEndColor = value; this.Invalidate(); }
		}

		// グラデーションモード
		public LinearGradientMode GradientMode
		{
			get { return this._gradientMode; }
			set { this._gradientMode = value; this.Invalidate(); }
		}

		// パネル描画イメージ
		public Image Image
		{
			get { return this._image; }
			set { this._image = value; this.Invalidate(); }
		}

		// パネル描画イメージを配置する座標
		public Point ImageLocation
		{
			get { return this._imageLocation; }
			set { this._imageLocation = value; this.Invalidate(); }
		}

		#endregion

		/// <summary>
		/// 角丸パネルクラスのインスタンスを初期化します。
		/// </summary>
		public RoundedPanel()
		{
			// Double buffering with all painting done in WM_PAINT under UserPaint reduces flicker,
			// and ResizeRedraw repaints the whole control on each resize.
			this.SetStyle(ControlStyles.DoubleBuffer, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			this.BackColor = Color.Transparent;
		}

		/// <summary>
		/// コントロールの背景部分を塗りつぶす
		/// </summary>
		protected override void OnPaintBackground(PaintEventArgs e)
		{
			base.OnPaintBackground(e);

			// A control 1 pixel or less in either direction gets only the base background.
			if (this.Width <= 1 || this.Height <= 1)
				return;

			#region 影描画スペースの補正

			// Caps offset and radius at Width - 2 and Height - 2 so both rectangles below stay at
			// least 1 pixel wide and tall; e.g. a 50×20 control with offset 30 gets 18.
			int iShadowOffSet = Math.Min(Math.Min(this._shadowOffSet, this.Width - 2), this.Height - 2);
			int iRoundCornerRadius = Math.Min(Math.Min(this._roundCornerRadius, this.Width - 2), this.Height - 2);

			#endregion

			#region 描画の基本処理

			// 出力結果を画面に合わせて滑らかに
			e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

			// コントロールの拡大縮小に合わせて補完
			e.Graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;

			#endregion

			#region 影部分の描画

			if (iShadowOffSet > 0)
			{
				// The shadow has the body's size shifted by the offset, so it shows only along the
				// right and bottom; e.g. Width 100 with offset 5 puts the body at 0–94 and the
				// shadow at 5–99.
				Rectangle rectangle = new Rectangle(iShadowOffSet, iShadowOffSet, this.Width - iShadowOffSet - 1, this.Height - iShadowOffSet  - 1);

				GraphicsPath shadowPath = GetRoundPath(rectangle, iRoundCornerRadius);

				// パスで指定した領域をグラデーションに塗りつぶし
				using (PathGradientBrush brush = new PathGradientBrush(shadowPath))
				{
					brush.WrapMode = WrapMode.Clamp;
					// 外側から透明→半透明のグレーで指定
					ColorBlend colorBlend = new ColorBlend(3);
					colorBlend.Colors = new Color[] { Color.Transparent, Color.FromArgb(180, Color.DimGray), Color.FromArgb(180, Color.DimGray) };
					// For a PathGradientBrush, position 0 is the path edge and 1 its centre, so
					// the outer tenth fades from transparent to gray at alpha 180.
					colorBlend.Positions = new float[] { 0F, 0.1F, 1F };
					brush.InterpolationColors = colorBlend;

					// 影描画
					e.Graphics.FillPath(brush, shadowPath);
				}
			}

			#endregion

			#region ボディの描画

			if (iRoundCornerRadius >= 0)
			{
				Rectangle rectangle = new Rectangle(0, 0, this.Width - iShadowOffSet - 1, this.Height - iShadowOffSet - 1);

				GraphicsPath roundPath = GetRoundPath(rectangle, iRoundCornerRadius);

				// パネル描画
				if (this._gradientMode == LinearGradientMode.none)
				{
					using (SolidBrush brush = new SolidBrush(this._fillColor))
						e.Graphics.FillPath(brush, roundPath);
				}
				else
				{
					// Each custom mode maps to the System.Drawing mode of the same name; any value
					// without a case falls back to Horizontal.
					System.Drawing.Drawing2D.LinearGradientMode mode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal;

					switch (this._gradientMode)
					{
						case LinearGradientMode.Horizontal:
							mode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal;
							break;
						case LinearGradientMode.Vertical:
							mode = System.Drawing.Drawing2D.LinearGradientMode.Vertical;
							break;
						case LinearGradientMode.ForwardDiagonal:
							mode = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal;
							break;
						case LinearGradientMode.BackwardDiagonal:
							mode = System.Drawing.Drawing2D.LinearGradientMode.BackwardDiagonal;
							break;
					}

					using (LinearGradientBrush brush = new LinearGradientBrush(rectangle, this._gradientStartColor, this._gradientEndColor, mode))
						e.Graphics.FillPath(brush, roundPath);
				}

				//枠線
				if (this._borderWidth > 0)
				{
					// The border is stroked along the same rounded path at alpha 180 of
					// BorderColor.
					e.Graphics.DrawPath(new Pen(Color.FromArgb(180, this._borderColor), this._borderWidth), roundPath);
				}
			}

			#endregion

			// Drawn last, on top of body and border, at its natural size at ImageLocation, with no
			// clipping to the rounded shape.
			if (this._image != null)
				e.Graphics.DrawImageUnscaled(this._image, this._imageLocation);
		}

		#region 独自に定義されるメソッド

		/// <summary>
		/// Returns a new path that the caller owns. Depth is the width and height of each corner
		/// arc's bounding square; 0 or less gives a plain rectangle.
		/// </summary>
		public GraphicsPath GetRoundPath(Rectangle r, int depth)
		{
			GraphicsPath graphPath = new GraphicsPath();

			// The arcs go clockwise from top-left, and GraphicsPath joins consecutive arcs with
			// straight edges; e.g. r = (0,0,100,50) with depth 20 uses squares at (0,0), (80,0),
			// (80,30) and (0,30).
			if (depth > 0)
			{
				//四角形の4辺
				graphPath.AddArc(r.X, r.Y, depth, depth, 180, 90);	//左上
				graphPath.AddArc(r.X + r.Width - depth, r.Y, depth, depth, 270, 90);	//右上
				graphPath.AddArc(r.X + r.Width - depth, r.Y + r.Height - depth, depth, depth, 0, 90);	//右下
				graphPath.AddArc(r.X, r.Y + r.Height - depth, depth, depth, 90, 90);	//左下

				// In that example this left edge runs from y = 30 up to y = 10, using integer
				// depth / 2.
				graphPath.AddLine(r.X, r.Y + r.Height - depth, r.X, r.Y + Convert.ToInt32(depth / 2));	//左辺
			}
			else
			{
				graphPath.AddRectangle(r);
			}
			return graphPath;
		}

		#endregion
	}
}
