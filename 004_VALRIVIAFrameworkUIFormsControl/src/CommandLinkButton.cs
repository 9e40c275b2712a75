/*
 * Owner-drawn button that shows a header line, a smaller word-wrapped description beneath it and
 * an optional image on the left, and acts as a dialog button through IButtonControl. Mouse, focus
 * and enabled events update a ControlState field and invalidate, and OnPaint then picks a drawing
 * routine for that state. Each routine draws its own frame, sets a pixel offset (1 when pushed, 0
 * otherwise) and calls DrawForeground. DrawForeground lays out the image and text and wraps the
 * description to the remaining width. The Image setter keeps a grayscale copy for disabled
 * drawing, and the Font setter keeps the description font 3 units smaller than the header font.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using VALRIVIA.Framework.UI.Forms.Control;

namespace VALRIVIA.Framework.UI.Forms.Control {
    public class CommandLinkButton : System.Windows.Forms.Control, IButtonControl
   {
        private string _headerText;
        private string _descriptionText;
        private Bitmap _image;
        private Bitmap _grayImage;
        private VerticalAlign _imageVerticalAlign = VerticalAlign.Top;
        private VerticalAlign _textVerticalAlign = VerticalAlign.Middle;
        /// <summary>
        /// Derived from Font; created by the Font setter or lazily by DrawForeground, and disposed
        /// when replaced.
        /// </summary>
        private Font _descriptionFont;
        private DialogResult _dialogResult;

        /// <summary>
        /// Current visual state, written by the mouse and enabled handlers and read only by
        /// OnPaint.
        /// </summary>
        private ControlState _state;
        /// <summary>
        /// Pixel shift for text and image; each state routine sets it right before DrawForeground,
        /// which also subtracts it from the wrap width.
        /// </summary>
        private int _offset;

        #region プロパティ

        [System.ComponentModel.Category("フレームワーク拡張")]
        [System.ComponentModel.Browsable(false)]
        protected override CreateParams CreateParams {
            get {
                return base.CreateParams;
            }
        }

        // Properties
        public string HeaderText {
            get {
                return _headerText;
            }
            set {
                _headerText = value;
                Invalidate();
            }
        }

        public string DescriptionText {
            get {
                return _descriptionText;
            }
            set {
                _descriptionText = value;
                Invalidate();
            }
        }

        public Bitmap Image {
            get {
                return _image;
            }
            // A new image disposes the previous image and its grayscale copy, so the control owns
            // any bitmap assigned here; the grayscale copy is rebuilt at once, or cleared when
            // null is assigned.
            set {
                if (_image != null) {
                    _image.Dispose();
                }
                if (_grayImage != null) {
                    _grayImage.Dispose();
                }
                _image = ((Bitmap)(value));
                if (Image != null) {
                    _grayImage = GetGrayscale(_image);
                }
                else {
                    _grayImage = null;
                }
                Invalidate();
            }
        }

        public VerticalAlign ImageVerticalAlign {
            get {
                return _imageVerticalAlign;
            }
            set {
                _imageVerticalAlign = value;
                Invalidate();
            }
        }

        public VerticalAlign TextVerticalAlign {
            get {
                return _textVerticalAlign;
            }
            set {
                _textVerticalAlign = value;
                Invalidate();
            }
        }

        public override Font Font {
            get {
                return base.Font;
            }
            // The description font is rebuilt from the new family at 3 less, e.g. a size of 12
            // gives 9; a size of 3 or less gives a non-positive size, which the Font constructor
            // rejects with an exception.
            set {
                base.Font = value;
                if (_descriptionFont != null) {
                    _descriptionFont.Dispose();
                }
                _descriptionFont = new Font(Font.FontFamily, (Font.Size - 3));
            }
        }

        public DialogResult DialogResult {
            get {
                return _dialogResult;
            }
            set {
                _dialogResult = value;
            }
        }

        #endregion プロパティ

        // Constructor     
        public CommandLinkButton() {
            // Double buffering with all painting in WM_PAINT avoids flicker, ResizeRedraw repaints
            // the whole face on resize so wrapping and centring are recomputed, and Selectable
            // lets the button take focus for the Enter key handling.
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.DoubleBuffer, true);
            SetStyle(ControlStyles.ResizeRedraw, true);
            SetStyle(ControlStyles.Selectable, true);
            SetStyle(ControlStyles.SupportsTransparentBackColor, true);
            SetStyle(ControlStyles.UserPaint, true);
        }

        // Methods
        protected override void OnPaint(PaintEventArgs e) {
            // The focus ring is drawn only in the Normal state and before the foreground; Hover
            // and Pushed draw their own frames instead. Disabled reuses the normal drawing, and
            // DrawForeground switches to gray text and the grayscale image.
            if ((Focused && (_state == ControlState.Normal))) {
                DrawHighlight(e.Graphics);
            }
            switch (_state) {
                case ControlState.Normal:
                    DrawNormalState(e.Graphics);
                    break;

                case ControlState.Hover:
                    DrawHoverState(e.Graphics);
                    break;

                case ControlState.Pushed:
                    DrawPushedState(e.Graphics);
                    break;

                case ControlState.Disabled:
                    DrawNormalState(e.Graphics);
                    break;
            }
        }

        protected override void OnClick(EventArgs e) {
            // As a standard button, the click hands a dialog result other than None to the form,
            // which closes a modal dialog.
            Form form = FindForm();
            if (form != null && DialogResult != DialogResult.None) {
                form.DialogResult = DialogResult;
            }
            base.OnClick(e);
        }

        protected override void OnKeyPress(KeyPressEventArgs e) {
            // Keys.Return converts to the carriage-return character, so pressing Enter while
            // focused clicks the button.
            if ((e.KeyChar == Convert.ToChar(Keys.Return))) {
                PerformClick();
            }
            base.OnKeyPress(e);
        }

        protected override void OnGotFocus(EventArgs e) {
            Invalidate();
            base.OnGotFocus(e);
        }

        protected override void OnLostFocus(EventArgs e) {
            Invalidate();
            base.OnLostFocus(e);
        }

        /// <summary>
        /// The mouse handlers change state only while enabled but always invalidate, so a disabled
        /// button keeps its Disabled state.
        /// </summary>
        protected override void OnMouseEnter(EventArgs e) {
            if (Enabled) {
                _state = ControlState.Hover;
            }
            Invalidate();
            base.OnMouseEnter(e);
        }

        protected override void OnMouseLeave(EventArgs e) {
            if (Enabled) {
                _state = ControlState.Normal;
            }
            Invalidate();
            base.OnMouseLeave(e);
        }

        protected override void OnMouseDown(MouseEventArgs e) {
            if (Enabled) {
                _state = ControlState.Pushed;
            }
            Invalidate();
            base.OnMouseDown(e);
        }

        /// <summary>
        /// On release the state returns to Hover if the cursor is still over the client area,
        /// compared in screen coordinates, and to Normal if it was dragged off.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e) {
            if (Enabled) {
                if (RectangleToScreen(ClientRectangle).Contains(Cursor.Position)) {
                    _state = ControlState.Hover;
                }
                else {
                    _state = ControlState.Normal;
                }
            }
            Invalidate();
            base.OnMouseUp(e);
        }

        /// <summary>
        /// Enabling always resets to Normal even when the cursor is over the button; disabling
        /// forces Disabled, which the mouse handlers then leave alone.
        /// </summary>
        protected override void OnEnabledChanged(EventArgs e) {
            if (Enabled) {
                _state = ControlState.Normal;
            }
            else {
                _state = ControlState.Disabled;
            }
            Invalidate();
            base.OnEnabledChanged(e);
        }

        /// <summary>
        /// The default-button flag is neither stored nor drawn; the call only repaints.
        /// </summary>
        public void NotifyDefault(bool value) {
            Invalidate();
        }

        /// <summary>
        /// CanSelect is false for a disabled or hidden control, so a programmatic click then does
        /// nothing.
        /// </summary>
        public void PerformClick() {
            if (CanSelect) {
                OnClick(EventArgs.Empty);
            }
        }

        #region プライベート メソッド
        /// <summary>
        /// フォーカスされたときのボタンの表示状態
        /// </summary>
        /// <param name="g"></param>
        private void DrawHighlight(Graphics g) {
            // The ring path is 3 pixels smaller than the control and moved by (1, 1) so it sits
            // just inside the edges; for a 200 by 60 button it spans (1, 1) to (198, 58).
            using (GraphicsPath path = GetRoundPath(Width - 3, Height - 3, 3)) {
                using (Matrix matrix = new Matrix()) {
                    matrix.Translate(1, 1);
                    path.Transform(matrix);
                }

                using (Pen pen = new Pen(Color.FromArgb(192, 233, 243))) {
                    g.SmoothingMode = SmoothingMode.AntiAlias;
                    g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                    g.DrawPath(pen, path);
                }
            }
        }

        /// <summary>
        /// Hoverしたときのボタンの表示状態
        /// </summary>
        /// <param name="g"></param>
        private void DrawHoverState(Graphics g) {
            // The inner outline, shifted by (1, 1), gives a near-white highlight; the outer one is
            // one pixel smaller than the control so the pen stays inside it, and gives the gray
            // border.
            using (GraphicsPath innerPath = GetRoundPath(Width - 3, Height - 3, 2)) {
                using (GraphicsPath outerPath = GetRoundPath(Width - 1, Height - 1, 3)) {
                    using (Matrix matrix = new Matrix()) {
                        matrix.Translate(1, 1);
                        innerPath.Transform(matrix);
                    }

                    // The gradient covers the top three quarters less 2 pixels, fading from white
                    // to transparent; for a height of 60 that is 45 − 2 = 43 rows starting at Y 1.
                    Rectangle rectangle = new Rectangle(1, 1, Width - 2, Convert.ToInt32(Height * 0.75F) - 2);
                    using (LinearGradientBrush brush = new LinearGradientBrush(new Point(0, 0), new Point(0, rectangle.Height), Color.White, Color.Transparent)) {
                        brush.WrapMode = WrapMode.TileFlipX;
                        g.SmoothingMode = SmoothingMode.AntiAlias;
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                        g.FillRectangle(brush, rectangle);
                    }

                    using (Pen pen = new Pen(Color.FromArgb(245, 255, 255, 255))) {
                        g.DrawPath(pen, innerPath);
                    }

                    using (Pen pen = new Pen(Color.FromArgb(189, 189, 189))) {
                        g.DrawPath(pen, outerPath);
                    }

                    _offset = 0;
                    DrawForeground(g);
                }
            }
        }

        /// <summary>
        /// Pushしたときの表示状態
        /// </summary>
        /// <param name="g"></param>
        private void DrawPushedState(Graphics g) {
            using (GraphicsPath innerPath = GetRoundPath(Width - 3, Height - 3, 2)) {
                using (GraphicsPath outerPath = GetRoundPath(Width - 1, Height - 1, 3)) {
                    using (Matrix matrix = new Matrix()) {
                        matrix.Translate(1, 1);
                        innerPath.Transform(matrix);
                    }

                    // Pushed fills a flat light gray over the inside instead of a gradient, then
                    // draws the same two outlines in darker tones.
                    Rectangle rectangle = new Rectangle(1, 1, Width - 3, Height - 3);
                    using (SolidBrush brush = new SolidBrush(Color.FromArgb(234, 234, 234))) {
                        g.SmoothingMode = SmoothingMode.AntiAlias;
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                        g.FillRectangle(brush, rectangle);
                    }

                    using (Pen pen = new Pen(Color.FromArgb(227, 227, 227))) {
                        g.DrawPath(pen, innerPath);
                    }

                    using (Pen pen = new Pen(Color.FromArgb(167, 167, 167))) {
                        g.DrawPath(pen, outerPath);
                    }

                    // Offset 1 moves text and image one pixel right and down, giving a pressed
                    // look.
                    _offset = 1;
                    DrawForeground(g);
                }
            }
        }

        /// <summary>
        /// 通常時の表示状態
        /// </summary>
        /// <param name="g"></param>
        private void DrawNormalState(Graphics g) {
            // The normal state draws no frame or fill; only the foreground is drawn over the
            // control's background.
            _offset = 0;
            DrawForeground(g);
        }

        /// <summary>
        /// フォアグラウンドの描画処理(バックグラウンドは別メソッド)
        /// </summary>
        /// <param name="g"></param>
        private void DrawForeground(Graphics g) {
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit;
            g.PixelOffsetMode = PixelOffsetMode.HighQuality;

            // 初期値
            int imageLeft = 9;          // イメージ左端からの位置
            int imageTop = 0;
            int textLeft = 20; // テキスト左端からの位置

            // イメージが設定されていればテキストをイメージの右側に配置
            if (_image != null) {
                // Text starts 5 pixels right of the image: a 32 pixel wide image gives textLeft 9
                // + 32 + 5 = 46, while with no image it stays 20.
                textLeft = imageLeft + _image.Width + 5;
            }

            // Fallback for when the Font setter never ran, such as a font inherited from the
            // parent.
            if (_descriptionFont == null) {
                _descriptionFont = new Font(Font.FontFamily, Font.Size - 3);
            }

            // ここでテキストを折り返し
            string inputText = WordWrap(_descriptionText, _descriptionFont, Width - (textLeft + _offset) - 5);

            // Wrap width example: a 200 pixel button with textLeft 46 leaves 200 − 46 − 5 = 149
            // pixels, one less when pushed. The layout rectangle is as wide as the wider of header
            // and wrapped description, and as tall as both together less 4.
            SizeF headerSize = g.MeasureString(_headerText, Font);
            SizeF descriptionSize = g.MeasureString(inputText, _descriptionFont);
            Rectangle rectangle = new Rectangle(0, 0, Convert.ToInt32(Math.Max(headerSize.Width, descriptionSize.Width)), (Convert.ToInt32(headerSize.Height + descriptionSize.Height) - 4));

            // テキストは常に水平方向の左端から
            rectangle.X = textLeft;
            // Top leaves a 4 pixel margin and Bottom none; Middle uses integer halves, so a 60
            // pixel control and a 37 pixel block give 30 − 18 = 12.
            switch (_textVerticalAlign) {
                case VerticalAlign.Top:
                    rectangle.Y = 4;
                    break;

                case VerticalAlign.Middle:
                    rectangle.Y = (Convert.ToInt32((Height / 2)) - Convert.ToInt32((rectangle.Height / 2)));
                    break;
                case VerticalAlign.Bottom:
                    rectangle.Y = (Height - rectangle.Height);
                    break;
            }

            if (_image != null) {
                // The image is aligned independently of the text with the same Top, Middle and
                // Bottom rules, using its own height.
                switch (_imageVerticalAlign) {
                    case VerticalAlign.Top:
                        imageTop = 4;
                        break;

                    case VerticalAlign.Middle:
                        imageTop = (Convert.ToInt32((Height / 2)) - Convert.ToInt32((_image.Height / 2)));
                        break;
                    case VerticalAlign.Bottom:
                        imageTop = (Height - _image.Height);
                        break;
                }
            }

            // Disabled text uses the system gray regardless of ForeColor.
            Color c = ForeColor;
            if (!(Enabled)) {
                c = SystemColors.GrayText;
            }
            using (SolidBrush brush = new SolidBrush(c)) {

                // ここでテキストの描画！！！
                g.DrawString(_headerText, Font, brush, (rectangle.Left + _offset), (rectangle.Top + _offset));
                // The description is bottom-aligned in the layout rectangle and 1 pixel further
                // right, which puts it 4 pixels higher than directly below the measured header.
                g.DrawString(inputText, _descriptionFont, brush, ((rectangle.Left + 1) + _offset), ((rectangle.Bottom - descriptionSize.Height) + _offset));

                if (_image != null) {
                    // 有効時はそのまま描画
                    if (Enabled) {
                        g.DrawImage(_image, new Rectangle((imageLeft + _offset), (imageTop + _offset), _image.Width, _image.Height));
                    }
                    // 無効時はグレースケールで描画
                    else {
                        // Rebuilds the grayscale copy if it is missing; the Image setter normally
                        // has it ready already.
                        if (_grayImage == null) {
                            _grayImage = GetGrayscale(_image);
                        }
                        g.DrawImage(_grayImage, new Rectangle((imageLeft + _offset), (imageTop + _offset), _image.Width, _image.Height));
                    }
                }
            }
        }

        /// <summary>
        /// パスの作成
        /// </summary>
        /// <param name="width"></param>
        /// <param name="height"></param>
        /// <param name="radius"></param>
        /// <returns></returns>
        private GraphicsPath GetRoundPath(int width, int height, int radius) {
            // Builds a closed rounded rectangle at the origin from four quarter arcs of diameter 2
            // × radius, clockwise from the top-left corner; the arc joins and CloseFigure supply
            // the straight edges. Callers translate the path where needed and dispose it. For
            // width 10 and radius 3 the right-hand arcs start at X 4.
            RectangleF baseRect = new RectangleF(0f, 0f, ((float)(width)), ((float)(height)));
            float diameter = (radius * 2f);
            SizeF sizeF = new SizeF(diameter, diameter);
            RectangleF arc = new RectangleF(baseRect.Location, sizeF);
            GraphicsPath path = new GraphicsPath();
            // 左上
            path.AddArc(arc, 180F, 90f);
            // 右上
            arc.X = (baseRect.Right - diameter);
            path.AddArc(arc, 270F, 90f);
            // 右下
            arc.Y = (baseRect.Bottom - diameter);
            path.AddArc(arc, 0F, 90f);
            // 左下
            arc.X = baseRect.Left;
            path.AddArc(arc, 90F, 90f);
            path.CloseFigure();
            return path;
        }

        /// <summary>
        ///ビットマップをグレースケールにして返す
        /// </summary>
        /// <param name="original"></param>
        /// <returns></returns>
        private Bitmap GetGrayscale(Image original) {
            // The returned bitmap is new and belongs to the caller; here it ends up in the
            // grayscale field, which the Image setter disposes.
            Bitmap bitmap = new Bitmap(original.Width, original.Height);
            using (Graphics graphics = Graphics.FromImage(bitmap)) {

                // グレースケール化のためのカラーマトリクスを作成
                ColorMatrix colorMatrix = new ColorMatrix(new float[][] { 
					                        new float[]{ 0.30F, 0.30F, 0.30F, 0F, 0F },
					                        new float[]{ 0.59F, 0.59F, 0.59F, 0F, 0F },
					                        new float[]{ 0.11F, 0.11F, 0.11F, 0F, 0F },
					                        new float[]{ 0F, 0F, 0F, 1F, 0F },
					                        new float[]{ 0F, 0F, 0F, 0F, 1F }});

                // Each output red, green and blue channel becomes 0.30 × R + 0.59 × G + 0.11 × B
                // of the source, so the three are equal. The weights sum to 1.0, so white stays
                // white, and alpha passes through unchanged.
                ImageAttributes imageAttributes = new ImageAttributes();
                imageAttributes.SetColorMatrix(colorMatrix);

                // イメージをグレースケール化しながら描画
                graphics.DrawImage(original, new Rectangle(0, 0, original.Width, original.Height), 0, 0, original.Width, original.Height, GraphicsUnit.Pixel, imageAttributes);
            }
            return bitmap;
        }

        /// <summary>
        /// Greedy wrap on single spaces: each word joins the current line if the accumulated text,
        /// measured by TextRenderer at the width of its widest line, stays within targetWidth;
        /// otherwise a newline goes before it. Null or empty input gives an empty string, a word
        /// wider than the limit is kept whole, and doubled spaces produce empty words.
        /// </summary>
        private string WordWrap(string originalString, Font font, int targetWidth) {
            string result = string.Empty;
            if (!string.IsNullOrEmpty(originalString)) {
                string[] words = originalString.Split(' ');

                // スペースで区切られた単語を順に、処理済みの文字列と結合したテキストが
                // targetWidthを超えていなければスペースで連結する
                // 超えるのであれば改行を挟んで連結する
                result = words[0];
                // Example: with a width that fits "Open the" but not "Open the file", the input
                // "Open the file" becomes "Open the", a newline, then "file".
                for (int i = 1; i <= (words.Length - 1); i++) {
                    if (TextRenderer.MeasureText(result + " " + words[i], font).Width <= targetWidth) {
                        result = result + " " + words[i];
                    }
                    else {
                        result = result + Environment.NewLine + words[i];
                    }
                }
            }
            return result;
        }
        #endregion プライベート メソッド
   }
}
