// Stand-in for GrapeCity ElTabelleSheet: the header and footer areas of a sheet.
using System;
using System.Collections.Generic;
using System.Drawing;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// What one header cell holds.
	/// </summary>
	internal class HeaderCellData
	{
		public string Caption;
		public HeaderDropDown DropDown;
	}

	/// <summary>
	/// A header or footer area of a sheet: the column headers (one or more header rows over the
	/// columns), the row headers (one or more header columns beside the rows, whose captions move
	/// with their rows) or the corner between them. Footer areas are never shown; only their font
	/// is kept.
	/// </summary>
	public class HeaderArea
	{
		internal enum Kind
		{
			Column,
			Row,
			Corner,
			Footer,
		}

		internal const int DefaultHeight = 20;
		internal const int DefaultWidth = 40;

		private readonly Sheet _sheet;
		private readonly Kind _kind;
		private readonly Dictionary<long, HeaderCellData> _cells = new Dictionary<long, HeaderCellData>();
		internal readonly List<int> Sizes = new List<int>();
		internal readonly List<Range> Merges = new List<Range>();
		private Font _font;

		internal HeaderArea(Sheet sheet, Kind kind)
		{
			_sheet = sheet;
			_kind = kind;
			if (kind == Kind.Column)
				Sizes.Add(DefaultHeight);
			else if (kind == Kind.Row)
				Sizes.Add(DefaultWidth);
		}

		/// <summary>Raised when a header cell is clicked (column headers: <see cref="ClickEventArgs.Column"/> is the sheet column).</summary>
		public event ClickEventHandler HeaderClick;

		/// <summary>Font of the captions; the sheet's font when not set.</summary>
		public Font Font
		{
			get { return _font ?? _sheet.Font; }
			set
			{
				_font = value;
				_sheet.Repaint();
			}
		}

		/// <summary>
		/// Number of header columns: the sheet's columns for the column headers; settable for the
		/// row headers; the row headers' count for the corner.
		/// </summary>
		public int MaxColumns
		{
			get
			{
				switch (_kind)
				{
					case Kind.Column:
						return _sheet.MaxColumns;
					case Kind.Row:
						return Sizes.Count;
					case Kind.Corner:
						return _sheet.RowHeaders.MaxColumns;
					default:
						return 0;
				}
			}
			set
			{
				if (_kind == Kind.Column)
					_sheet.MaxColumns = value;
				else if (_kind == Kind.Row)
					Resize(value, DefaultWidth);
			}
		}

		/// <summary>
		/// Number of header rows: settable for the column headers; the sheet's rows for the row
		/// headers; the column headers' count for the corner.
		/// </summary>
		public int MaxRows
		{
			get
			{
				switch (_kind)
				{
					case Kind.Column:
						return Sizes.Count;
					case Kind.Row:
						return _sheet.MaxRows;
					case Kind.Corner:
						return _sheet.ColumnHeaders.MaxRows;
					default:
						return 0;
				}
			}
			set
			{
				if (_kind == Kind.Column)
					Resize(value, DefaultHeight);
				else if (_kind == Kind.Row)
					_sheet.MaxRows = value;
			}
		}

		/// <summary>Header cell at header column/row (<paramref name="column"/>, <paramref name="row"/>).</summary>
		public Header this[int column, int row]
		{
			get
			{
				if (column < 0 || row < 0 || column >= MaxColumns || row >= MaxRows)
					throw new ArgumentOutOfRangeException(column < 0 || column >= MaxColumns ? "column" : "row");
				return new Header(this, column, row);
			}
		}

		/// <summary>
		/// Header cell of sheet column <paramref name="index"/> in header row 0 (column headers), or
		/// of sheet row <paramref name="index"/> in header column 0 (row headers).
		/// </summary>
		public Header this[int index]
		{
			get { return _kind == Kind.Row ? this[0, index] : this[index, 0]; }
		}

		/// <summary>Header row <paramref name="index"/> of the column headers.</summary>
		public HeaderRow GetRow(int index)
		{
			if (index < 0 || index >= ColumnHeaderArea.Sizes.Count)
				throw new ArgumentOutOfRangeException("index");
			return new HeaderRow(ColumnHeaderArea, index);
		}

		/// <summary>Gives every header row of the column headers the height <paramref name="height"/>.</summary>
		public void SetAllRowsHeight(int height)
		{
			HeaderArea area = ColumnHeaderArea;
			for (int i = 0; i < area.Sizes.Count; i++)
				new HeaderRow(area, i).Height = height;
		}

		/// <summary>
		/// Removes header row <paramref name="index"/> of the column headers: later rows move up and an
		/// empty row takes the last place, so the number of header rows stays (callers lower
		/// <see cref="MaxRows"/> themselves).
		/// </summary>
		public void RemoveRow(int index)
		{
			HeaderArea area = ColumnHeaderArea;
			if (index < 0 || index >= area.Sizes.Count)
				throw new ArgumentOutOfRangeException("index");
			area.Sizes.RemoveAt(index);
			area.Sizes.Add(DefaultHeight);
			area.ShiftRows(index);
			_sheet.CornerHeaders.ShiftRows(index);
			_sheet.LayoutChanged();
		}

		/// <summary>The merged blocks of this area.</summary>
		public Range[] GetMergeBlocks()
		{
			return Merges.ToArray();
		}

		/// <summary>Joins the header cells of <paramref name="range"/> into one; overlapping merges are undone.</summary>
		public void Merge(Range range)
		{
			Sheet.AddMerge(Merges, range);
			_sheet.Repaint();
		}

		/// <summary>Undoes the merges inside <paramref name="range"/>.</summary>
		public void UnMerge(Range range)
		{
			Sheet.RemoveMerges(Merges, range);
			_sheet.Repaint();
		}

		internal Sheet Sheet
		{
			get { return _sheet; }
		}

		/// <summary>The area whose header rows the corner shares (the column headers).</summary>
		private HeaderArea ColumnHeaderArea
		{
			get { return _kind == Kind.Column ? this : _sheet.ColumnHeaders; }
		}

		internal void RaiseHeaderClick(int column, int row)
		{
			ClickEventHandler handler = HeaderClick;
			if (handler != null)
				handler(_sheet, new ClickEventArgs(column, row));
		}

		/// <summary>Sets the number of header rows (column headers) or columns (row headers).</summary>
		private void Resize(int count, int size)
		{
			count = Math.Max(0, count);
			while (Sizes.Count > count)
				Sizes.RemoveAt(Sizes.Count - 1);
			while (Sizes.Count < count)
				Sizes.Add(size);
			Trim();
			_sheet.CornerHeaders.Trim();
			_sheet.LayoutChanged();
		}

		/// <summary>Drops the captions and merges that lie outside the area.</summary>
		internal void Trim()
		{
			int columns = MaxColumns;
			int rows = MaxRows;
			if (_kind == Kind.Row)
			{
				foreach (Row row in _sheet.Rows)
				{
					List<int> drop = new List<int>();
					foreach (int c in row.HeaderCells.Keys)
					{
						if (c >= columns)
							drop.Add(c);
					}
					foreach (int c in drop)
						row.HeaderCells.Remove(c);
				}
			}
			else
			{
				List<long> drop = new List<long>();
				foreach (long key in _cells.Keys)
				{
					if ((int)(key >> 32) >= columns || (int)key >= rows)
						drop.Add(key);
				}
				foreach (long key in drop)
					_cells.Remove(key);
			}
			Merges.RemoveAll(m => m.RightColumn >= columns || m.BottomRow >= rows);
		}

		/// <summary>Moves the captions of header rows below <paramref name="removed"/> up by one.</summary>
		internal void ShiftRows(int removed)
		{
			Dictionary<long, HeaderCellData> moved = new Dictionary<long, HeaderCellData>();
			foreach (KeyValuePair<long, HeaderCellData> pair in _cells)
			{
				int c = (int)(pair.Key >> 32);
				int r = (int)pair.Key;
				if (r < removed)
					moved[pair.Key] = pair.Value;
				else if (r > removed)
					moved[Key(c, r - 1)] = pair.Value;
			}
			_cells.Clear();
			foreach (KeyValuePair<long, HeaderCellData> pair in moved)
				_cells[pair.Key] = pair.Value;
			List<Range> merges = new List<Range>();
			foreach (Range m in Merges)
			{
				if (m.BottomRow < removed)
					merges.Add(m);
				else if (m.TopRow > removed)
					merges.Add(new Range(m.LeftColumn, m.TopRow - 1, m.RightColumn, m.BottomRow - 1));
			}
			Merges.Clear();
			Merges.AddRange(merges);
		}

		/// <summary>What header cell (<paramref name="column"/>, <paramref name="row"/>) holds.</summary>
		internal HeaderCellData GetData(int column, int row, bool create)
		{
			HeaderCellData data;
			if (_kind == Kind.Row)
			{
				if (row < 0 || row >= _sheet.MaxRows)
					return null;
				Dictionary<int, HeaderCellData> cells = _sheet.Rows[row].HeaderCells;
				if (!cells.TryGetValue(column, out data) && create)
				{
					data = new HeaderCellData();
					cells[column] = data;
				}
				return data;
			}
			if (!_cells.TryGetValue(Key(column, row), out data) && create)
			{
				data = new HeaderCellData();
				_cells[Key(column, row)] = data;
			}
			return data;
		}

		/// <summary>Removes every caption and merge of the area (the row headers keep theirs in the rows).</summary>
		internal void Clear()
		{
			_cells.Clear();
			Merges.Clear();
		}

		private static long Key(int column, int row)
		{
			return ((long)column << 32) | (uint)row;
		}
	}

	/// <summary>
	/// One header cell.
	/// </summary>
	public class Header
	{
		private readonly HeaderArea _area;
		private readonly int _column;
		private readonly int _row;

		internal Header(HeaderArea area, int column, int row)
		{
			_area = area;
			_column = column;
			_row = row;
		}

		/// <summary>Caption of the header cell; empty when none was set.</summary>
		public string Caption
		{
			get
			{
				HeaderCellData data = _area.GetData(_column, _row, false);
				return data == null || data.Caption == null ? string.Empty : data.Caption;
			}
			set
			{
				_area.GetData(_column, _row, true).Caption = value;
				_area.Sheet.Repaint();
			}
		}

		/// <summary>Drop-down button of a column header cell (sort and filter menu).</summary>
		public HeaderDropDown DropDown
		{
			get
			{
				HeaderCellData data = _area.GetData(_column, _row, false);
				return data == null ? null : data.DropDown;
			}
			set
			{
				_area.GetData(_column, _row, true).DropDown = value;
				_area.Sheet.Repaint();
			}
		}
	}

	/// <summary>
	/// One header row of the column headers.
	/// </summary>
	public class HeaderRow
	{
		private readonly HeaderArea _area;
		private readonly int _index;

		internal HeaderRow(HeaderArea area, int index)
		{
			_area = area;
			_index = index;
		}

		/// <summary>Height in pixels; a change raises <see cref="Sheet.ColumnHeadersRowHeightChanged"/>.</summary>
		public int Height
		{
			get { return _area.Sizes[_index]; }
			set
			{
				value = Math.Max(0, value);
				if (_area.Sizes[_index] == value)
					return;
				_area.Sizes[_index] = value;
				_area.Sheet.LayoutChanged();
				_area.Sheet.RaiseColumnHeadersRowHeightChanged(_index, value);
			}
		}
	}

	/// <summary>
	/// Drop-down button of a column header cell: a menu that sorts the rows by the column and/or
	/// shows only the rows whose text in the column is the one chosen.
	/// </summary>
	public class HeaderDropDown
	{
		private bool _enableAutoFilter;
		private bool _enableAutoSort;

		/// <summary>Whether the menu lists the column's texts as filters.</summary>
		public bool EnableAutoFilter
		{
			get { return _enableAutoFilter; }
			set { _enableAutoFilter = value; }
		}

		/// <summary>Whether the menu offers ascending and descending sorts.</summary>
		public bool EnableAutoSort
		{
			get { return _enableAutoSort; }
			set { _enableAutoSort = value; }
		}
	}
}
