/*
 * Base for list-like user controls that show one child control per ListItem and stack the children
 * vertically. ListItemCollection calls AddControl to create each child and keeps the children in
 * the same order as the items. Each child added or removed raises an event that runs
 * RelocateControls to restack them. A mouse click over a child makes that child's tagged item the
 * only selected one. SelectedItem and SelectedValue read and change selection through the items'
 * Selected flags.
 */
using System.ComponentModel;
using System.Windows.Forms;
using System.ComponentModel.Design.Serialization;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 汎用リストコントロール
	/// </summary>
	[DesignerSerializer(typeof(ListControlSerializer), typeof(CodeDomSerializer))]
	public abstract class AbstractListControl : System.Windows.Forms.UserControl
	{
		private ListItemCollection _items;

		public AbstractListControl ()
		{
		    ControlRemoved  += new ControlEventHandler(RadioButtonList_ControlRemoved);
		    ControlAdded    += new ControlEventHandler(RadioButtonList_ControlAdded);
		    MouseClick      += new MouseEventHandler(AbstractListControl_MouseClick);

			SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint, true);

			_items = new ListItemCollection(this);
		}


		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public virtual ListItemCollection Items
		{
			get { return _items; }
		}

		public virtual ListItem SelectedItem
		{
			get
			{
				// Returns the first item with Selected set, or null when no item is selected.
				foreach(ListItem item in _items)
				{
					if (item.Selected)
					{
						return item;
					}
				}
				return null;
			}
		}

		public virtual object SelectedValue
		{
			get { return SelectedItem.Value; }
			set
			{
				foreach(ListItem item in _items)
				{
					// object.Equals also matches a null value to an item whose Value is null.
					// Without a match, the selection is left as it was.
					if (object.Equals(value, item.Value))
					{
						item.Selected = true;
						return;
					}
				}
				return;
			}
		}

		private void AbstractListControl_MouseClick(object sender, MouseEventArgs e)
		{
			// A click that lands on no child leaves the selection unchanged. Otherwise every item
			// is cleared before the clicked one is marked, which keeps at most one item selected.
			if (GetChildAtPoint(e.Location, GetChildAtPointSkip.None) == null) return;
			foreach(object item in _items)
			{
				((ListItem)item).Selected = false;
			}
			object tag = GetChildAtPoint(e.Location, GetChildAtPointSkip.None).Tag;

			if (tag is ListItem)
			{
				((ListItem)tag).Selected = true;
			}
		}

		private void RadioButtonList_ControlAdded(object sender, ControlEventArgs e)
		{
			RelocateControls();
		}

		private void RadioButtonList_ControlRemoved(object sender, ControlEventArgs e)
		{
			RelocateControls();
		}

		protected internal void RelocateControls()
		{
			for (int i = 0; i <= Controls.Count - 1;i++)
			{
				System.Windows.Forms.Control c   = Controls[i];
				// Each top is the index times the child's own height plus top padding; for
				// example, height 24 and padding 3 put index 2 at 54. This is not a running sum,
				// so rows are even only when all children share one height and padding.
				c.Top       = (c.Padding.Top + c.Size.Height) * i;
			}
		}

		/// <summary>
		/// An implementation must create the child for the item, set its Tag to the item and add it
		/// to Controls, where it lands last. ListItemCollection relies on that last position when
		/// it inserts or replaces items.
		/// </summary>
		internal abstract void AddControl(ListItem item);
	}
}
