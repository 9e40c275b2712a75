/*
 * Shows a vertically scrolling list of text and image items that a timer moves upward one pixel
 * per tick and that the user can drag up or down. RecalculateItems measures each item and stacks
 * their Rectangles; it runs whenever the collection, font, padding or size changes. PositionItems
 * shifts every Rectangle by one pixel and wraps items that leave the visible area to the far end
 * of the stack, then invalidates. OnPaint draws only the items that cross the repainted area. The
 * mouse handlers pause the timer during a drag and restore it on release.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control {

    public class Marquee : System.Windows.Forms.Control {

        private MarqueeItemCollection _items;
        private System.Timers.Timer _timer;
        /// <summary>
        /// Only the very first layout places the first item at the bottom edge; later layouts keep
        /// its current Y so scrolling is not reset.
        /// </summary>
        private Boolean _first = true;
        private Boolean _showBackgroundImage;
        /// <summary>
        /// PositionItems handles only Up and Down; timed scrolling always runs Up because OnMouseUp
        /// resets this.
        /// </summary>
        private ArrowDirection _movingDirection = ArrowDirection.Up;
        private Boolean _isMouseDown;
        /// <summary>
        /// Remembers whether the timer was running when a drag began, so OnMouseUp can restart it.
        /// </summary>
        private Boolean _resumeScroll;
        /// <summary>
        /// Last pointer position seen during a drag, used to tell the drag direction.
        /// </summary>
        private Point _location;

        [Category("フレームワーク拡張")]
        [Description("")]
        public MarqueeItemCollection Items {
            get { return _items; }
            set { _items = value; }
        }

        [Category("フレームワーク拡張")]
        [Description("")]
        [DefaultValue(true)]
        public Boolean ScrollEnabled {
            get { return _timer.Enabled; }
            set { _timer.Enabled = value; }
        }

        [Category("フレームワーク拡張")]
        [Description("")]
        [DefaultValue(25)]
        public Double ScrollInterval {
            get { return _timer.Interval; }
            set { _timer.Interval = value; }
        }

        [Browsable(false)]
        public override string Text {
            get { return base.Text; }
            set { base.Text = value; }
        }

        #region Constructor
        public Marquee() {
            // These three styles together give double-buffered painting done entirely in OnPaint,
            // which avoids flicker while items move every tick.
            SetStyle(ControlStyles.AllPaintingInWmPaint, true);
            SetStyle(ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.UserPaint, true);

            _items = new MarqueeItemCollection();
            // Adding, inserting or removing items re-runs the layout.
            _items.CollectionChanged += Items_OnCollectionChanged;

            // Once the handle exists, Elapsed is marshalled to the UI thread through
            // SynchronizingObject, so PositionItems runs there together with painting and layout.
            _timer = new System.Timers.Timer();
            _timer.SynchronizingObject = this;
            _timer.Elapsed += Timer_Elapsed;
            _timer.Interval = 25;
            _timer.Enabled = true;
        }

        #endregion

        #region EventHandler
        private void Items_OnCollectionChanged(Object sender, EventArgs e) {
            RecalculateItems();
        }

        private void Timer_Elapsed(Object sender, System.Timers.ElapsedEventArgs e) {
            PositionItems();
        }
        #endregion

        #region Method Override
        protected override void OnBackgroundImageChanged(EventArgs e) {
            base.OnBackgroundImageChanged(e);

            // The flag tells OnPaint whether to draw the image or clear the control with
            // BackColor.
            if (BackgroundImage == null) {
                _showBackgroundImage = false;
            } else {
                _showBackgroundImage = true;
            }
        }

        protected override void OnFontChanged(EventArgs e) {
            base.OnFontChanged(e);

            // Rectangles depend on text measurement, so they are recomputed before repainting.
            RecalculateItems();
            Invalidate();
        }

        protected override void OnMouseDown(MouseEventArgs e) {
            base.OnMouseDown(e);

            _isMouseDown = true;
            // The OR keeps a pending resume when the timer was already stopped by an earlier press
            // that was never released.
            _resumeScroll = _resumeScroll || _timer.Enabled;
            _timer.Enabled = false;
            Cursor = Cursors.Hand;
        }

        protected override void OnMouseMove(MouseEventArgs e) {
            base.OnMouseMove(e);

            if (!DesignMode) {
                if (_isMouseDown) {
                    // Direction comes from comparing with the point stored at the previous dragged
                    // move; each move event shifts the items by one pixel.
                    if (_location.Y < e.Y) {
                        _movingDirection = ArrowDirection.Down;
                    } else {
                        _movingDirection = ArrowDirection.Up;
                    }
                    _location = e.Location;
                    PositionItems();
                }
            }
        }

        protected override void OnMouseUp(MouseEventArgs e) {
            base.OnMouseUp(e);

            _isMouseDown = false;
            // Resetting to Up means timed scrolling always runs upward after a drag.
            _movingDirection = ArrowDirection.Up;
            if (_resumeScroll) {
                _timer.Enabled = true;
            }
            _resumeScroll = false;
            Cursor = Cursors.Default;
        }

        protected override void OnPaddingChanged(EventArgs e) {
            base.OnPaddingChanged(e);

            RecalculateItems();
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e) {
            Graphics graphics = e.Graphics;

            if (_showBackgroundImage) {
                graphics.DrawImageUnscaled(BackgroundImage, 0, 0);
            } else {
                graphics.Clear(BackColor);
            }

            // Converted to floats so it can be tested against the items' RectangleF values.
            RectangleF clipRectangle = new RectangleF(e.ClipRectangle.X, e.ClipRectangle.Y, e.ClipRectangle.Width, e.ClipRectangle.Height);

            foreach (MarqueeItem item in _items) {
                // Items outside the repainted area are skipped; text and image share the same
                // rectangle, and the text is drawn first.
                if (clipRectangle.IntersectsWith(item.Rectangle)) {
                    //Draw text
                    if (!String.IsNullOrEmpty(item.Text)) {
                        using (SolidBrush brush = new SolidBrush(item.ForeColor)) {
                            graphics.DrawString(item.Text, item.Font, brush, item.Rectangle, item.StringFormat);
                        }
                    }

                    //Draw image
                    if (item.Image != null) {
                        graphics.DrawImage(item.Image, item.Rectangle);
                    }
                }
            }

            // Draws a solid border in a darker shade of BackColor around the client area.
            ControlPaint.DrawBorder(graphics, ClientRectangle, ControlPaint.Dark(BackColor), ButtonBorderStyle.Solid);
        }

        protected override void OnPaintBackground(PaintEventArgs pevent) {
            //leave blank, so our OnPaint still applies
        }

        protected override void OnResize(EventArgs e) {
            base.OnResize(e);

            RecalculateItems();
            Invalidate();
        }

        protected override void Dispose(Boolean disposing) {
            if (disposing) {
                // Unhooking and disposing the timer stops further ticks from calling PositionItems
                // on a disposed control.
                _timer.Elapsed -= Timer_Elapsed;
                _timer.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Methods
        private void RecalculateItems() {
            // Example: Width 200 with Padding 10 on each side gives 180, which is used for text
            // wrapping and centering.
            Int32 itemsWidth = Width - Padding.Left - Padding.Right;
            SizeF size = new SizeF();

            for (Int32 i = 0; i <= _items.Count - 1; i++) {
                MarqueeItem item = _items[i];
                Single x = Padding.Left, width = itemsWidth;

                //measure text size
                if (!String.IsNullOrEmpty(item.Text)) {
                    using (Graphics graphics = CreateGraphics()) {
                        // Text is measured with wrapping at itemsWidth, so long text grows taller
                        // rather than wider.
                        size = graphics.MeasureString(item.Text, item.Font, itemsWidth, item.StringFormat);
                    }
                }

                //if we have image, calculate size and create combined rectangle
                if (item.Image != null) {
                    // An image overrides the measured text size; the rectangle then takes the
                    // image's width and height.
                    size = item.Image.Size;
                    width = size.Width;

                    switch (item.Alignment) {
                        case HorizontalAlign.Left:
                            x = Padding.Left;
                            break;
                        case HorizontalAlign.Center:
                            // With itemsWidth 180, Padding.Left 10 and a 40-wide image: 90 - 20 +
                            // 10 = 80; Right would give 200 - 40 - 10 = 150.
                            x = itemsWidth / 2f - size.Width / 2 + Padding.Left;
                            break;
                        case HorizontalAlign.Right:
                            x = Width - size.Width - Padding.Right;
                            break;
                    }
                }

                Single y = item.Rectangle.Y;
                Single height = size.Height;

                // The first item anchors the stack; each later item starts at the previous item's
                // bottom, so the whole list moves as one block.
                if (i == 0) {
                    if (_first) {
                        // Starting at Height puts the first item just below the visible area, so
                        // it scrolls in from the bottom.
                        y = Height;
                        _first = false;
                    }
                } else {
                    y = _items[i - 1].Rectangle.Y + _items[i - 1].Rectangle.Height;
                }

                item.Rectangle = new RectangleF(x, y, width, height);
            }
        }

        private void PositionItems() {
            // Items are processed in index order, so in the Up case item i-1 has already moved
            // this tick when item i reads it.
            for (Int32 i = 0; i <= _items.Count - 1; i++) {
                MarqueeItem item = _items[i];

                Single x = item.Rectangle.X;
                Single y = item.Rectangle.Y;

                switch (_movingDirection) {
                    case ArrowDirection.Up:
                        // An item whose bottom has passed the top edge wraps. The first item goes
                        // below the last one: last Y 50, Height 100 and its own height 20 give
                        // 170. Other items go right under their predecessor.
                        if (item.Rectangle.Y + item.Rectangle.Height < 0) {
                            if (i == 0) {
                                y = _items[_items.Count - 1].Rectangle.Y + Height + item.Rectangle.Height;
                            } else {
                                y = _items[i - 1].Rectangle.Y + _items[i - 1].Rectangle.Height;
                            }
                        } else {
                            y -= 1;
                        }
                        break;
                    case ArrowDirection.Down:
                        // This mirrors Up: an item whose top passes the bottom edge wraps above
                        // the item after it, and the last item goes Height plus its own height
                        // above the first.
                        if (item.Rectangle.Y > Height) {
                            if (i == _items.Count - 1) {
                                y = _items[0].Rectangle.Y - Height - item.Rectangle.Height;
                            } else {
                                y = _items[i + 1].Rectangle.Y - item.Rectangle.Height;
                            }
                        } else {
                            y += 1;
                        }
                        break;
                }
                item.Rectangle = new RectangleF(x, y, item.Rectangle.Width, item.Rectangle.Height);
            }

            // One invalidation per pass repaints all the moved items.
            Invalidate();
        }
        #endregion
    }
}
