// Stand-in for GrapeCity ElTabelleSheet: rows, columns and cells of a sheet.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using GrapeCity.Win.ElTabelleSheet.Editors;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// What a single cell holds beside what its row and column give it.
	/// </summary>
	internal class CellData
	{
		public object Value;
		public GridEditor Editor;
		public bool? Enabled;
		public bool? Lock;
		public object Tag;
		public Color ForeColor = Color.Empty;

		public CellData Copy()
		{
			return (CellData)MemberwiseClone();
		}
	}

	/// <summary>
	/// A row of a sheet. The row object keeps its cells, its header captions and its settings when
	/// rows are sorted, inserted or removed; <see cref="Index"/> follows its place.
	/// </summary>
	public class Row
	{
		private readonly Sheet _sheet;
		internal int _index;
		internal readonly Dictionary<int, CellData> Cells = new Dictionary<int, CellData>();
		internal readonly Dictionary<int, HeaderCellData> HeaderCells = new Dictionary<int, HeaderCellData>();
		private GridEditor _editor;
		private bool _enabled = true;
		private bool _hidden;
		private int _height = -1;
		private object _tag;
		private string _errorText = string.Empty;

		internal Row(Sheet sheet)
		{
			_sheet = sheet;
		}

		/// <summary>Zero-based place of the row.</summary>
		public int Index
		{
			get { return _index; }
		}

		/// <summary>Editor of the row's cells that have none of their own.</summary>
		public GridEditor Editor
		{
			get { return _editor; }
			set
			{
				_editor = value;
				_sheet.Repaint();
			}
		}

		/// <summary>Whether the row's cells may be changed.</summary>
		public bool Enabled
		{
			get { return _enabled; }
			set
			{
				_enabled = value;
				_sheet.Repaint();
			}
		}

		/// <summary>Whether the row is hidden.</summary>
		public bool Hidden
		{
			get { return _hidden; }
			set
			{
				if (_hidden == value)
					return;
				_hidden = value;
				_sheet.LayoutChanged();
			}
		}

		/// <summary>Height in pixels; a change raises <see cref="Sheet.RowHeightChanged"/>.</summary>
		public int Height
		{
			get { return _height < 0 ? _sheet.DefaultRowHeight : _height; }
			set
			{
				value = Math.Max(0, value);
				if (Height == value && _height >= 0)
					return;
				_height = value;
				_sheet.LayoutChanged();
				_sheet.RaiseRowHeightChanged(_index, value);
			}
		}

		internal bool HasHeight
		{
			get { return _height >= 0; }
		}

		/// <summary>Any object the program keeps with the row.</summary>
		public object Tag
		{
			get { return _tag; }
			set { _tag = value; }
		}

		/// <summary>Error message of the row; a non-empty text marks the row header.</summary>
		public string ErrorText
		{
			get { return _errorText; }
			set
			{
				_errorText = value ?? string.Empty;
				_sheet.Repaint();
			}
		}

		internal CellData GetData(int column, bool create)
		{
			CellData data;
			if (!Cells.TryGetValue(column, out data) && create)
			{
				data = new CellData();
				Cells[column] = data;
			}
			return data;
		}
	}

	/// <summary>
	/// A column of a sheet.
	/// </summary>
	public class Column
	{
		private readonly Sheet _sheet;
		internal int _index;
		private GridEditor _editor;
		private bool _enabled = true;
		private bool _hidden;
		private bool _lock;
		private int _width = -1;
		private object _tag;
		private AlignHorizontal _alignHorizontal;

		internal Column(Sheet sheet)
		{
			_sheet = sheet;
		}

		/// <summary>Zero-based place of the column.</summary>
		public int Index
		{
			get { return _index; }
		}

		/// <summary>Editor of the column's cells that have none of their own (nor their row).</summary>
		public GridEditor Editor
		{
			get { return _editor; }
			set
			{
				_editor = value;
				_sheet.Repaint();
			}
		}

		/// <summary>Whether the column's cells may be changed.</summary>
		public bool Enabled
		{
			get { return _enabled; }
			set
			{
				_enabled = value;
				_sheet.Repaint();
			}
		}

		/// <summary>Whether the column's cells are locked (not editable while the sheet is protected).</summary>
		public bool Lock
		{
			get { return _lock; }
			set
			{
				_lock = value;
				_sheet.Repaint();
			}
		}

		/// <summary>Whether the column is hidden.</summary>
		public bool Hidden
		{
			get { return _hidden; }
			set
			{
				if (_hidden == value)
					return;
				_hidden = value;
				_sheet.LayoutChanged();
			}
		}

		/// <summary>Width in pixels; a change raises <see cref="Sheet.ColumnWidthChanged"/>.</summary>
		public int Width
		{
			get { return _width < 0 ? _sheet.DefaultColumnWidth : _width; }
			set
			{
				value = Math.Max(0, value);
				if (Width == value && _width >= 0)
					return;
				_width = value;
				_sheet.LayoutChanged();
				_sheet.RaiseColumnWidthChanged(_index, value);
			}
		}

		internal bool HasWidth
		{
			get { return _width >= 0; }
		}

		/// <summary>Any object the program keeps with the column.</summary>
		public object Tag
		{
			get { return _tag; }
			set { _tag = value; }
		}

		/// <summary>Horizontal alignment of the column's text.</summary>
		public AlignHorizontal AlignHorizontal
		{
			get { return _alignHorizontal; }
			set
			{
				_alignHorizontal = value;
				_sheet.Repaint();
			}
		}
	}

	/// <summary>
	/// One cell of a sheet, seen through its column and row; reading and writing go to the sheet.
	/// </summary>
	public class Cell
	{
		private readonly Sheet _sheet;
		private readonly int _column;
		private readonly int _row;

		internal Cell(Sheet sheet, int column, int row)
		{
			_sheet = sheet;
			_column = column;
			_row = row;
		}

		/// <summary>Editor that applies to the cell; setting it gives the cell its own editor.</summary>
		public GridEditor Editor
		{
			get { return _sheet.GetEditor(_column, _row); }
			set { _sheet.SetCellEditor(_column, _row, value); }
		}

		/// <summary>Text shown (or being edited) in the cell; setting it sets the value the text stands for.</summary>
		public string Text
		{
			get { return _sheet.GetCellText(_column, _row); }
			set { _sheet.SetCellText(_column, _row, value); }
		}

		/// <summary>Value of the cell.</summary>
		public object Value
		{
			get { return _sheet.GetCellValue(_column, _row); }
			set { _sheet.SetCellValue(_column, _row, value); }
		}

		/// <summary>Whether the cell may be changed (its own setting, its row's and its column's).</summary>
		public bool Enabled
		{
			get { return _sheet.IsCellEnabled(_column, _row); }
			set { _sheet.CellDataAt(_column, _row, true).Enabled = value; _sheet.Repaint(); }
		}

		/// <summary>Whether the cell is locked (its own setting, else its column's).</summary>
		public bool Lock
		{
			get { return _sheet.IsCellLocked(_column, _row); }
			set { _sheet.CellDataAt(_column, _row, true).Lock = value; _sheet.Repaint(); }
		}

		/// <summary>Any object the program keeps with the cell.</summary>
		public object Tag
		{
			get
			{
				CellData data = _sheet.CellDataAt(_column, _row, false);
				return data == null ? null : data.Tag;
			}
			set { _sheet.CellDataAt(_column, _row, true).Tag = value; }
		}
	}

	/// <summary>
	/// The rows of a sheet.
	/// </summary>
	public class RowCollection : IEnumerable<Row>
	{
		private readonly List<Row> _rows;

		internal RowCollection(List<Row> rows)
		{
			_rows = rows;
		}

		/// <summary>Row at <paramref name="index"/>.</summary>
		public Row this[int index]
		{
			get { return _rows[index]; }
		}

		/// <summary>Number of rows.</summary>
		public int Count
		{
			get { return _rows.Count; }
		}

		public IEnumerator<Row> GetEnumerator()
		{
			return _rows.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}

	/// <summary>
	/// The columns of a sheet.
	/// </summary>
	public class ColumnCollection : IEnumerable<Column>
	{
		private readonly List<Column> _columns;

		internal ColumnCollection(List<Column> columns)
		{
			_columns = columns;
		}

		/// <summary>Column at <paramref name="index"/>.</summary>
		public Column this[int index]
		{
			get { return _columns[index]; }
		}

		/// <summary>Number of columns.</summary>
		public int Count
		{
			get { return _columns.Count; }
		}

		public IEnumerator<Column> GetEnumerator()
		{
			return _columns.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return GetEnumerator();
		}
	}
}
