// Stand-in for GrapeCity ElTabelleSheet: the list editors (combo box, superior combo, radio group).
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace GrapeCity.Win.ElTabelleSheet.Editors
{
	/// <summary>
	/// Text with a list of suggestions; the value is the string.
	/// </summary>
	public class ComboBoxEditor : GridEditor
	{
		private List<string> _items = new List<string>();
		private int _maxLength;
		private bool _lengthAsByte;

		/// <summary>Texts offered in the list.</summary>
		public List<string> Items
		{
			get { return _items; }
		}

		/// <summary>Largest length of the text (0 for no limit).</summary>
		public int MaxLength
		{
			get { return _maxLength; }
			set { _maxLength = Math.Max(0, value); }
		}

		/// <summary>Whether <see cref="MaxLength"/> counts bytes.</summary>
		public bool LengthAsByte
		{
			get { return _lengthAsByte; }
			set { _lengthAsByte = value; }
		}

		public override object Clone()
		{
			ComboBoxEditor copy = (ComboBoxEditor)base.Clone();
			copy._items = new List<string>(_items);
			return copy;
		}

		internal override object ParseText(string text)
		{
			return string.IsNullOrEmpty(text) ? null : Limit(text, _maxLength, _lengthAsByte);
		}

		internal override Control CreateControl(object value)
		{
			EditComboBox box = new EditComboBox();
			box.DropDownStyle = ComboBoxStyle.DropDown;
			box.Items.AddRange(_items.ToArray());
			if (!_lengthAsByte && _maxLength > 0)
				box.MaxLength = _maxLength;
			box.Text = EditText(value);
			return box;
		}

		internal override bool OpenDropDown(Control control)
		{
			((ComboBox)control).DroppedDown = true;
			return true;
		}

		internal override bool ReadOption(string name, string value)
		{
			switch (name)
			{
				case "MaxLength":
					MaxLength = int.Parse(value, CultureInfo.InvariantCulture);
					return true;
				case "LengthAsByte":
					LengthAsByte = bool.Parse(value);
					return true;
			}
			return false;
		}

		internal override void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
			if (_maxLength != 0)
				Add(options, "MaxLength", _maxLength);
			if (_lengthAsByte)
				Add(options, "LengthAsByte", true);
		}

		internal override bool ReadItem(IDictionary<string, string> item)
		{
			return ReadContent(_items, item);
		}

		internal override IEnumerable<IList<KeyValuePair<string, string>>> WriteItems()
		{
			return WriteContents(_items);
		}
	}

	/// <summary>
	/// A choice from a list of <see cref="ComboItem"/>s. The value is the item's index when
	/// <see cref="ValueAsIndex"/> is set, else the item's <see cref="ComboItem.Value"/>; the text
	/// is the item's <see cref="ComboItem.Content"/>.
	/// </summary>
	public class SuperiorComboEditor : GridEditor
	{
		private ComboItemCollection _items = new ComboItemCollection();
		private bool _valueAsIndex = true;
		private bool _showDropDown = true;
		private int _itemHeight = 16;
		private MaskFormat _format = new MaskFormat();

		/// <summary>Items of the list.</summary>
		public ComboItemCollection Items
		{
			get { return _items; }
		}

		/// <summary>Whether the cell value is the index of the chosen item (else its Value).</summary>
		public bool ValueAsIndex
		{
			get { return _valueAsIndex; }
			set { _valueAsIndex = value; }
		}

		/// <summary>Whether the list may drop down.</summary>
		public bool ShowDropDown
		{
			get { return _showDropDown; }
			set { _showDropDown = value; }
		}

		/// <summary>Height of an item in the list.</summary>
		public int ItemHeight
		{
			get { return _itemHeight; }
			set { _itemHeight = Math.Max(1, value); }
		}

		/// <summary>Pattern of the texts the user may choose (an empty pattern allows all items).</summary>
		public MaskFormat Format
		{
			get { return _format; }
			set { _format = value ?? new MaskFormat(); }
		}

		/// <summary>Index of the first item whose content is exactly <paramref name="text"/>, or -1.</summary>
		public int FindStringExact(string text)
		{
			for (int i = 0; i < _items.Count; i++)
			{
				if (string.Equals(_items[i].Content, text, StringComparison.Ordinal))
					return i;
			}
			return -1;
		}

		public override object Clone()
		{
			SuperiorComboEditor copy = (SuperiorComboEditor)base.Clone();
			copy._items = new ComboItemCollection();
			foreach (ComboItem item in _items)
				copy._items.Add((ComboItem)item.Clone());
			return copy;
		}

		/// <summary>Index of the item that <paramref name="value"/> stands for, or -1.</summary>
		internal int IndexOfValue(object value)
		{
			if (value == null || value is DBNull)
				return -1;
			if (_valueAsIndex)
			{
				int index;
				try
				{
					index = Convert.ToInt32(value, CultureInfo.InvariantCulture);
				}
				catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
				{
					return -1;
				}
				return index >= 0 && index < _items.Count ? index : -1;
			}
			for (int i = 0; i < _items.Count; i++)
			{
				if (SameValue(_items[i].Value, value))
					return i;
			}
			return -1;
		}

		/// <summary>Value of the item at <paramref name="index"/>.</summary>
		private object ValueOf(int index)
		{
			if (index < 0)
				return null;
			return _valueAsIndex ? (object)index : _items[index].Value;
		}

		/// <summary>Equal objects, equal numbers (an enum against its number) or equal texts.</summary>
		private static bool SameValue(object a, object b)
		{
			if (a == null || b == null)
				return a == null && b == null;
			if (a.Equals(b))
				return true;
			if (a is IConvertible && b is IConvertible && !(a is string) && !(b is string))
			{
				try
				{
					return Convert.ToDecimal(a, CultureInfo.InvariantCulture) == Convert.ToDecimal(b, CultureInfo.InvariantCulture);
				}
				catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
				{
				}
			}
			return string.Equals(Convert.ToString(a, CultureInfo.InvariantCulture), Convert.ToString(b, CultureInfo.InvariantCulture), StringComparison.Ordinal);
		}

		internal override string FormatValue(object value, bool active)
		{
			int index = IndexOfValue(value);
			return index < 0 ? string.Empty : _items[index].Content ?? string.Empty;
		}

		internal override object ParseText(string text)
		{
			return ValueOf(FindStringExact(text));
		}

		internal override bool TryParseInput(string text, out object value)
		{
			int index = FindStringExact(text);
			value = ValueOf(index);
			return string.IsNullOrEmpty(text) || (index >= 0 && _format.IsMatch(text));
		}

		internal override Control CreateControl(object value)
		{
			EditComboBox box = new EditComboBox();
			box.DropDownStyle = ComboBoxStyle.DropDownList;
			box.ItemHeight = _itemHeight;
			foreach (ComboItem item in _items)
			{
				if (item.Visible && item.Enabled)
					box.Items.Add(item.Content ?? string.Empty);
			}
			string text = FormatValue(value, true);
			box.SelectedIndex = box.Items.IndexOf(text);
			return box;
		}

		internal override string ControlText(Control control)
		{
			ComboBox box = (ComboBox)control;
			return box.SelectedIndex < 0 ? string.Empty : (string)box.SelectedItem;
		}

		internal override void SetControlText(Control control, string text)
		{
			ComboBox box = (ComboBox)control;
			box.SelectedIndex = box.Items.IndexOf(text);
		}

		internal override bool OpenDropDown(Control control)
		{
			if (!_showDropDown)
				return false;
			((ComboBox)control).DroppedDown = true;
			return true;
		}

		internal override bool ReadOption(string name, string value)
		{
			switch (name)
			{
				case "ValueAsIndex":
					ValueAsIndex = bool.Parse(value);
					return true;
				case "ShowDropDown":
					ShowDropDown = bool.Parse(value);
					return true;
				case "ItemHeight":
					ItemHeight = int.Parse(value, CultureInfo.InvariantCulture);
					return true;
				case "Mask":
					Format = new MaskFormat(value, _format.Null, _format.NonFocusNull);
					return true;
			}
			return false;
		}

		internal override void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
			if (!_valueAsIndex)
				Add(options, "ValueAsIndex", false);
			if (!_showDropDown)
				Add(options, "ShowDropDown", false);
			if (_itemHeight != 16)
				Add(options, "ItemHeight", _itemHeight);
			if (_format.Pattern.Length > 0)
				Add(options, "Mask", _format.Pattern);
		}

		internal override bool ReadItem(IDictionary<string, string> item)
		{
			ComboItem combo = new ComboItem();
			string text;
			if (item.TryGetValue("Content", out text))
				combo.Content = text;
			if (item.TryGetValue("Description", out text))
				combo.Description = text;
			if (item.TryGetValue("Enabled", out text))
				combo.Enabled = bool.Parse(text);
			if (item.TryGetValue("Visible", out text))
				combo.Visible = bool.Parse(text);
			if (item.TryGetValue("Value", out text))
			{
				string type;
				item.TryGetValue("Type", out type);
				combo.Value = SheetDesign.ToValue(text, type);
			}
			_items.Add(combo);
			return true;
		}

		internal override IEnumerable<IList<KeyValuePair<string, string>>> WriteItems()
		{
			foreach (ComboItem item in _items)
			{
				List<KeyValuePair<string, string>> options = new List<KeyValuePair<string, string>>();
				Add(options, "Content", item.Content);
				if (!string.IsNullOrEmpty(item.Description))
					Add(options, "Description", item.Description);
				if (item.Value != null)
					SheetDesign.AddValue(options, item.Value);
				if (!item.Enabled)
					Add(options, "Enabled", false);
				if (!item.Visible)
					Add(options, "Visible", false);
				yield return options;
			}
		}
	}

	/// <summary>
	/// One item of a <see cref="SuperiorComboEditor"/>.
	/// </summary>
	public class ComboItem : ICloneable
	{
		private string _content;
		private string _description;
		private object _value;
		private bool _enabled = true;
		private bool _visible = true;
		private int _imageIndex;
		private Image _image;

		/// <summary>Creates an empty item.</summary>
		public ComboItem()
		{
		}

		/// <summary>Creates an item with an image (index or picture), text, description and value.</summary>
		public ComboItem(int imageIndex, Image image, string content, string description, object value)
		{
			_imageIndex = imageIndex;
			_image = image;
			_content = content;
			_description = description;
			_value = value;
		}

		/// <summary>Text shown for the item.</summary>
		public string Content
		{
			get { return _content; }
			set { _content = value; }
		}

		/// <summary>Longer description of the item.</summary>
		public string Description
		{
			get { return _description; }
			set { _description = value; }
		}

		/// <summary>Value the item stands for.</summary>
		public object Value
		{
			get { return _value; }
			set { _value = value; }
		}

		/// <summary>Whether the item may be chosen.</summary>
		public bool Enabled
		{
			get { return _enabled; }
			set { _enabled = value; }
		}

		/// <summary>Whether the item is listed.</summary>
		public bool Visible
		{
			get { return _visible; }
			set { _visible = value; }
		}

		/// <summary>Returns a copy of the item.</summary>
		public object Clone()
		{
			return MemberwiseClone();
		}
	}

	/// <summary>
	/// The items of a <see cref="SuperiorComboEditor"/>.
	/// </summary>
	public class ComboItemCollection : Collection<ComboItem>
	{
		/// <summary>
		/// Enumerates a snapshot of the items, so items may be removed while they are enumerated.
		/// </summary>
		public new IEnumerator<ComboItem> GetEnumerator()
		{
			return new List<ComboItem>(Items).GetEnumerator();
		}

		/// <summary>Adds every item of <paramref name="items"/>.</summary>
		public void AddRange(IEnumerable<ComboItem> items)
		{
			foreach (ComboItem item in items)
				Add(item);
		}
	}

	/// <summary>
	/// A choice among <see cref="Items"/> shown as one text; the value is the index of the
	/// chosen text. A click or the space key moves to the next choice.
	/// </summary>
	public class RadioGroupEditor : GridEditor
	{
		private List<string> _items = new List<string>();

		/// <summary>Texts of the choices.</summary>
		public List<string> Items
		{
			get { return _items; }
		}

		public override object Clone()
		{
			RadioGroupEditor copy = (RadioGroupEditor)base.Clone();
			copy._items = new List<string>(_items);
			return copy;
		}

		internal override bool CanEdit
		{
			get { return false; }
		}

		internal override bool IsToggle
		{
			get { return _items.Count > 0; }
		}

		internal override object Toggle(object value)
		{
			int index = IndexOf(value);
			return (index + 1) % _items.Count;
		}

		private int IndexOf(object value)
		{
			if (value == null || value is DBNull)
				return -1;
			int index;
			if (!int.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), NumberStyles.Integer, CultureInfo.InvariantCulture, out index))
				return -1;
			return index >= 0 && index < _items.Count ? index : -1;
		}

		internal override string FormatValue(object value, bool active)
		{
			int index = IndexOf(value);
			return index < 0 ? string.Empty : _items[index];
		}

		internal override object ParseText(string text)
		{
			int index = _items.IndexOf(text);
			return index < 0 ? null : (object)index;
		}

		internal override bool ReadItem(IDictionary<string, string> item)
		{
			return ReadContent(_items, item);
		}

		internal override IEnumerable<IList<KeyValuePair<string, string>>> WriteItems()
		{
			return WriteContents(_items);
		}
	}
}
