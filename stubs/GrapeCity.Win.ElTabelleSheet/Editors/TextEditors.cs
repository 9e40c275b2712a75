// Stand-in for GrapeCity ElTabelleSheet: the typed-input editors (text, number, date, mask).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace GrapeCity.Win.ElTabelleSheet.Editors
{
	/// <summary>
	/// Free text. The value is the string typed (<c>null</c> for an empty cell).
	/// </summary>
	public class TextEditor : GridEditor
	{
		private int _maxLength;
		private bool _lengthAsByte;
		private bool _multiLine;
		private int _cursorPosition;
		private Visibility _showDropDown = Visibility.Always;

		/// <summary>Largest length of the text (0 for no limit).</summary>
		public int MaxLength
		{
			get { return _maxLength; }
			set { _maxLength = Math.Max(0, value); }
		}

		/// <summary>Whether <see cref="MaxLength"/> counts bytes (two for a double-byte character).</summary>
		public bool LengthAsByte
		{
			get { return _lengthAsByte; }
			set { _lengthAsByte = value; }
		}

		/// <summary>Whether the text may hold line breaks.</summary>
		public bool MultiLine
		{
			get { return _multiLine; }
			set { _multiLine = value; }
		}

		/// <summary>Caret position in the text being edited.</summary>
		public int CursorPosition
		{
			get
			{
				TextBox box = EditControl as TextBox;
				return box != null ? box.SelectionStart : _cursorPosition;
			}
			set
			{
				_cursorPosition = Math.Max(0, value);
				TextBox box = EditControl as TextBox;
				if (box != null)
				{
					box.SelectionStart = Math.Min(_cursorPosition, box.TextLength);
					box.SelectionLength = 0;
				}
			}
		}

		/// <summary>Whether the drop-down (a larger edit window) may open.</summary>
		public Visibility ShowDropDown
		{
			get { return _showDropDown; }
			set { _showDropDown = value; }
		}

		internal override object ParseText(string text)
		{
			return string.IsNullOrEmpty(text) ? null : Limit(text, _maxLength, _lengthAsByte);
		}

		internal override Control CreateControl(object value)
		{
			EditTextBox box = new EditTextBox();
			box.Multiline = _multiLine;
			if (_lengthAsByte)
				box.ByteLimit = _maxLength;
			else
				box.MaxLength = _maxLength > 0 ? _maxLength : 32767;
			box.Text = EditText(value);
			return box;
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
				case "MultiLine":
					MultiLine = bool.Parse(value);
					return true;
				case "ShowDropDown":
					ShowDropDown = (Visibility)Enum.Parse(typeof(Visibility), value, true);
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
			if (_multiLine)
				Add(options, "MultiLine", true);
			if (_showDropDown != Visibility.Always)
				Add(options, "ShowDropDown", _showDropDown);
		}
	}

	/// <summary>
	/// A number between <see cref="MinValue"/> and <see cref="MaxValue"/>. Values the user types
	/// become <see cref="decimal"/>; values set by code are kept as given.
	/// </summary>
	public class NumberEditor : GridEditor
	{
		private const string DefaultPattern = "0.##########";

		private decimal _minValue = decimal.MinValue;
		private decimal _maxValue = decimal.MaxValue;
		private NumberFormat _format = new NumberFormat(DefaultPattern, "", "", "-", "", "", "");
		private NumberFormat _displayFormat = new NumberFormat(DefaultPattern, "", "", "-", "", "", "");
		private char _decimalPoint = '.';
		private char _separator = ',';
		private Visibility _showDropDown = Visibility.Always;

		/// <summary>Smallest value the user may enter.</summary>
		public decimal MinValue
		{
			get { return _minValue; }
			set { _minValue = value; }
		}

		/// <summary>Largest value the user may enter.</summary>
		public decimal MaxValue
		{
			get { return _maxValue; }
			set { _maxValue = value; }
		}

		/// <summary>Format of the number while it is edited.</summary>
		public NumberFormat Format
		{
			get { return _format; }
			set { _format = value ?? new NumberFormat(DefaultPattern, "", "", "-", "", "", ""); }
		}

		/// <summary>Format of the number when it is shown.</summary>
		public NumberFormat DisplayFormat
		{
			get { return _displayFormat; }
			set { _displayFormat = value ?? new NumberFormat(DefaultPattern, "", "", "-", "", "", ""); }
		}

		/// <summary>Character shown as the decimal point.</summary>
		public char DecimalPoint
		{
			get { return _decimalPoint; }
			set { _decimalPoint = value; }
		}

		/// <summary>Character shown between digit groups.</summary>
		public char Separator
		{
			get { return _separator; }
			set { _separator = value; }
		}

		/// <summary>Whether the drop-down may open.</summary>
		public Visibility ShowDropDown
		{
			get { return _showDropDown; }
			set { _showDropDown = value; }
		}

		internal override bool IsNumeric
		{
			get { return true; }
		}

		internal override string FormatValue(object value, bool active)
		{
			return FormatNumber(value, _displayFormat);
		}

		internal override string EditText(object value)
		{
			return FormatNumber(value, _format);
		}

		/// <summary>Formats <paramref name="value"/> with <paramref name="format"/> and this editor's separators.</summary>
		private string FormatNumber(object value, NumberFormat format)
		{
			if (value == null || value is DBNull)
				return format.Null ?? string.Empty;
			decimal number;
			try
			{
				number = Convert.ToDecimal(value, CultureInfo.CurrentCulture);
			}
			catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
			{
				return Convert.ToString(value, CultureInfo.CurrentCulture);
			}
			if (number == 0 && !string.IsNullOrEmpty(format.Zero))
				return format.Zero;
			string digits = Math.Abs(number).ToString(string.IsNullOrEmpty(format.Pattern) ? DefaultPattern : format.Pattern, CultureInfo.InvariantCulture);
			char[] chars = digits.ToCharArray();
			for (int i = 0; i < chars.Length; i++)
			{
				if (chars[i] == '.')
					chars[i] = _decimalPoint;
				else if (chars[i] == ',')
					chars[i] = _separator;
			}
			digits = new string(chars);
			return number < 0
				? format.NegativePrefix + digits + format.NegativeSuffix
				: format.PositivePrefix + digits + format.PositiveSuffix;
		}

		internal override object ParseText(string text)
		{
			decimal number;
			return TryParseNumber(text, out number) ? (object)number : null;
		}

		internal override bool TryParseInput(string text, out object value)
		{
			value = null;
			if (string.IsNullOrEmpty(text) || text.Trim().Length == 0)
				return true;
			decimal number;
			if (!TryParseNumber(text, out number) || number < _minValue || number > _maxValue)
				return false;
			value = number;
			return true;
		}

		/// <summary>Reads a number written with this editor's separators, prefixes and suffixes.</summary>
		private bool TryParseNumber(string text, out decimal number)
		{
			number = 0;
			if (string.IsNullOrEmpty(text))
				return false;
			text = text.Trim();
			bool negative = false;
			foreach (NumberFormat format in new[] { _format, _displayFormat })
			{
				if (!string.IsNullOrEmpty(format.NegativePrefix) && text.StartsWith(format.NegativePrefix, StringComparison.Ordinal) &&
					(string.IsNullOrEmpty(format.NegativeSuffix) || text.EndsWith(format.NegativeSuffix, StringComparison.Ordinal)))
				{
					text = text.Substring(format.NegativePrefix.Length, text.Length - format.NegativePrefix.Length - (format.NegativeSuffix ?? "").Length);
					negative = true;
					break;
				}
				if (!string.IsNullOrEmpty(format.PositivePrefix) && text.StartsWith(format.PositivePrefix, StringComparison.Ordinal))
					text = text.Substring(format.PositivePrefix.Length);
				if (!string.IsNullOrEmpty(format.PositiveSuffix) && text.EndsWith(format.PositiveSuffix, StringComparison.Ordinal))
					text = text.Substring(0, text.Length - format.PositiveSuffix.Length);
			}
			System.Text.StringBuilder plain = new System.Text.StringBuilder();
			foreach (char c in text.Trim())
			{
				if (c == _separator && c != _decimalPoint)
					continue;
				plain.Append(c == _decimalPoint ? '.' : c);
			}
			if (!decimal.TryParse(plain.ToString(), NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, out number))
				return false;
			if (negative)
				number = -number;
			return true;
		}

		internal override bool ReadOption(string name, string value)
		{
			switch (name)
			{
				case "MinValue":
					MinValue = decimal.Parse(value, NumberStyles.Number, CultureInfo.InvariantCulture);
					return true;
				case "MaxValue":
					MaxValue = decimal.Parse(value, NumberStyles.Number, CultureInfo.InvariantCulture);
					return true;
				case "Format":
					Format = new NumberFormat(value, _format.PositivePrefix, _format.PositiveSuffix, _format.NegativePrefix, _format.NegativeSuffix, _format.Zero, _format.Null);
					return true;
				case "DisplayFormat":
					DisplayFormat = new NumberFormat(value, _displayFormat.PositivePrefix, _displayFormat.PositiveSuffix, _displayFormat.NegativePrefix, _displayFormat.NegativeSuffix, _displayFormat.Zero, _displayFormat.Null);
					return true;
				case "DecimalPoint":
					DecimalPoint = value[0];
					return true;
				case "Separator":
					Separator = value[0];
					return true;
				case "ShowDropDown":
					ShowDropDown = (Visibility)Enum.Parse(typeof(Visibility), value, true);
					return true;
			}
			return false;
		}

		internal override void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
			if (_minValue != decimal.MinValue)
				Add(options, "MinValue", _minValue);
			if (_maxValue != decimal.MaxValue)
				Add(options, "MaxValue", _maxValue);
			if (_format.Pattern != DefaultPattern)
				Add(options, "Format", _format.Pattern);
			if (_displayFormat.Pattern != DefaultPattern)
				Add(options, "DisplayFormat", _displayFormat.Pattern);
			if (_decimalPoint != '.')
				Add(options, "DecimalPoint", _decimalPoint);
			if (_separator != ',')
				Add(options, "Separator", _separator);
			if (_showDropDown != Visibility.Always)
				Add(options, "ShowDropDown", _showDropDown);
		}
	}

	/// <summary>
	/// How a <see cref="NumberEditor"/> writes a number: a .NET digit pattern ("#,##0.00") with
	/// texts before and after positive and negative numbers, and texts for zero and for no value.
	/// </summary>
	public class NumberFormat
	{
		private readonly string _pattern;
		private readonly string _positivePrefix;
		private readonly string _positiveSuffix;
		private readonly string _negativePrefix;
		private readonly string _negativeSuffix;
		private readonly string _zero;
		private readonly string _null;

		/// <summary>
		/// Creates a number format; <paramref name="zero"/> replaces the text of 0 when not empty,
		/// <paramref name="nullText"/> is shown for an empty cell.
		/// </summary>
		public NumberFormat(string pattern, string positivePrefix, string positiveSuffix, string negativePrefix, string negativeSuffix, string zero, string nullText)
		{
			_pattern = pattern ?? string.Empty;
			_positivePrefix = positivePrefix ?? string.Empty;
			_positiveSuffix = positiveSuffix ?? string.Empty;
			_negativePrefix = negativePrefix ?? string.Empty;
			_negativeSuffix = negativeSuffix ?? string.Empty;
			_zero = zero ?? string.Empty;
			_null = nullText ?? string.Empty;
		}

		/// <summary>Digit pattern.</summary>
		public string Pattern
		{
			get { return _pattern; }
		}

		/// <summary>Text before a positive number.</summary>
		public string PositivePrefix
		{
			get { return _positivePrefix; }
		}

		/// <summary>Text after a positive number.</summary>
		public string PositiveSuffix
		{
			get { return _positiveSuffix; }
		}

		/// <summary>Text before a negative number.</summary>
		public string NegativePrefix
		{
			get { return _negativePrefix; }
		}

		/// <summary>Text after a negative number.</summary>
		public string NegativeSuffix
		{
			get { return _negativeSuffix; }
		}

		/// <summary>Text of zero (the digits when empty).</summary>
		public string Zero
		{
			get { return _zero; }
		}

		/// <summary>Text of an empty cell.</summary>
		public string Null
		{
			get { return _null; }
		}
	}

	/// <summary>
	/// A date; the value is a <see cref="DateTime"/>. The drop-down shows a calendar.
	/// </summary>
	public class DateEditor : GridEditor
	{
		private Visibility _showDropDown = Visibility.Always;

		/// <summary>Whether the calendar drop-down may open.</summary>
		public Visibility ShowDropDown
		{
			get { return _showDropDown; }
			set { _showDropDown = value; }
		}

		internal override string FormatValue(object value, bool active)
		{
			if (value is DateTime)
				return ((DateTime)value).ToString("d", CultureInfo.CurrentCulture);
			return base.FormatValue(value, active);
		}

		internal override object ParseText(string text)
		{
			DateTime date;
			return DateTime.TryParse(text, CultureInfo.CurrentCulture, DateTimeStyles.None, out date) ? (object)date : null;
		}

		internal override bool TryParseInput(string text, out object value)
		{
			value = null;
			if (string.IsNullOrEmpty(text) || text.Trim().Length == 0)
				return true;
			value = ParseText(text);
			return value != null;
		}

		internal override bool OpenDropDown(Control control)
		{
			if (_showDropDown == Visibility.Never)
				return false;
			MonthCalendar calendar = new MonthCalendar();
			calendar.MaxSelectionCount = 1;
			object current = ParseText(control.Text);
			if (current is DateTime)
				calendar.SetDate((DateTime)current);
			ToolStripDropDown drop = new ToolStripDropDown();
			drop.Items.Add(new ToolStripControlHost(calendar));
			calendar.DateSelected += delegate(object sender, DateRangeEventArgs e)
			{
				control.Text = FormatValue(e.Start, true);
				drop.Close();
			};
			drop.Closed += delegate { drop.Dispose(); };
			drop.Show(control, new Point(0, control.Height));
			return true;
		}

		internal override bool ReadOption(string name, string value)
		{
			if (name != "ShowDropDown")
				return false;
			ShowDropDown = (Visibility)Enum.Parse(typeof(Visibility), value, true);
			return true;
		}

		internal override void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
			if (_showDropDown != Visibility.Always)
				Add(options, "ShowDropDown", _showDropDown);
		}
	}

	/// <summary>
	/// Text that must match the pattern of <see cref="Format"/> (a regular expression matched
	/// against the whole text); the value is the string.
	/// </summary>
	public class MaskEditor : GridEditor
	{
		private MaskFormat _format = new MaskFormat();

		/// <summary>Pattern of the input and the texts of an empty cell.</summary>
		public MaskFormat Format
		{
			get { return _format; }
			set { _format = value ?? new MaskFormat(); }
		}

		internal override string FormatValue(object value, bool active)
		{
			if (value == null || value is DBNull)
				return active ? _format.Null : _format.NonFocusNull;
			return base.FormatValue(value, active);
		}

		internal override string EditText(object value)
		{
			return value == null || value is DBNull ? string.Empty : base.FormatValue(value, true);
		}

		internal override bool TryParseInput(string text, out object value)
		{
			value = null;
			if (string.IsNullOrEmpty(text))
				return true;
			value = text;
			return _format.IsMatch(text);
		}

		internal override bool ReadOption(string name, string value)
		{
			switch (name)
			{
				case "Mask":
					Format = new MaskFormat(value, _format.Null, _format.NonFocusNull);
					return true;
				case "Null":
					Format = new MaskFormat(_format.Pattern, value, _format.NonFocusNull);
					return true;
				case "NonFocusNull":
					Format = new MaskFormat(_format.Pattern, _format.Null, value);
					return true;
			}
			return false;
		}

		internal override void WriteOptions(IList<KeyValuePair<string, string>> options)
		{
			if (_format.Pattern.Length > 0)
				Add(options, "Mask", _format.Pattern);
			if (_format.Null.Length > 0)
				Add(options, "Null", _format.Null);
			if (_format.NonFocusNull.Length > 0)
				Add(options, "NonFocusNull", _format.NonFocusNull);
		}
	}

	/// <summary>
	/// Input pattern of a <see cref="MaskEditor"/> or <see cref="SuperiorComboEditor"/>: a regular
	/// expression the whole text must match (an empty pattern allows any text), the text of an
	/// empty active cell (<see cref="Null"/>) and of an empty inactive cell (<see cref="NonFocusNull"/>).
	/// </summary>
	public class MaskFormat
	{
		private readonly string _pattern;
		private readonly string _null;
		private readonly string _nonFocusNull;

		/// <summary>Creates a format that allows any text.</summary>
		public MaskFormat()
			: this(string.Empty, string.Empty, string.Empty)
		{
		}

		/// <summary>Creates a format with a pattern and the texts of an empty cell.</summary>
		public MaskFormat(string pattern, string nullText, string nonFocusNull)
		{
			_pattern = pattern ?? string.Empty;
			_null = nullText ?? string.Empty;
			_nonFocusNull = nonFocusNull ?? string.Empty;
		}

		/// <summary>Regular expression of the input.</summary>
		public string Pattern
		{
			get { return _pattern; }
		}

		/// <summary>Text of an empty cell while it is active.</summary>
		public string Null
		{
			get { return _null; }
		}

		/// <summary>Text of an empty cell while it is not active.</summary>
		public string NonFocusNull
		{
			get { return _nonFocusNull; }
		}

		/// <summary>Whether <paramref name="text"/> matches the pattern as a whole.</summary>
		internal bool IsMatch(string text)
		{
			if (_pattern.Length == 0)
				return true;
			try
			{
				return Regex.IsMatch(text, "^(?:" + _pattern + ")$");
			}
			catch (ArgumentException)
			{
				// A pattern that is no regular expression restricts nothing.
				return true;
			}
		}
	}
}
