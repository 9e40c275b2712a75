/*
 * Button that paints itself entirely from one of five images, chosen by its current state and
 * stretched over the client area. Mouse, keyboard, focus and enabled handlers each call the base
 * handler, then set the state field and invalidate. OnPaint draws only the image and does not call
 * the base painting, so no text or border from the base button appears. When the image for the
 * current state is null, nothing is drawn over the background. The image setters do not
 * invalidate, so a new image shows on the next repaint.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace VALRIVIA.Framework.UI.Forms.Control {
    /// <summary>
    /// 状態ごとに設定されたイメージを描画するボタンです。
    /// </summary>
    public class GraphicalButton : VALRIVIA.Framework.UI.Forms.Control.BasicButton {
        /// <summary>
        /// Selects which image DrawBackground uses; changed only by the event handlers below.
        /// </summary>
        private VALRIVIA.Framework.UI.Forms.Control.ButtonState _buttonState;
        private System.Drawing.Image _normalImage;
        private System.Drawing.Image _enteredImage;
        private System.Drawing.Image _downedImage;
        private System.Drawing.Image _focusedImage;
        private System.Drawing.Image _disabledImage;

        [System.ComponentModel.Category("フレームワーク拡張")]
        [System.ComponentModel.Description("通常時に表示されるのイメージを取得または設定します。")]
        public System.Drawing.Image NormalImage {
            get {
                return _normalImage;
            }
            set {
                _normalImage = value;
            }
        }

        [System.ComponentModel.Category("フレームワーク拡張")]
        [System.ComponentModel.Description("ボタンの上に配置されたときに表示されるイメージを取得または設定します。")]
        public System.Drawing.Image EnteredImage {
            get {
                return _enteredImage;
            }
            set {
                _enteredImage = value;
            }
        }

        [System.ComponentModel.Category("フレームワーク拡張")]
        [System.ComponentModel.Description("マウスクリックされたときに表示されるイメージを取得または設定します。")]
        public System.Drawing.Image DownedImage {
            get {
                return _downedImage;
            }
            set {
                _downedImage = value;
            }
        }

        [System.ComponentModel.Category("フレームワーク拡張")]
        [System.ComponentModel.Description("ボタンにフォーカスが設定されたときに表示されるイメージを取得または設定します。")]
        public System.Drawing.Image FocusedImage {
            get {
                return _focusedImage;
            }
            set {
                _focusedImage = value;
            }
        }

        [System.ComponentModel.Category("フレームワーク拡張")]
        [System.ComponentModel.Description("Enable = False時に表示されるイメージを取得または設定します。")]
        public System.Drawing.Image DisabledImage {
            get {
                return _disabledImage;
            }
            set {
                _disabledImage = value;
            }
        }

        public GraphicalButton()
            : base() {
            // Opaque is turned off so the background is still painted before OnPaint, letting
            // transparent parts of the images show it.
            this.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.SetStyle(ControlStyles.Opaque, false);
        }

        /// <summary>
        /// Each state maps to exactly one image with no fallback: an unset FocusedImage, for
        /// example, leaves the focused button blank rather than showing NormalImage. The image is
        /// scaled to the whole client rectangle regardless of its own size.
        /// </summary>
        private void DrawBackground(Graphics g) {
            Rectangle r = this.ClientRectangle;
            System.Drawing.Image img = null;

            switch (_buttonState) {
                case ButtonState.Normal:
                    img = _normalImage;
                    break;
                case ButtonState.Enter:
                    img = _enteredImage;
                    break;
                case ButtonState.Down:
                    img = _downedImage;
                    break;
                case ButtonState.Focus:
                    img = _focusedImage;
                    break;
                case ButtonState.Disable:
                    img = _disabledImage;
                    break;
            }
            if (img != null) {
                g.DrawImage(img, r);
            }
        }

        protected override void OnPaint(PaintEventArgs pevent) {
            DrawBackground(pevent.Graphics);
        }

        /// <summary>
        /// Disabling selects the Disable image; re-enabling returns to Normal even if the mouse is
        /// over the button or it has focus.
        /// </summary>
        protected override void OnEnabledChanged(EventArgs e) {
            base.OnEnabledChanged(e);

            if (!this.Enabled) {
                _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Disable;
            } else {
                _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Normal;
            }

            this.Invalidate();
        }

        /// <summary>
        /// The Enter state is taken only when enabled, so a disabled button keeps its Disable
        /// image.
        /// </summary>
        protected override void OnMouseEnter(EventArgs e) {
            base.OnMouseEnter(e);
            if (this.Enabled) {
                _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Enter;
                this.Invalidate();
            }
        }

        /// <summary>
        /// Leaving returns to the focus image when the button still has focus, otherwise to Normal.
        /// </summary>
        protected override void OnMouseLeave(EventArgs e) {
            base.OnMouseLeave(e);
            if (this.Enabled) {
                if (this.Focused) {
                    _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Focus;
                } else {
                    _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Normal;
                }
                this.Invalidate();
            }
        }

        /// <summary>
        /// After release the state is Focus or Normal, not Enter, even if the cursor stays over the
        /// button; the Enter image returns on the next mouse entry.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs mevent) {
            base.OnMouseUp(mevent);
            if (this.Enabled) {
                if (this.Focused) {
                    _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Focus;
                } else {
                    _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Normal;
                }
                this.Invalidate();
            }
        }

        /// <summary>
        /// Any mouse press shows the Down image; OnMouseUp or OnMouseLeave chooses the next image.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs mevent) {
            base.OnMouseDown(mevent);
            _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Down;
            this.Invalidate();
        }

        protected override void OnKeyUp(KeyEventArgs kevent) {
            base.OnKeyUp(kevent);
            if (this.Focused) {
                _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Focus;
            } else {
                _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Normal;
            }
            this.Invalidate();
        }

        /// <summary>
        /// Any key press, not only Space or Enter, shows the Down image; the matching release in
        /// OnKeyUp returns to Focus or Normal.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs kevent) {
            base.OnKeyDown(kevent);
            _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Down;
            this.Invalidate();
        }

        /// <summary>
        /// Gaining focus shows the Focus image even when the mouse is over the button.
        /// </summary>
        protected override void OnGotFocus(EventArgs e) {
            base.OnGotFocus(e);
            _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Focus;
            this.Invalidate();
        }

        protected override void OnLostFocus(EventArgs e) {
            base.OnLostFocus(e);

            // MousePosition is in screen coordinates, so it is converted to client coordinates
            // before the test that chooses between the Enter image and Normal.
            Rectangle r = this.ClientRectangle;

            Point p = this.PointToClient(System.Windows.Forms.Control.MousePosition);

            if (r.Contains(p)) {
                _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Enter;
            } else {
                _buttonState = VALRIVIA.Framework.UI.Forms.Control.ButtonState.Normal;
            }
            this.Invalidate();
        }
    }
}
