/*
 * One entry of a list control. Text and Enabled are copied to its child control when it is added,
 * Value identifies it for SelectedValue, and Selected marks the chosen entry.
 */
using System;
using System.ComponentModel;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	[TypeConverter(typeof(ListItemConverter))]
	[Serializable]
	public class ListItem
	{
		private string _text;
		private object _value;
		private bool _enabled;
		private bool _selected;

		/// <summary>
		/// The chained constructors default to empty text, a null value, enabled and not selected.
		/// </summary>
		public ListItem() : this(string.Empty)
		{}

		public ListItem(string text) : this(text, null)
		{}

		public ListItem(string text, object value): this(text, value, true)
		{}

		public ListItem(string text, object value, bool enabled)
		{
			_text       = text;
			_value      = value;
			_enabled    = enabled;
			_selected   = false;
		}

		public string Text
		{
			get { return _text; }
			set { _text = value; }
		}

		public object Value
		{
			get { return _value; }
			set { _value = value; }
		}

		public bool Enabled
		{
			get { return _enabled; }
			set { _enabled = value; }
		}

		public bool Selected
		{
			get { return _selected; }
			set { _selected = value; }
		}
	}
}
