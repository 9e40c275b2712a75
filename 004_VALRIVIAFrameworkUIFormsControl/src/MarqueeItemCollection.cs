/*
 * Ordered list of marquee items that raises an internal CollectionChanged event after Add,
 * InsertAt and Remove; Marquee handles that event by laying its items out again. The string and
 * image overloads of Add first wrap the value in a new MarqueeItem.
 */
using System;
using System.Collections;

// ReSharper disable once CheckNamespace

namespace VALRIVIA.Framework.UI.Forms.Control {
    public class MarqueeItemCollection : CollectionBase {

        private EventHandler _collectionChanged;

        public MarqueeItem this[Int32 index] {
            // Entries are cast back to MarqueeItem on read.
            get { return (MarqueeItem) InnerList[index]; }
            set { InnerList[index] = value; }
        }

        /// <summary>
        /// Internal, so only code in this assembly can subscribe; the handlers are kept in the
        /// private delegate field.
        /// </summary>
        internal event EventHandler CollectionChanged {
            add { _collectionChanged += value; }
            remove { _collectionChanged -= value; }
        }

        #region Methods
        private void OnCollectionChanged(Object sender, EventArgs e) {
            // The check avoids invoking a null delegate when nothing has subscribed.
            if (_collectionChanged != null) {
                _collectionChanged(sender, e);
            }
        }

        public Int32 Add(MarqueeItem value) {
            Int32 index = InnerList.Add(value);
            OnCollectionChanged(this, new EventArgs());
            return index;
        }

        public Int32 Add(String text) { return Add(new MarqueeItem(text)); }

        public Int32 Add(System.Drawing.Image image) { return Add(new MarqueeItem(image)); }

        public void InsertAt(Int32 index, MarqueeItem value) {
            InnerList.Insert(index, value);
            OnCollectionChanged(this, new EventArgs());
        }

        public void Remove(MarqueeItem value) {
            // Removes the first matching entry; the event is raised even when the item was not in
            // the list.
            InnerList.Remove(value);
            OnCollectionChanged(this, new EventArgs());
        }
        #endregion
    }
}
