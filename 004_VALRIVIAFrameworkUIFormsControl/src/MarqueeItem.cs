/*
 * Holds the content and style of one marquee entry: text, image, colour, font and horizontal
 * alignment. Marquee reads these values when measuring and drawing, and stores the item's layout
 * in the internal Rectangle. Setting Alignment also updates the StringFormat that places the text,
 * while Marquee uses Alignment directly to place images.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

// ReSharper disable once CheckNamespace

namespace VALRIVIA.Framework.UI.Forms.Control {
    public class MarqueeItem {
        #region Public Variables

        private Color _foreColor;
        private Font _font;
        private HorizontalAlign _alignment;
        private StringFormat _stringFormat;

        public Color ForeColor {
            get { return _foreColor; }
            set { _foreColor = value; }
        }

        public Font Font {
            get { return _font; }
            set { _font = value; }
        }

        public String Text { get; set; }

        public Image Image { get; set; }

        public HorizontalAlign Alignment {
            get { return _alignment; }
            // Left, Center and Right map to Near, Center and Far, aligning text inside the
            // full-width rectangle; any other value leaves the format unchanged.
            set {
                _alignment = value;

                switch (value) {
                    case HorizontalAlign.Left:
                        _stringFormat.Alignment = StringAlignment.Near;
                        break;
                    case HorizontalAlign.Center:
                        _stringFormat.Alignment = StringAlignment.Center;
                        break;
                    case HorizontalAlign.Right:
                        _stringFormat.Alignment = StringAlignment.Far;
                        break;
                }
            }
        }

        /// <summary>
        /// Set by Marquee during layout and scrolling, in the control's client coordinates.
        /// </summary>
        internal RectangleF Rectangle { get; set; }

        internal StringFormat StringFormat {
            get { return _stringFormat; }
        }
        #endregion

        #region Constructor
        public MarqueeItem()
            : this(null, null) {}

        public MarqueeItem(String text)
            : this(text, null) {}

        public MarqueeItem(System.Drawing.Image image)
            : this(null, image) {}

        /// <summary>
        /// Colour and font default to the WinForms control defaults; text and image may both be
        /// null.
        /// </summary>
        public MarqueeItem(String text, System.Drawing.Image image) {
            _foreColor = System.Windows.Forms.Control.DefaultForeColor;
            _font = System.Windows.Forms.Control.DefaultFont;
            Text = text;
            Image = image;
            // Stays empty until Marquee lays the item out.
            Rectangle = new RectangleF(0, 0, 0, 0);
            // Each item gets its own StringFormat, so changing one item's alignment does not
            // affect the others.
            _stringFormat = new StringFormat();
        }
        #endregion
    }
}
