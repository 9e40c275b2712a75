// Stand-in for GrapeCity ElTabelleSheet: the editors without an edit control (label, link label,
// button, check box).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace GrapeCity.Win.ElTabelleSheet.Editors
{
	/// <summary>
	/// Read-only text: the cell shows <see cref="Text"/> when it is set, else its value.
	/// </summary>
	public class LabelEditor : GridEditor
	{
		private string _text = string.Empty;

		/// <summary>Caption shown in place of the value.</summary>
		public string Text
		{
			get { return _text; }
			set { _text = value ?? string.Empty; }
		}

		internal override bool CanEdit
		{
			get { return false; }
		}

		internal override string FormatValue(object value, bool active)
		{
			return _text.Length > 0 ? _text : base.FormatValue(value, active);
		}

		internal override bool ReadOption(string name, string value)
		{
			if (name != "Text")
				return false;
			Text = value;
			return true;
		}

		internal override void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
			if (_text.Length > 0)
				Add(options, "Text", _text);
		}
	}

	/// <summary>
	/// Read-only text drawn as a link.
	/// </summary>
	public class LinkLabelEditor : LabelEditor
	{
		internal override void Paint(Graphics graphics, Rectangle bounds, string text, object value, Font font, Color foreColor, AlignHorizontal align)
		{
			using (Font link = new Font(font, font.Style | FontStyle.Underline))
			{
				DrawText(graphics, bounds, text, link, foreColor == SystemColors.GrayText ? foreColor : Color.Blue, align, false);
			}
		}
	}

	/// <summary>
	/// A push button showing <see cref="LabelEditor.Text"/> (or the value).
	/// </summary>
	public class ButtonEditor : LabelEditor
	{
		internal override void Paint(Graphics graphics, Rectangle bounds, string text, object value, Font font, Color foreColor, AlignHorizontal align)
		{
			Rectangle button = Rectangle.Inflate(bounds, -1, -1);
			ControlPaint.DrawButton(graphics, button, ButtonState.Normal);
			DrawText(graphics, button, text, font, foreColor, AlignHorizontal.Center, false);
		}
	}

	/// <summary>
	/// A check box with <see cref="Text"/> beside it; the value is <see cref="bool"/> and a click or
	/// the space key turns it over.
	/// </summary>
	public class CheckBoxEditor : GridEditor
	{
		private string _text = string.Empty;

		/// <summary>Caption beside the box.</summary>
		public string Text
		{
			get { return _text; }
			set { _text = value ?? string.Empty; }
		}

		internal override bool CanEdit
		{
			get { return false; }
		}

		internal override bool IsToggle
		{
			get { return true; }
		}

		internal override object Toggle(object value)
		{
			return !IsChecked(value);
		}

		/// <summary>Whether <paramref name="value"/> stands for a ticked box.</summary>
		internal static bool IsChecked(object value)
		{
			if (value == null || value is DBNull)
				return false;
			if (value is bool)
				return (bool)value;
			bool flag;
			if (bool.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), out flag))
				return flag;
			decimal number;
			return decimal.TryParse(Convert.ToString(value, CultureInfo.InvariantCulture), NumberStyles.Number, CultureInfo.InvariantCulture, out number) && number != 0;
		}

		internal override string FormatValue(object value, bool active)
		{
			return _text;
		}

		internal override object ParseText(string text)
		{
			return IsChecked(text);
		}

		internal override void Paint(Graphics graphics, Rectangle bounds, string text, object value, Font font, Color foreColor, AlignHorizontal align)
		{
			int size = Math.Min(13, Math.Max(1, bounds.Height - 4));
			Rectangle box = new Rectangle(bounds.X + 3, bounds.Y + (bounds.Height - size) / 2, size, size);
			ControlPaint.DrawCheckBox(graphics, box, (IsChecked(value) ? ButtonState.Checked : ButtonState.Normal) | ButtonState.Flat);
			Rectangle rest = new Rectangle(box.Right + 2, bounds.Y, Math.Max(0, bounds.Right - box.Right - 2), bounds.Height);
			DrawText(graphics, rest, text, font, foreColor, AlignHorizontal.Left, false);
		}

		internal override bool ReadOption(string name, string value)
		{
			if (name != "Text")
				return false;
			Text = value;
			return true;
		}

		internal override void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
			if (_text.Length > 0)
				Add(options, "Text", _text);
		}
	}
}
