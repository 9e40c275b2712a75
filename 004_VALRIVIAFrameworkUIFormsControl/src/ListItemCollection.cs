/*
 * IList of ListItem that keeps an ArrayList and its owner's child controls in step, with item i
 * matched to Controls[i]. Each change to the list makes the matching change to the owner's
 * Controls: children are created through AddControl and moved or removed by index. After a child
 * is moved, RelocateControls restacks the layout. Read-only members forward to the ArrayList.
 */
using System.Collections;
using System.ComponentModel;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	[Editor(typeof(ListItemCollectionEditor), typeof(System.Drawing.Design.UITypeEditor))]
	public class ListItemCollection : IList
	{
		private AbstractListControl _owner;

		private ArrayList _list;

		public ListItemCollection(AbstractListControl owner)
		{
			_owner = owner;
			_list = new ArrayList();
		}

		public int Count
		{
			get { return _list.Count; }
		}

		public bool IsFixedSize
		{
			get { return _list.IsFixedSize; }
		}

		public bool IsReadOnly
		{
			get { return _list.IsReadOnly; }
		}

		public bool IsSynchronized
		{
			get { return _list.IsSynchronized; }
		}

		public object this[int index]
		{
			get { return _list[index]; }
			set
			{
				// With three items, setting index 1 removes child 1 and appends a new child last.
				// It then moves that child back to position 1, restacks and swaps the list entry.
				ListItem item = (ListItem)value;
				_owner.Controls.RemoveAt(index);
				_owner.AddControl(item);
				_owner.Controls.SetChildIndex(_owner.Controls[_owner.Controls.Count - 1], index);
				// SetChildIndex raises no ControlAdded, so the restack is called explicitly.
				_owner.RelocateControls();
				_list[index] = value;
			}
		}

		public object SyncRoot
		{
			get { return _list.SyncRoot; }
		}

		private int _Add(object value)
		{
			// The cast runs before the list changes, so a value that is not a ListItem throws
			// InvalidCastException without adding anything.
			_owner.AddControl((ListItem)value);

		    // Returns the new index, which equals the child's position because both sequences grew
		    // by one at the end.
		    return _list.Add(value);
		}

	    int IList.Add(object value)
		{
            return _Add(value);
        }

		public void Add(string item)
		{
		    Add(new ListItem(item));
		}

        public void Add(ListItem item)
        {
            _Add(item);
        }

		public void AddRange(ListItem[] items)
		{
			// Each item gets its child control through _Add, so the two lists stay aligned.
			foreach (ListItem item in items)
			{
				_Add(item);
			}
		}

		public void Clear()
		{
			// Controls are cleared along with the items, since each child belongs to one item.
			_owner.Controls.Clear();
			_list.Clear();
		}

		public bool Contains(object value)
		{
			return _list.Contains(value);
		}

		public void CopyTo(System.Array array, int index)
		{
			_list.CopyTo(array, index);
		}

		public ListItem FindByText(string text)
		{
			return null;
		}

		public ListItem FindByValue(object value)
		{
			return null;
		}

		public IEnumerator GetEnumerator()
		{
			return _list.GetEnumerator();
		}

		private int _IndexOf(object value)
		{
			return _list.IndexOf(value);
		}

	    int IList.IndexOf(object value)
		{
		    return _IndexOf(value);
		}

		public int IndexOf(ListItem item)
		{
		    return _IndexOf(item);
		}

		private void _Insert(int index, object value)
		{
			_owner.AddControl((ListItem)value);
			// AddControl appends the new child last, and it is then moved to index so that it
			// lines up with the item inserted into the list below.
			_owner.Controls.SetChildIndex(_owner.Controls[_owner.Controls.Count - 1], index);
			_owner.RelocateControls();
		    _list.Insert(index, value);
		}

	    void IList.Insert(int index, object value)
		{
		    _Insert(index, value);
		}

		public void Insert(int index, string item)
		{
            Insert(index, new ListItem(item));
		}

        public void Insert(int index, ListItem item)
	    {
	        _Insert(index, item);
	    }

	    private void _Remove(object value)
		{
			// IndexOf uses reference equality for ListItem, so Remove(string) passes the stored
			// item whose text matches.
			if (_list.IndexOf(value) >= 0)
			{
				int index = _list.IndexOf(value);          
				_owner.Controls.RemoveAt(index);
			}

			_list.Remove(value);
		}

	    void IList.Remove(object value)
		{
		    _Remove(value);
		}

		public void Remove(string item)
		{
			// Removes only the first item whose Text equals the string; when nothing matches,
			// nothing changes.
			foreach (ListItem listItem in _list)
				if (listItem.Text == item) { Remove(listItem); return; }
		}

        public void Remove(ListItem item)
        {
            _Remove(item);
        }

        public void RemoveAt(int index)
		{
			// The child and the item are removed at the same index, so the two sequences stay
			// aligned.
			_owner.Controls.RemoveAt(index);
			_list.RemoveAt(index);
		}
	}
}
