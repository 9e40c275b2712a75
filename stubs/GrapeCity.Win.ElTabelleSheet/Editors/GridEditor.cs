// Stand-in for GrapeCity ElTabelleSheet: the base of all cell editors.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace GrapeCity.Win.ElTabelleSheet.Editors
{
	/// <summary>
	/// Describes how a cell shows its value and how the user changes it. One editor object may
	/// serve many cells (a column, a row or single cells); while a cell is edited, the editor holds
	/// the edit control placed over that cell.
	/// </summary>
	public abstract class GridEditor : ICloneable
	{
		[NonSerialized]
		private Control _control;

		/// <summary>
		/// Returns a copy of the editor with all its settings and items.
		/// </summary>
		public virtual object Clone()
		{
			GridEditor copy = (GridEditor)MemberwiseClone();
			copy._control = null;
			return copy;
		}

		/// <summary>Edit control while a cell is edited with this editor, else <c>null</c>.</summary>
		internal Control EditControl
		{
			get { return _control; }
		}

		/// <summary>Cuts the selected text of the cell being edited to the clipboard.</summary>
		public void Cut()
		{
			TextBox box = EditControl as TextBox;
			if (box != null)
				box.Cut();
		}

		/// <summary>Copies the selected text of the cell being edited to the clipboard.</summary>
		public void Copy()
		{
			TextBox box = EditControl as TextBox;
			if (box != null)
				box.Copy();
		}

		/// <summary>Pastes the clipboard text into the cell being edited.</summary>
		public void Paste()
		{
			TextBox box = EditControl as TextBox;
			if (box != null)
				box.Paste();
		}

		/// <summary>Whether the editor opens an edit control (labels, buttons and check boxes do not).</summary>
		internal virtual bool CanEdit
		{
			get { return true; }
		}

		/// <summary>Whether the value is a number (numbers align right by default).</summary>
		internal virtual bool IsNumeric
		{
			get { return false; }
		}

		/// <summary>Text shown for <paramref name="value"/>; <paramref name="active"/> for the active cell.</summary>
		internal virtual string FormatValue(object value, bool active)
		{
			return value == null || value is DBNull ? string.Empty : Convert.ToString(value, CultureInfo.CurrentCulture);
		}

		/// <summary>Value for text set by code; text that does not fit gives <c>null</c>.</summary>
		internal virtual object ParseText(string text)
		{
			return string.IsNullOrEmpty(text) ? null : text;
		}

		/// <summary>
		/// Value for the text the user typed, or <c>false</c> when the text is not valid.
		/// </summary>
		internal virtual bool TryParseInput(string text, out object value)
		{
			value = ParseText(text);
			return true;
		}

		/// <summary>Text put into the edit control for <paramref name="value"/>.</summary>
		internal virtual string EditText(object value)
		{
			return FormatValue(value, true);
		}

		/// <summary>Makes the edit control for <paramref name="value"/>.</summary>
		internal virtual Control CreateControl(object value)
		{
			EditTextBox box = new EditTextBox();
			box.Text = EditText(value);
			return box;
		}

		/// <summary>Text of the edit control (list editors override this).</summary>
		internal virtual string ControlText(Control control)
		{
			return control.Text;
		}

		/// <summary>Sets the text of the edit control.</summary>
		internal virtual void SetControlText(Control control, string text)
		{
			control.Text = text;
		}

		/// <summary>Value of a toggle editor after a click or the space key; others return <paramref name="value"/>.</summary>
		internal virtual object Toggle(object value)
		{
			return value;
		}

		/// <summary>Whether a click or the space key changes the value without an edit control.</summary>
		internal virtual bool IsToggle
		{
			get { return false; }
		}

		/// <summary>Opens the drop-down of the edit control; <c>false</c> when the editor has none.</summary>
		internal virtual bool OpenDropDown(Control control)
		{
			return false;
		}

		/// <summary>Shows the edit control of this editor.</summary>
		internal Control BeginEdit(object value)
		{
			_control = CreateControl(value);
			return _control;
		}

		/// <summary>Forgets the edit control.</summary>
		internal void EndEdit()
		{
			_control = null;
		}

		/// <summary>Draws a cell.</summary>
		internal virtual void Paint(Graphics graphics, Rectangle bounds, string text, object value, Font font, Color foreColor, AlignHorizontal align)
		{
			DrawText(graphics, bounds, text, font, foreColor, align, IsNumeric);
		}

		/// <summary>Draws cell text inside <paramref name="bounds"/>.</summary>
		internal static void DrawText(Graphics graphics, Rectangle bounds, string text, Font font, Color foreColor, AlignHorizontal align, bool numeric)
		{
			TextFormatFlags flags = TextFormatFlags.VerticalCenter | TextFormatFlags.NoPrefix | TextFormatFlags.EndEllipsis;
			if (text.IndexOf('\n') >= 0)
				flags = TextFormatFlags.NoPrefix | TextFormatFlags.WordBreak;
			switch (align)
			{
				case AlignHorizontal.Center:
					flags |= TextFormatFlags.HorizontalCenter;
					break;
				case AlignHorizontal.Right:
					flags |= TextFormatFlags.Right;
					break;
				case AlignHorizontal.NotSet:
					if (numeric)
						flags |= TextFormatFlags.Right;
					break;
			}
			Rectangle inner = Rectangle.Inflate(bounds, -2, -1);
			TextRenderer.DrawText(graphics, text, font, inner, foreColor, flags);
		}

		/// <summary>Reads one design option; <c>false</c> when the editor has no such option.</summary>
		internal virtual bool ReadOption(string name, string value)
		{
			return false;
		}

		/// <summary>Writes the design options that differ from a new editor.</summary>
		internal virtual void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
		}

		/// <summary>Adds one list item read from a design; <c>false</c> when the editor has no items.</summary>
		internal virtual bool ReadItem(IDictionary<string, string> item)
		{
			return false;
		}

		/// <summary>Writes the list items of the editor to a design.</summary>
		internal virtual IEnumerable<IList<KeyValuePair<string, string>>> WriteItems()
		{
			return new IList<KeyValuePair<string, string>>[0];
		}

		/// <summary>
		/// Length of <paramref name="text"/> in bytes as a double-byte code page counts them:
		/// ASCII and half-width katakana take one byte, every other character two.
		/// </summary>
		internal static int ByteLength(string text)
		{
			int length = 0;
			foreach (char c in text)
				length += c < 0x80 || (c >= '\uFF61' && c <= '\uFF9F') ? 1 : 2;
			return length;
		}

		/// <summary>
		/// Shortens <paramref name="text"/> to <paramref name="maxLength"/> characters, or bytes when
		/// <paramref name="asByte"/>; 0 means no limit.
		/// </summary>
		internal static string Limit(string text, int maxLength, bool asByte)
		{
			if (maxLength <= 0 || text == null)
				return text;
			if (!asByte)
				return text.Length > maxLength ? text.Substring(0, maxLength) : text;
			int length = 0;
			for (int i = 0; i < text.Length; i++)
			{
				length += ByteLength(text[i].ToString());
				if (length > maxLength)
					return text.Substring(0, i);
			}
			return text;
		}

		/// <summary>Writes "Name=value" into <paramref name="options"/>.</summary>
		internal static void Add(IList<KeyValuePair<string, string>> options, string name, object value)
		{
			options.Add(new KeyValuePair<string, string>(name, Convert.ToString(value, CultureInfo.InvariantCulture)));
		}

		/// <summary>Reads the "Content" of a list item into <paramref name="items"/>.</summary>
		internal static bool ReadContent(List<string> items, IDictionary<string, string> item)
		{
			string content;
			item.TryGetValue("Content", out content);
			items.Add(content ?? string.Empty);
			return true;
		}

		/// <summary>Writes each of <paramref name="items"/> as a list item with its "Content".</summary>
		internal static IEnumerable<IList<KeyValuePair<string, string>>> WriteContents(List<string> items)
		{
			foreach (string item in items)
			{
				List<KeyValuePair<string, string>> options = new List<KeyValuePair<string, string>>();
				Add(options, "Content", item);
				yield return options;
			}
		}
	}

	/// <summary>
	/// Text box used as the edit control: it keeps the navigation keys for the sheet and can limit
	/// the input to a number of bytes.
	/// </summary>
	internal class EditTextBox : TextBox
	{
		private int _byteLimit;

		public EditTextBox()
		{
			BorderStyle = BorderStyle.None;
		}

		/// <summary>Largest input length in bytes (0 for none).</summary>
		public int ByteLimit
		{
			get { return _byteLimit; }
			set { _byteLimit = value; }
		}

		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData & Keys.KeyCode)
			{
				case Keys.Enter:
				case Keys.Tab:
				case Keys.Escape:
				case Keys.Up:
				case Keys.Down:
					return true;
			}
			return base.IsInputKey(keyData);
		}

		protected override void OnTextChanged(EventArgs e)
		{
			if (_byteLimit > 0 && GridEditor.ByteLength(Text) > _byteLimit)
			{
				int caret = SelectionStart;
				Text = GridEditor.Limit(Text, _byteLimit, true);
				SelectionStart = Math.Min(caret, Text.Length);
				return;
			}
			base.OnTextChanged(e);
		}
	}

	/// <summary>
	/// Combo box used as the edit control of list editors; it keeps the navigation keys for the
	/// sheet.
	/// </summary>
	internal class EditComboBox : ComboBox
	{
		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData & Keys.KeyCode)
			{
				case Keys.Enter:
				case Keys.Tab:
				case Keys.Escape:
					return true;
			}
			return base.IsInputKey(keyData);
		}
	}
}
