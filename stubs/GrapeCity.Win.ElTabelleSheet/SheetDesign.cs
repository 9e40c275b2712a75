// Stand-in for GrapeCity ElTabelleSheet: reading and writing sheet designs (Sheet.Load, Sheet.Save,
// Sheet.Data) in the stand-in's own plain text format.
//
// SHEET DESIGN FORMAT
// -------------------
// UTF-8 text, one statement per line. Blank lines and lines starting with '#' are skipped. A
// statement is a keyword, then whole numbers (indexes, zero-based), then Name=Value pairs in any
// order. Keywords, names and enumeration values are not case-sensitive; booleans are True/False;
// decimal numbers use '.'. A value holding spaces, '=', '"' or '#', or an empty value, is written
// in double quotes, inside which \" is a quote, \\ a backslash, \n a line break and \t a tab.
// Loading first empties the sheet (no rows, no columns, one header row, one header column, no
// captions or merges, Protect=True), then runs the statements in order.
//
//   Sheet Columns=<n> Rows=<n> [HeaderRows=<n>] [HeaderColumns=<n>] [Protect=<bool>]
//       Sizes of the sheet: columns, rows, column-header rows, row-header columns.
//   HeaderRow <i> Height=<px>                 height of column-header row i (default 20)
//   HeaderColumn <i> Width=<px>               width of row-header column i (default 40)
//   Column <c> [Width=<px>] [Hidden=<bool>] [Enabled=<bool>] [Lock=<bool>]
//       [Align=NotSet|Left|Center|Right] [Caption=<text>] [Editor=<kind> <editor options>]
//       A column; Caption is the caption of column-header row 0.
//   Row <r> [Height=<px>] [Hidden=<bool>] [Enabled=<bool>] [Caption=<text>] [Editor=<kind> ...]
//       A row; Caption is the caption of row-header column 0.
//   Cell <c> <r> [Value=<text> [Type=<type>]] [Enabled=<bool>] [Lock=<bool>] [Editor=<kind> ...]
//       A cell's value and own settings.
//   Item Content=<text> [Value=<text> [Type=<type>]] [Description=<text>] [Enabled=<bool>] [Visible=<bool>]
//       A list item of the editor given on the nearest Column, Row or Cell line above.
//   ColumnHeader <c> <hr> Caption=<text>      caption of column c in column-header row hr
//   RowHeader <hc> <r> Caption=<text>         caption of row r in row-header column hc
//   Corner <hc> <hr> Caption=<text>           caption of a corner cell
//   Merge Cells|ColumnHeaders|RowHeaders|Corner <left> <top> <right> <bottom>
//       Joins a block (for ColumnHeaders: sheet columns and header rows; for RowHeaders: header
//       columns and sheet rows).
//
// Editor kinds and their options (options left out keep the editor's defaults):
//   Text           MaxLength=<n> LengthAsByte=<bool> MultiLine=<bool> ShowDropDown=Always|Never
//   Number         MinValue=<d> MaxValue=<d> Format=<pattern> DisplayFormat=<pattern>
//                  DecimalPoint=<char> Separator=<char> ShowDropDown=Always|Never
//                  (patterns are .NET digit patterns such as "#,##0.00"; default "0.##########")
//   Date           ShowDropDown=Always|Never
//   Mask           Mask=<regular expression> Null=<text> NonFocusNull=<text>
//   Label, LinkLabel, Button, CheckBox        Text=<caption>
//   ComboBox       MaxLength=<n> LengthAsByte=<bool>; Item lines give the texts (Content)
//   SuperiorCombo  ValueAsIndex=<bool> (default True) ShowDropDown=<bool> ItemHeight=<px>
//                  Mask=<regular expression>; Item lines give Content, Value, Description, ...
//   RadioGroup     Item lines give the texts (Content)
// Value types (Type=): String (default), Int32, Int64, Decimal, Double, Boolean, DateTime
// (DateTime values in ISO 8601, e.g. 2020-01-31T00:00:00).
//
// Example:
//   Sheet Columns=3 Rows=2 HeaderRows=1
//   Column 0 Width=60 Caption=No Editor=Number MinValue=1 MaxValue=999 Format=##0
//   Column 1 Width=120 Caption="Unit name" Editor=Text MaxLength=20 LengthAsByte=True
//   Column 2 Caption=Mode Editor=SuperiorCombo ValueAsIndex=False
//   Item Content=Cool Value=1 Type=Int32
//   Item Content=Heat Value=2 Type=Int32
//   Cell 0 0 Value=1 Type=Int32
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using GrapeCity.Win.ElTabelleSheet.Editors;

namespace GrapeCity.Win.ElTabelleSheet
{
	public partial class Sheet
	{
		/// <summary>
		/// The sheet's design (sizes, headers, editors, cell values) in the stand-in's design
		/// format; setting it loads the design.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public SheetData Data
		{
			get { return new SheetData(SheetDesign.Write(this)); }
			set
			{
				if (value != null)
					SheetDesign.Read(this, value.ToString());
			}
		}

		/// <summary>Reads a design (see the format at the top of SheetDesign.cs) from <paramref name="stream"/>.</summary>
		public void Load(Stream stream)
		{
			using (StreamReader reader = new StreamReader(stream, Encoding.UTF8, true, 4096, true))
			{
				SheetDesign.Read(this, reader.ReadToEnd());
			}
		}

		/// <summary>Writes the sheet's design to <paramref name="stream"/>.</summary>
		public void Save(Stream stream)
		{
			using (StreamWriter writer = new StreamWriter(stream, new UTF8Encoding(false), 4096, true))
			{
				writer.Write(SheetDesign.Write(this));
			}
		}

		/// <summary>Empties the sheet before a design is loaded.</summary>
		internal void ResetDesign()
		{
			AbortEdit();
			MaxRows = 0;
			MaxColumns = 0;
			_columnHeaders.Sizes.Clear();
			_columnHeaders.Sizes.Add(HeaderArea.DefaultHeight);
			_columnHeaders.Clear();
			_rowHeaders.Sizes.Clear();
			_rowHeaders.Sizes.Add(HeaderArea.DefaultWidth);
			_rowHeaders.Clear();
			_cornerHeaders.Clear();
			_merges.Clear();
			_filters.Clear();
			_protect = true;
			_firstRow = 0;
			_firstColumn = 0;
		}

		internal List<Range> CellMerges
		{
			get { return _merges; }
		}
	}

	/// <summary>
	/// A sheet design in the stand-in's design format, as kept in a form's resources; it converts
	/// to and from its text.
	/// </summary>
	[Serializable]
	[TypeConverter(typeof(SheetDataConverter))]
	public class SheetData
	{
		private readonly string _design;

		/// <summary>Creates a design from its text.</summary>
		public SheetData(string design)
		{
			_design = design ?? string.Empty;
		}

		/// <summary>The design text.</summary>
		public override string ToString()
		{
			return _design;
		}
	}

	/// <summary>
	/// Converts a <see cref="SheetData"/> to and from its design text (used by resource files).
	/// </summary>
	public class SheetDataConverter : TypeConverter
	{
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
		}

		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
			return destinationType == typeof(string) || base.CanConvertTo(context, destinationType);
		}

		public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
		{
			string text = value as string;
			return text != null ? new SheetData(text) : base.ConvertFrom(context, culture, value);
		}

		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			if (destinationType == typeof(string) && value is SheetData)
				return value.ToString();
			return base.ConvertTo(context, culture, value, destinationType);
		}
	}

	/// <summary>
	/// Reader and writer of the design format described at the top of this file.
	/// </summary>
	internal static class SheetDesign
	{
		/// <summary>Loads <paramref name="text"/> into <paramref name="sheet"/>.</summary>
		public static void Read(Sheet sheet, string text)
		{
			bool redraw = sheet.Redraw;
			sheet.Redraw = false;
			try
			{
				sheet.ResetDesign();
				GridEditor lastEditor = null;
				string[] lines = text.Replace("\r\n", "\n").Split('\n');
				for (int n = 0; n < lines.Length; n++)
				{
					string line = lines[n].Trim();
					if (line.Length == 0 || line[0] == '#')
						continue;
					try
					{
						ReadStatement(sheet, line, ref lastEditor);
					}
					catch (Exception ex) when (ex is FormatException || ex is ArgumentException || ex is OverflowException || ex is InvalidCastException)
					{
						throw new FormatException(string.Format(CultureInfo.InvariantCulture, "Sheet design line {0}: {1}", n + 1, ex.Message), ex);
					}
				}
			}
			finally
			{
				sheet.Redraw = redraw;
			}
		}

		private static void ReadStatement(Sheet sheet, string line, ref GridEditor lastEditor)
		{
			List<string> tokens = Tokenize(line);
			string keyword = tokens[0];
			if (string.Equals(keyword, "Merge", StringComparison.OrdinalIgnoreCase))
			{
				ReadMerge(sheet, tokens);
				return;
			}
			List<int> numbers = new List<int>();
			Dictionary<string, string> options = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
			List<KeyValuePair<string, string>> ordered = new List<KeyValuePair<string, string>>();
			for (int i = 1; i < tokens.Count; i++)
			{
				int equals = tokens[i].IndexOf('=');
				if (equals < 0)
				{
					if (options.Count > 0)
						throw new FormatException("index after options: " + tokens[i]);
					numbers.Add(int.Parse(tokens[i], NumberStyles.Integer, CultureInfo.InvariantCulture));
					continue;
				}
				string name = tokens[i].Substring(0, equals);
				string value = Unquote(tokens[i].Substring(equals + 1));
				options[name] = value;
				ordered.Add(new KeyValuePair<string, string>(name, value));
			}
			switch (keyword.ToLowerInvariant())
			{
				case "sheet":
					Need(numbers, 0, keyword);
					string text;
					if (options.TryGetValue("HeaderRows", out text))
						sheet.ColumnHeaders.MaxRows = Int(text);
					if (options.TryGetValue("HeaderColumns", out text))
						sheet.RowHeaders.MaxColumns = Int(text);
					if (options.TryGetValue("Columns", out text))
						sheet.MaxColumns = Int(text);
					if (options.TryGetValue("Rows", out text))
						sheet.MaxRows = Int(text);
					if (options.TryGetValue("Protect", out text))
						sheet.Protect = bool.Parse(text);
					break;
				case "headerrow":
					Need(numbers, 1, keyword);
					sheet.ColumnHeaders.GetRow(numbers[0]).Height = Int(Required(options, "Height"));
					break;
				case "headercolumn":
					Need(numbers, 1, keyword);
					if (numbers[0] < 0 || numbers[0] >= sheet.RowHeaders.Sizes.Count)
						throw new ArgumentOutOfRangeException("HeaderColumn");
					sheet.RowHeaders.Sizes[numbers[0]] = Int(Required(options, "Width"));
					break;
				case "column":
					Need(numbers, 1, keyword);
					lastEditor = ReadColumn(sheet, sheet.Columns[numbers[0]], ordered);
					break;
				case "row":
					Need(numbers, 1, keyword);
					lastEditor = ReadRow(sheet, sheet.Rows[numbers[0]], ordered);
					break;
				case "cell":
					Need(numbers, 2, keyword);
					lastEditor = ReadCell(sheet, numbers[0], numbers[1], ordered);
					break;
				case "item":
					Need(numbers, 0, keyword);
					if (lastEditor == null || !lastEditor.ReadItem(options))
						throw new FormatException("Item without a list editor above");
					break;
				case "columnheader":
					Need(numbers, 2, keyword);
					sheet.ColumnHeaders[numbers[0], numbers[1]].Caption = Required(options, "Caption");
					break;
				case "rowheader":
					Need(numbers, 2, keyword);
					sheet.RowHeaders[numbers[0], numbers[1]].Caption = Required(options, "Caption");
					break;
				case "corner":
					Need(numbers, 2, keyword);
					sheet.CornerHeaders[numbers[0], numbers[1]].Caption = Required(options, "Caption");
					break;
				default:
					throw new FormatException("unknown statement " + keyword);
			}
		}

		private static GridEditor ReadColumn(Sheet sheet, Column column, List<KeyValuePair<string, string>> options)
		{
			GridEditor editor = null;
			foreach (KeyValuePair<string, string> option in options)
			{
				switch (option.Key.ToLowerInvariant())
				{
					case "width":
						column.Width = Int(option.Value);
						break;
					case "hidden":
						column.Hidden = bool.Parse(option.Value);
						break;
					case "enabled":
						column.Enabled = bool.Parse(option.Value);
						break;
					case "lock":
						column.Lock = bool.Parse(option.Value);
						break;
					case "align":
						column.AlignHorizontal = (AlignHorizontal)Enum.Parse(typeof(AlignHorizontal), option.Value, true);
						break;
					case "caption":
						sheet.ColumnHeaders[column.Index, 0].Caption = option.Value;
						break;
					case "editor":
						editor = CreateEditor(option.Value);
						column.Editor = editor;
						break;
					default:
						ReadEditorOption(editor, option);
						break;
				}
			}
			return editor;
		}

		private static GridEditor ReadRow(Sheet sheet, Row row, List<KeyValuePair<string, string>> options)
		{
			GridEditor editor = null;
			foreach (KeyValuePair<string, string> option in options)
			{
				switch (option.Key.ToLowerInvariant())
				{
					case "height":
						row.Height = Int(option.Value);
						break;
					case "hidden":
						row.Hidden = bool.Parse(option.Value);
						break;
					case "enabled":
						row.Enabled = bool.Parse(option.Value);
						break;
					case "caption":
						sheet.RowHeaders[0, row.Index].Caption = option.Value;
						break;
					case "editor":
						editor = CreateEditor(option.Value);
						row.Editor = editor;
						break;
					default:
						ReadEditorOption(editor, option);
						break;
				}
			}
			return editor;
		}

		private static GridEditor ReadCell(Sheet sheet, int column, int row, List<KeyValuePair<string, string>> options)
		{
			GridEditor editor = null;
			Cell cell = sheet[column, row];
			string value = null;
			string type = null;
			foreach (KeyValuePair<string, string> option in options)
			{
				switch (option.Key.ToLowerInvariant())
				{
					case "value":
						value = option.Value;
						break;
					case "type":
						type = option.Value;
						break;
					case "enabled":
						cell.Enabled = bool.Parse(option.Value);
						break;
					case "lock":
						cell.Lock = bool.Parse(option.Value);
						break;
					case "editor":
						editor = CreateEditor(option.Value);
						cell.Editor = editor;
						break;
					default:
						ReadEditorOption(editor, option);
						break;
				}
			}
			if (value != null)
				cell.Value = ToValue(value, type);
			return editor;
		}

		private static void ReadEditorOption(GridEditor editor, KeyValuePair<string, string> option)
		{
			if (editor == null || !editor.ReadOption(CanonicalName(option.Key), option.Value))
				throw new FormatException("unknown option " + option.Key);
		}

		/// <summary>Editor option names as the editors spell them.</summary>
		private static string CanonicalName(string name)
		{
			string[] names = { "MaxLength", "LengthAsByte", "MultiLine", "ShowDropDown", "MinValue", "MaxValue", "Format", "DisplayFormat",
				"DecimalPoint", "Separator", "Mask", "Null", "NonFocusNull", "Text", "ValueAsIndex", "ItemHeight" };
			return names.FirstOrDefault(n => string.Equals(n, name, StringComparison.OrdinalIgnoreCase)) ?? name;
		}

		private static void ReadMerge(Sheet sheet, List<string> tokens)
		{
			if (tokens.Count != 6)
				throw new FormatException("Merge needs an area and four indexes");
			Range range = new Range(Int(tokens[2]), Int(tokens[3]), Int(tokens[4]), Int(tokens[5]));
			switch (tokens[1].ToLowerInvariant())
			{
				case "cells":
					sheet.Merge(range);
					break;
				case "columnheaders":
					sheet.ColumnHeaders.Merge(range);
					break;
				case "rowheaders":
					sheet.RowHeaders.Merge(range);
					break;
				case "corner":
					sheet.CornerHeaders.Merge(range);
					break;
				default:
					throw new FormatException("unknown merge area " + tokens[1]);
			}
		}

		private static GridEditor CreateEditor(string kind)
		{
			switch (kind.ToLowerInvariant())
			{
				case "text":
					return new TextEditor();
				case "number":
					return new NumberEditor();
				case "date":
					return new DateEditor();
				case "mask":
					return new MaskEditor();
				case "label":
					return new LabelEditor();
				case "linklabel":
					return new LinkLabelEditor();
				case "button":
					return new ButtonEditor();
				case "checkbox":
					return new CheckBoxEditor();
				case "combobox":
					return new ComboBoxEditor();
				case "superiorcombo":
					return new SuperiorComboEditor();
				case "radiogroup":
					return new RadioGroupEditor();
				default:
					throw new FormatException("unknown editor " + kind);
			}
		}

		private static string EditorKind(GridEditor editor)
		{
			string name = editor.GetType().Name;
			return name.EndsWith("Editor", StringComparison.Ordinal) ? name.Substring(0, name.Length - 6) : name;
		}

		/// <summary>Writes the design of <paramref name="sheet"/>.</summary>
		public static string Write(Sheet sheet)
		{
			StringBuilder text = new StringBuilder();
			List<KeyValuePair<string, string>> options = new List<KeyValuePair<string, string>>();
			GridEditor.Add(options, "Columns", sheet.MaxColumns);
			GridEditor.Add(options, "Rows", sheet.MaxRows);
			GridEditor.Add(options, "HeaderRows", sheet.ColumnHeaders.MaxRows);
			GridEditor.Add(options, "HeaderColumns", sheet.RowHeaders.MaxColumns);
			GridEditor.Add(options, "Protect", sheet.Protect);
			Line(text, "Sheet", options);
			for (int i = 0; i < sheet.ColumnHeaders.Sizes.Count; i++)
			{
				if (sheet.ColumnHeaders.Sizes[i] != HeaderArea.DefaultHeight)
					Line(text, "HeaderRow " + i, Pair("Height", sheet.ColumnHeaders.Sizes[i]));
			}
			for (int i = 0; i < sheet.RowHeaders.Sizes.Count; i++)
			{
				if (sheet.RowHeaders.Sizes[i] != HeaderArea.DefaultWidth)
					Line(text, "HeaderColumn " + i, Pair("Width", sheet.RowHeaders.Sizes[i]));
			}
			foreach (Column column in sheet.Columns)
			{
				options = new List<KeyValuePair<string, string>>();
				if (column.HasWidth)
					GridEditor.Add(options, "Width", column.Width);
				if (column.Hidden)
					GridEditor.Add(options, "Hidden", true);
				if (!column.Enabled)
					GridEditor.Add(options, "Enabled", false);
				if (column.Lock)
					GridEditor.Add(options, "Lock", true);
				if (column.AlignHorizontal != AlignHorizontal.NotSet)
					GridEditor.Add(options, "Align", column.AlignHorizontal);
				WriteEditor(text, "Column " + column.Index, options, column.Editor);
			}
			foreach (Row row in sheet.Rows)
			{
				options = new List<KeyValuePair<string, string>>();
				if (row.HasHeight)
					GridEditor.Add(options, "Height", row.Height);
				if (row.Hidden)
					GridEditor.Add(options, "Hidden", true);
				if (!row.Enabled)
					GridEditor.Add(options, "Enabled", false);
				WriteEditor(text, "Row " + row.Index, options, row.Editor);
				foreach (KeyValuePair<int, CellData> pair in row.Cells.OrderBy(p => p.Key))
				{
					CellData data = pair.Value;
					options = new List<KeyValuePair<string, string>>();
					if (data.Value != null)
						AddValue(options, data.Value);
					if (data.Enabled.HasValue)
						GridEditor.Add(options, "Enabled", data.Enabled.Value);
					if (data.Lock.HasValue)
						GridEditor.Add(options, "Lock", data.Lock.Value);
					WriteEditor(text, string.Format(CultureInfo.InvariantCulture, "Cell {0} {1}", pair.Key, row.Index), options, data.Editor);
				}
			}
			for (int c = 0; c < sheet.ColumnHeaders.MaxColumns; c++)
			{
				for (int r = 0; r < sheet.ColumnHeaders.MaxRows; r++)
				{
					string caption = sheet.ColumnHeaders[c, r].Caption;
					if (caption.Length > 0)
						Line(text, string.Format(CultureInfo.InvariantCulture, "ColumnHeader {0} {1}", c, r), Pair("Caption", caption));
				}
			}
			for (int r = 0; r < sheet.RowHeaders.MaxRows; r++)
			{
				for (int c = 0; c < sheet.RowHeaders.MaxColumns; c++)
				{
					string caption = sheet.RowHeaders[c, r].Caption;
					if (caption.Length > 0)
						Line(text, string.Format(CultureInfo.InvariantCulture, "RowHeader {0} {1}", c, r), Pair("Caption", caption));
				}
			}
			for (int c = 0; c < sheet.CornerHeaders.MaxColumns; c++)
			{
				for (int r = 0; r < sheet.CornerHeaders.MaxRows; r++)
				{
					string caption = sheet.CornerHeaders[c, r].Caption;
					if (caption.Length > 0)
						Line(text, string.Format(CultureInfo.InvariantCulture, "Corner {0} {1}", c, r), Pair("Caption", caption));
				}
			}
			WriteMerges(text, "Cells", sheet.CellMerges);
			WriteMerges(text, "ColumnHeaders", sheet.ColumnHeaders.Merges);
			WriteMerges(text, "RowHeaders", sheet.RowHeaders.Merges);
			WriteMerges(text, "Corner", sheet.CornerHeaders.Merges);
			return text.ToString();
		}

		private static void WriteEditor(StringBuilder text, string head, List<KeyValuePair<string, string>> options, GridEditor editor)
		{
			if (editor != null)
			{
				GridEditor.Add(options, "Editor", EditorKind(editor));
				editor.WriteOptions(options);
			}
			if (options.Count == 0)
				return;
			Line(text, head, options);
			if (editor != null)
			{
				foreach (IList<KeyValuePair<string, string>> item in editor.WriteItems())
					Line(text, "Item", item);
			}
		}

		private static void WriteMerges(StringBuilder text, string area, IEnumerable<Range> merges)
		{
			foreach (Range m in merges)
				text.AppendFormat(CultureInfo.InvariantCulture, "Merge {0} {1} {2} {3} {4}\n", area, m.LeftColumn, m.TopRow, m.RightColumn, m.BottomRow);
		}

		private static List<KeyValuePair<string, string>> Pair(string name, object value)
		{
			List<KeyValuePair<string, string>> options = new List<KeyValuePair<string, string>>();
			GridEditor.Add(options, name, value);
			return options;
		}

		private static void Line(StringBuilder text, string head, IEnumerable<KeyValuePair<string, string>> options)
		{
			text.Append(head);
			foreach (KeyValuePair<string, string> option in options)
				text.Append(' ').Append(option.Key).Append('=').Append(Quote(option.Value));
			text.Append('\n');
		}

		/// <summary>Writes Value= (and Type= for anything but a string) for <paramref name="value"/>.</summary>
		internal static void AddValue(IList<KeyValuePair<string, string>> options, object value)
		{
			if (value is Enum)
				value = Convert.ToInt32(value, CultureInfo.InvariantCulture);
			string type;
			string text;
			if (value is DateTime)
			{
				type = "DateTime";
				text = ((DateTime)value).ToString("s", CultureInfo.InvariantCulture);
			}
			else if (value is int || value is long || value is decimal || value is double || value is bool)
			{
				type = value.GetType().Name;
				text = Convert.ToString(value, CultureInfo.InvariantCulture);
				if (value is double)
					text = ((double)value).ToString("R", CultureInfo.InvariantCulture);
			}
			else
			{
				type = null;
				text = Convert.ToString(value, CultureInfo.InvariantCulture);
			}
			GridEditor.Add(options, "Value", text);
			if (type != null)
				GridEditor.Add(options, "Type", type);
		}

		/// <summary>Value of <paramref name="text"/> read as <paramref name="type"/> (a string when none).</summary>
		internal static object ToValue(string text, string type)
		{
			switch ((type ?? "String").ToLowerInvariant())
			{
				case "string":
					return text;
				case "int32":
					return int.Parse(text, NumberStyles.Integer, CultureInfo.InvariantCulture);
				case "int64":
					return long.Parse(text, NumberStyles.Integer, CultureInfo.InvariantCulture);
				case "decimal":
					return decimal.Parse(text, NumberStyles.Number, CultureInfo.InvariantCulture);
				case "double":
					return double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture);
				case "boolean":
					return bool.Parse(text);
				case "datetime":
					return DateTime.Parse(text, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
				default:
					throw new FormatException("unknown type " + type);
			}
		}

		private static int Int(string text)
		{
			return int.Parse(text, NumberStyles.Integer, CultureInfo.InvariantCulture);
		}

		private static string Required(Dictionary<string, string> options, string name)
		{
			string value;
			if (!options.TryGetValue(name, out value))
				throw new FormatException(name + " is missing");
			return value;
		}

		private static void Need(List<int> numbers, int count, string keyword)
		{
			if (numbers.Count != count)
				throw new FormatException(string.Format(CultureInfo.InvariantCulture, "{0} takes {1} index(es)", keyword, count));
		}

		/// <summary>Splits a line at spaces outside double quotes.</summary>
		private static List<string> Tokenize(string line)
		{
			List<string> tokens = new List<string>();
			StringBuilder token = new StringBuilder();
			bool quoted = false;
			for (int i = 0; i < line.Length; i++)
			{
				char c = line[i];
				if (quoted && c == '\\' && i + 1 < line.Length)
				{
					token.Append(c).Append(line[++i]);
					continue;
				}
				if (c == '"')
					quoted = !quoted;
				if (!quoted && char.IsWhiteSpace(c))
				{
					if (token.Length > 0)
						tokens.Add(token.ToString());
					token.Length = 0;
					continue;
				}
				token.Append(c);
			}
			if (quoted)
				throw new FormatException("unclosed quote");
			if (token.Length > 0)
				tokens.Add(token.ToString());
			return tokens;
		}

		private static string Unquote(string value)
		{
			if (value.Length < 2 || value[0] != '"' || value[value.Length - 1] != '"')
				return value;
			StringBuilder text = new StringBuilder();
			for (int i = 1; i < value.Length - 1; i++)
			{
				char c = value[i];
				if (c != '\\' || i + 1 >= value.Length - 1)
				{
					text.Append(c);
					continue;
				}
				char next = value[++i];
				text.Append(next == 'n' ? '\n' : next == 't' ? '\t' : next);
			}
			return text.ToString();
		}

		private static string Quote(string value)
		{
			if (value.Length > 0 && value.IndexOfAny(new[] { ' ', '=', '"', '#', '\\', '\n', '\r', '\t' }) < 0)
				return value;
			return "\"" + value.Replace("\\", "\\\\").Replace("\"", "\\\"").Replace("\r", string.Empty).Replace("\n", "\\n").Replace("\t", "\\t") + "\"";
		}
	}
}
