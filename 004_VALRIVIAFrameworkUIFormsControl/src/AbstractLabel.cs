/*
 * Extends the standard label with a second way of painting. While Compatible is true, painting and
 * background drawing go to the base Label unchanged. When it is false, OnPaint and
 * OnPaintBackground draw the image, text and background themselves. In that path FitBlackBox,
 * NoClip, NoWrap and Trimming become StringFormat settings, and the disabled colors replace
 * ForeColor and BackColor while the control is disabled. Each concrete subclass supplies its
 * formatter through CreateFormatter; the constructor stores it, and derived classes reach it
 * through the protected Formatter property.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.UI.Forms.Layout;


namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// [説明]
    /// System.Windows.Forms.Label の機能拡張
    /// </summary>
    [Serializable]
    [ToolboxBitmap(typeof(System.Windows.Forms.Label))]
    public abstract class AbstractLabel : System.Windows.Forms.Label, IControl
    {
        #region プライベートフィールド

        /// <summary>
        /// Set once from CreateFormatter during construction; subclasses read it and may replace it
        /// through Formatter.
        /// </summary>
        private IFormatter _formatter;
        /// <summary>
        /// Defaults to true, so a new label paints exactly like System.Windows.Forms.Label until
        /// this is cleared.
        /// </summary>
        private bool _compatible = true;
        private Color _disabledBackColor = SystemColors.Control;
        private Color _disabledForeColor = SystemColors.ControlText;
        private bool _fitBlackBox;
        private bool _noClip;
        /// <summary>
        /// Starts true, so the custom path draws text on one line unless wrapping is turned back
        /// on.
        /// </summary>
        private bool _noWrap = true;
        private StringTrimming _trimming;

        #endregion プライベートフィールド

        protected AbstractLabel()
        {
            // CreateFormatter is dispatched to the subclass override from the base constructor,
            // before any derived constructor body runs. An override must not depend on fields that
            // the derived constructor sets.
            _formatter = this.CreateFormatter();
        }

        protected abstract IFormatter CreateFormatter();

        #region プロパティ

		/// <summary>
		/// 標準コントロールと同様の動作をするかどうかを示す値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("標準コントロールと同様の動作をするかどうかを示す値を取得または設定します。"),
        DefaultValue(true)
        ]
        public bool Compatible
        {
            get { return _compatible; }
            set
            {
                _compatible = value;
                // Refresh repaints at once, so switching between the standard and the custom
                // drawing path shows immediately.
                this.Refresh();
            }
        }

		/// <summary>
		/// コントロールが無効の場合の背景色を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("コントロールが無効の場合の背景色を取得または設定します。"),
        DefaultValue(typeof(Color), "Control")
        ]
        public virtual Color DisabledBackColor
        {
            get { return _disabledBackColor; }
            set { _disabledBackColor = value; }
        }

		/// <summary>
		/// コントロールが無効の場合の文字色を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("コントロールが無効の場合の文字色を取得または設定します。"),
        DefaultValue(typeof(Color), "ControlText")
        ]
        public virtual Color DisabledForeColor
        {
            get { return _disabledForeColor; }
            set { _disabledForeColor = value; }
        }

        /// <summary>
        /// Subclasses cast this to their own formatter type. Assigning a formatter of another type
        /// makes those casting properties throw InvalidCastException.
        /// </summary>
        protected IFormatter Formatter 
        {
            get { return _formatter;  }
            set { _formatter = value; }
        }

		/// <summary>
		/// 文字の一部が文字列のレイアウト四角形からはみ出すことを許可するかどうかを示す値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("文字の一部が文字列のレイアウト四角形からはみ出すことを許可するかどうかを示す値を取得または設定します。"),
        DefaultValue(false)
        ]
        public bool FitBlackBox
        {
            get { return _fitBlackBox; }
            set
            {
                _fitBlackBox = value;
                // OnPaint turns this into StringFormatFlags.FitBlackBox, and it has an effect only
                // while Compatible is false.
                this.Refresh();
            }
        }

		/// <summary>
		/// 文字の一部が文字列のレイアウト四角形からはみ出すことを許可するかどうかを示す値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("文字の一部が文字列のレイアウト四角形からはみ出すことを許可するかどうかを示す値を取得または設定します。"),
        DefaultValue(false)
        ]
        public bool NoClip
        {
            get { return _noClip; }
            set
            {
                // OnPaint turns this into StringFormatFlags.NoClip, and it has an effect only
                // while Compatible is false.
                _noClip = value;
                this.Refresh();
            }
        }

		/// <summary>
		/// 四角形内の書式を指定するときに、行のテキストの折り返しを無効にするかどうかを示す値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("四角形内の書式を指定するときに、行のテキストの折り返しを無効にするかどうかを示す値を取得または設定します。"),
        DefaultValue(true)
        ]
        public bool NoWrap
        {
            get { return _noWrap; }
            set
            {
                // OnPaint turns this into StringFormatFlags.NoWrap, and it has an effect only
                // while Compatible is false.
                _noWrap = value;
                this.Refresh();
            }
        }

		/// <summary>
		/// 四角形内の書式を指定するときに、行のテキストの折り返しを無効にするかどうかを示す値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("四角形内の書式を指定するときに、行のテキストの折り返しを無効にするかどうかを示す値を取得または設定します。"),
        DefaultValue(typeof(StringTrimming), "None")
        ]
        public StringTrimming Trimming
        {
            get { return _trimming; }
            set
            {
                // OnPaint copies this to StringFormat.Trimming, and it is unused while Compatible
                // is true.
                _trimming = value;
                this.Refresh();
            }
        }

        #endregion プロパティ


        #region 拡張の為に継承先に追加としてオーバーライドするメソッド

        /// <summary>
        /// [説明]
        /// System.Windows.Forms.Labelをコンパチブルに拡張する
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            // With Compatible set, the base Label paints everything and none of the extension
            // properties apply.
            if (_compatible)
            {
                base.OnPaint(e);
                return;
            }

            // 描画エリアの取得
            Rectangle controlRect = LayoutUtils.DeflateRect(this.ClientRectangle, this.Padding);

            // アニメーションをさせる場合には呼ぶ必要がある
            System.Drawing.ImageAnimator.UpdateFrames();

            // 描画
            System.Drawing.Image im = this.Image;
            if (im != null)
            {
                // RtlTranslateAlignment mirrors ImageAlign when RightToLeft is on, so an image
                // aligned left is drawn at the right in a right-to-left layout.
                DrawImage(e.Graphics, im, controlRect, RtlTranslateAlignment(this.ImageAlign));
            }

            StringFormat stringFormat = new StringFormat();
            // The flags start from MeasureTrailingSpaces alone. The blocks below then set or clear
            // each extension flag, so the result depends only on the current property values.
            stringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces;

            // With UseMnemonic an ampersand marks the next character as an underlined hotkey;
            // otherwise ampersands are drawn literally.
            if (this.UseMnemonic)
            {
                stringFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;
            }
            else
            {
                stringFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.None;
            }

            // Splits the nine-way ContentAlignment into horizontal Alignment and vertical
            // LineAlignment. For example, MiddleRight gives Alignment Far and LineAlignment
            // Center, which is right-aligned and vertically centred.
            switch (this.TextAlign)
            {
                case ContentAlignment.TopLeft:
                    stringFormat.Alignment = StringAlignment.Near;
                    stringFormat.LineAlignment = StringAlignment.Near;
                    break;
                case ContentAlignment.TopCenter:
                    stringFormat.Alignment = StringAlignment.Center;
                    stringFormat.LineAlignment = StringAlignment.Near;
                    break;
                case ContentAlignment.TopRight:
                    stringFormat.Alignment = StringAlignment.Far;
                    stringFormat.LineAlignment = StringAlignment.Near;
                    break;
                case ContentAlignment.MiddleLeft:
                    stringFormat.Alignment = StringAlignment.Near;
                    stringFormat.LineAlignment = StringAlignment.Center;
                    break;
                case ContentAlignment.MiddleCenter:
                    stringFormat.Alignment = StringAlignment.Center;
                    stringFormat.LineAlignment = StringAlignment.Center;
                    break;
                case ContentAlignment.MiddleRight:
                    stringFormat.Alignment = StringAlignment.Far;
                    stringFormat.LineAlignment = StringAlignment.Center;
                    break;
                case ContentAlignment.BottomLeft:
                    stringFormat.Alignment = StringAlignment.Near;
                    stringFormat.LineAlignment = StringAlignment.Far;
                    break;
                case ContentAlignment.BottomCenter:
                    stringFormat.Alignment = StringAlignment.Center;
                    stringFormat.LineAlignment = StringAlignment.Far;
                    break;
                case ContentAlignment.BottomRight:
                    stringFormat.Alignment = StringAlignment.Far;
                    stringFormat.LineAlignment = StringAlignment.Far;
                    break;
            }

            if (_fitBlackBox)
            {
                stringFormat.FormatFlags |= StringFormatFlags.FitBlackBox;
            }
            else
            {
                stringFormat.FormatFlags &= ~StringFormatFlags.FitBlackBox;
            }

            if (_noClip)
            {
                stringFormat.FormatFlags |= StringFormatFlags.NoClip;
            }
            else
            {
                stringFormat.FormatFlags &= ~StringFormatFlags.NoClip;
            }

            if (_noWrap)
            {
                stringFormat.FormatFlags |= StringFormatFlags.NoWrap;
            }
            else
            {
                stringFormat.FormatFlags &= ~StringFormatFlags.NoWrap;
            }

            stringFormat.Trimming = _trimming;

            // Disabled text uses DisabledForeColor, which is ControlText by default.
            Color color = Enabled ? ForeColor : DisabledForeColor;

            // Text is laid out inside controlRect with the format built above, so alignment is
            // measured against that rectangle.
            e.Graphics.DrawString(Text, Font, new SolidBrush(color), controlRect, stringFormat);
        }
        
        protected override void OnPaintBackground(PaintEventArgs pevent)
        {
            // This is the same switch as in OnPaint: the base background drawing is used only
            // while Compatible is true.
            if (_compatible)
            {
               base.OnPaintBackground(pevent);
               return;
            }

            // A disabled control fills the whole client rectangle with DisabledBackColor, which is
            // SystemColors.Control by default.
            Color backColor = Enabled ? BackColor : DisabledBackColor;

            pevent.Graphics.FillRectangle(new SolidBrush(backColor), ClientRectangle);
        }


        #endregion 拡張の為に継承先に追加としてオーバーライドするメソッド
    }
}
