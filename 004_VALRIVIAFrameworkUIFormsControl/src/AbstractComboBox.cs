/*
 * Abstract ComboBox base that can switch between native painting and its own painting of a
 * single-line text area, a drop-down button and a border. Compatible is the switch. When it is
 * true, both paint overrides hand straight to the base class. When it is false, the control turns
 * on UserPaint with a fixed owner-draw mode: OnPaintBackground fills the client area, then OnPaint
 * draws the text, the button and the frame. The disabled colours and TextAlign take effect only in
 * the custom path, and ItemRectangle and ButtonRectangle supply the layout that path relies on.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control {
    /// <summary>
    /// 拡張性を考慮してコンボボックスを抽象クラスとして実装する
    /// </summary>
    [System.Drawing.ToolboxBitmap(typeof(ComboBox))]
    [Serializable]
    [ValidationProperty("SelectedItem")]
    public abstract class AbstractComboBox : ComboBox, IControl {
        #region Fields

        /// <summary>
        /// Starts true, so a new instance paints like a standard combo box; the field initializer
        /// does not run the setter's style changes.
        /// </summary>
        private bool _compatible = true;
        private Color _disabledBackColor = SystemColors.Control;
        private Color _disabledForeColor = SystemColors.ControlText;
        private HorizontalAlignment _textAlign;

        #endregion

        #region Properties

        [DefaultValue(true)]
        [Category("フレームワーク拡張")]
        [Description("標準コントロールと同様の動作をするかどうかを示す値を取得または設定します。")]
        public bool Compatible {
            get { return _compatible; }
            // Switching to false enables UserPaint and OwnerDrawFixed together so OnPaint and
            // OnPaintBackground below receive the painting; Refresh repaints at once so the switch
            // is visible without waiting for another invalidation.
            set {
                _compatible = value;
                if (_compatible) {
                    SetStyle(ControlStyles.UserPaint, false);
                    DrawMode = DrawMode.Normal;
                } else {
                    SetStyle(ControlStyles.UserPaint, true);
                    DrawMode = DrawMode.OwnerDrawFixed;
                }
                Refresh();
            }
        }

        /// <summary>
        /// Read only by OnPaintBackground when the control is disabled and Compatible is false;
        /// setting it does not repaint by itself.
        /// </summary>
        [Category("フレームワーク拡張")]
        [Description("コントロールが無効の場合の背景色を取得または設定します。")]
        [DefaultValue(typeof(Color), "Control")]
        public virtual Color DisabledBackColor {
            get { return _disabledBackColor; }
            set { _disabledBackColor = value; }
        }

        /// <summary>
        /// Read only by OnPaint for the text colour when the control is disabled and Compatible is
        /// false; setting it does not repaint by itself.
        /// </summary>
        [Category("フレームワーク拡張")]
        [Description("コントロールが無効の場合の文字色を取得または設定します。")]
        [DefaultValue(typeof(Color), "ControlText")]
        public virtual Color DisabledForeColor {
            get { return _disabledForeColor; }
            set { _disabledForeColor = value; }
        }

        /// <summary>
        /// Only the custom painting path reads this; Left, Center and Right map to Near, Center and
        /// Far, and the field's zero default is Left, matching the DefaultValue attribute.
        /// </summary>
        [Category("フレームワーク拡張")]
        [Description("コントロールでテキストをどのように配置するかを取得または設定します。")]
        [DefaultValue(typeof(HorizontalAlignment), "Left")]
        public HorizontalAlignment TextAlign {
            get { return _textAlign; }
            set { _textAlign = value; }
        }

        /// <summary>
        /// Text area to the left of the drop-down button, inset 2 pixels at top, bottom and left.
        /// For a 120 by 21 client area the button starts at X 102, so this yields X 2, Y 2, width
        /// 98, height 17, leaving a 2 pixel gap before the button.
        /// </summary>
        protected Rectangle ItemRectangle {
            get {
                Rectangle rectangle = ClientRectangle;
                rectangle.Y += 2;
                rectangle.Height -= 4;
                rectangle.X += 2;
                rectangle.Width = ButtonRectangle.Left - 4;
                return rectangle;
            }
        }

        /// <summary>
        /// Fixed 16 by 16 square 2 pixels from the top and 2 from the right edge (Width − 18 + 16 =
        /// Width − 2); it does not scale with the control's height.
        /// </summary>
        protected Rectangle ButtonRectangle {
            get { return new Rectangle((ClientRectangle.Width - 18), 2, 16, 16); }
        }

        #endregion
		
        #region Methods

        protected override void OnPaint(PaintEventArgs e) {
            if (_compatible) {
                base.OnPaint(e);
                return;
            }
            // MeasureTrailingSpaces keeps trailing blanks in the layout; LineAlignment stays Near
            // in every case, so the text always sits at the top of its rectangle.
            StringFormat stringFormat = new StringFormat();
            stringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces;
            switch (TextAlign) {
                case HorizontalAlignment.Left:
                    stringFormat.Alignment = StringAlignment.Near;
                    stringFormat.LineAlignment = StringAlignment.Near;
                    break;

                case HorizontalAlignment.Center:
                    stringFormat.Alignment = StringAlignment.Center;
                    stringFormat.LineAlignment = StringAlignment.Near;
                    break;

                case HorizontalAlignment.Right:
                    stringFormat.Alignment = StringAlignment.Far;
                    stringFormat.LineAlignment = StringAlignment.Near;
                    break;
            }

            // Offset then Inflate moves the text box down 2 pixels net and shrinks it by 2: the 17
            // pixel high area at Y 2 becomes 15 high at Y 4.
            Rectangle rectangle = ItemRectangle;
            rectangle.Offset(0, 1);
            rectangle.Inflate(0, -1);
            Color foreColor = (Enabled ? ForeColor : DisabledForeColor);

            e.Graphics.DrawString(Text, Font, new SolidBrush(foreColor), rectangle, stringFormat);

            // ドロップダウンボタンの描画
            if (ComboBoxRenderer.IsSupported) {
                // With visual styles available the themed renderer draws the button in Normal or
                // Disabled state; otherwise ControlPaint draws a classic button, adding the Flat
                // flag when FlatStyle is Flat.
                if (Enabled) {
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, ButtonRectangle, System.Windows.Forms.VisualStyles.ComboBoxState.Normal);
                } else {
                    ComboBoxRenderer.DrawDropDownButton(e.Graphics, ButtonRectangle, System.Windows.Forms.VisualStyles.ComboBoxState.Disabled);
                }
            } else if (Enabled) {
                System.Windows.Forms.ButtonState normal = System.Windows.Forms.ButtonState.Normal;
                if (FlatStyle == FlatStyle.Flat) {
                    normal |= System.Windows.Forms.ButtonState.Flat;
                }
                ControlPaint.DrawComboButton(e.Graphics, ButtonRectangle, normal);
            } else {
                System.Windows.Forms.ButtonState inactive = System.Windows.Forms.ButtonState.Inactive;
                if (FlatStyle == FlatStyle.Flat) {
                    inactive |= System.Windows.Forms.ButtonState.Flat;
                }
                ControlPaint.DrawComboButton(e.Graphics, ButtonRectangle, inactive);
            }

            // The frame is drawn last, over the whole client area, so it lies on top of the
            // background and text edges.
            if (FlatStyle == FlatStyle.Flat) {
                ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Flat);
            } else {
                ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle.Sunken);
            }
        }

        /// <summary>
        /// Runs before OnPaint in the custom path and chooses DisabledBackColor whenever the
        /// control is disabled.
        /// </summary>
        protected override void OnPaintBackground(PaintEventArgs pevent) {
            if (_compatible) {
                base.OnPaintBackground(pevent);
                return;
            }
            Color bgColor = (Enabled ? BackColor : DisabledBackColor);
            pevent.Graphics.FillRectangle(new SolidBrush(bgColor), ClientRectangle);
        }

        #endregion
    }
}
