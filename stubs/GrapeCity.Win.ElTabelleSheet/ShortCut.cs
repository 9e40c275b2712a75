// Stand-in for GrapeCity ElTabelleSheet: keyboard short-cuts of a sheet.
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// A key (with modifiers) that runs <see cref="KeyAction"/>s on the sheet. Its
	/// <see cref="ShortCutNotify"/> event is raised before the actions run.
	/// </summary>
	public class ShortCut
	{
		private readonly Keys _keys;
		private readonly KeyAction[] _keyActions;

		/// <summary>Binds <paramref name="keys"/> to one action.</summary>
		public ShortCut(Keys keys, KeyAction keyAction)
			: this(keys, new[] { keyAction })
		{
		}

		/// <summary>Binds <paramref name="keys"/> to actions run in order.</summary>
		public ShortCut(Keys keys, KeyAction[] keyActions)
		{
			_keys = keys;
			_keyActions = keyActions == null ? new KeyAction[0] : (KeyAction[])keyActions.Clone();
		}

		/// <summary>Raised when the key is pressed, before the actions run.</summary>
		public event ShortCutNotifyEventHandler ShortCutNotify;

		/// <summary>Key with modifiers.</summary>
		public Keys Keys
		{
			get { return _keys; }
		}

		/// <summary>Actions of the key.</summary>
		public KeyAction[] KeyActions
		{
			get { return (KeyAction[])_keyActions.Clone(); }
		}

		internal void RaiseShortCutNotify(object sender, Position position)
		{
			ShortCutNotifyEventHandler handler = ShortCutNotify;
			if (handler != null)
				handler(sender, new ShortCutNotifyEventArgs(position, KeyActions));
		}
	}

	/// <summary>
	/// The short-cuts of a sheet; a key added again replaces the earlier binding.
	/// </summary>
	public class ShortCutCollection : Collection<ShortCut>
	{
		/// <summary>Binds <paramref name="keys"/> to <paramref name="keyAction"/>.</summary>
		public void Add(Keys keys, KeyAction keyAction)
		{
			Add(new ShortCut(keys, keyAction));
		}

		protected override void InsertItem(int index, ShortCut item)
		{
			int existing = IndexOf(item.Keys);
			if (existing >= 0)
			{
				SetItem(existing, item);
				return;
			}
			base.InsertItem(index, item);
		}

		/// <summary>Short-cut of <paramref name="keys"/>, or <c>null</c>.</summary>
		internal ShortCut Find(Keys keys)
		{
			int index = IndexOf(keys);
			return index < 0 ? null : this[index];
		}

		private int IndexOf(Keys keys)
		{
			for (int i = 0; i < Count; i++)
			{
				if (this[i].Keys == keys)
					return i;
			}
			return -1;
		}
	}
}
