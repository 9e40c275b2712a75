// Stand-in for GrapeCity ElTabelleSheet: the sheet control; this part holds the cells, the rows and
// columns, the selection, the cell information, copy, clear, row insertion and removal, and sort.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GrapeCity.Win.ElTabelleSheet.Editors;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// A grid of cells under one or more rows of column headers and beside one or more columns of
	/// row headers. Each cell shows its value through an editor (its own, else its row's, else its
	/// column's, else plain text). A value that changes through the user interface (editing,
	/// paste, delete) or through a cell's Value or Text set by code raises
	/// <see cref="ValueChanging"/> and <see cref="ValueChanged"/>; loading a design, sorting and
	/// adding or removing rows raise nothing.
	/// </summary>
	[ToolboxItem(true)]
	public partial class Sheet : Control, ISupportInitialize
	{
		private readonly List<Column> _columns = new List<Column>();
		private readonly List<Row> _rows = new List<Row>();
		private readonly ColumnCollection _columnCollection;
		private readonly RowCollection _rowCollection;
		private readonly HeaderArea _columnHeaders;
		private readonly HeaderArea _rowHeaders;
		private readonly HeaderArea _cornerHeaders;
		private readonly HeaderArea _columnFooters;
		private readonly HeaderArea _rowFooters;
		private readonly HeaderArea _cornerFooters;
		private readonly List<Range> _merges = new List<Range>();
		private readonly List<Range> _blocks = new List<Range>();
		private readonly ShortCutCollection _shortCuts = new ShortCutCollection();
		private readonly TextEditor _defaultEditor = new TextEditor();
		private Position _active = new Position(-1, -1);
		private Position _anchor = new Position(-1, -1);
		private Range _cellRange = new Range(0, 0, 0, 0);
		private bool _redraw = true;
		private bool _autoCalculate = true;
		private bool _transformEditor = true;
		private bool _protect = true;
		private bool _allowClipboard = true;
		private bool _highlightEditText = true;
		private DataTransferMode _clipMode = DataTransferMode.Normal;
		private Color _disabledForeColor = SystemColors.GrayText;
		private int _updateCount;
		private bool _updateRedraw;

		/// <summary>
		/// Creates an empty sheet (no rows, no columns, one header row and one header column).
		/// </summary>
		public Sheet()
		{
			SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw |
				ControlStyles.Selectable | ControlStyles.UserPaint, true);
			_columnCollection = new ColumnCollection(_columns);
			_rowCollection = new RowCollection(_rows);
			_columnHeaders = new HeaderArea(this, HeaderArea.Kind.Column);
			_rowHeaders = new HeaderArea(this, HeaderArea.Kind.Row);
			_cornerHeaders = new HeaderArea(this, HeaderArea.Kind.Corner);
			_columnFooters = new HeaderArea(this, HeaderArea.Kind.Footer);
			_rowFooters = new HeaderArea(this, HeaderArea.Kind.Footer);
			_cornerFooters = new HeaderArea(this, HeaderArea.Kind.Footer);
			BackColor = SystemColors.Window;
			InitializeView();
		}

		#region events

		/// <summary>Raised for notifications about a cell (see <see cref="CellNotifyEvents"/>).</summary>
		public event CellNotifyEventHandler CellNotify;

		/// <summary>Raised at each step of cut, copy and paste.</summary>
		public event ClippingDataEventHandler ClippingData;

		/// <summary>Raised when editing of the active cell has started.</summary>
		public event EnterEditEventHandler EnterEdit;

		/// <summary>Raised before editing of the active cell ends; can keep the editor open.</summary>
		public event LeaveEditEventHandler LeaveEdit;

		/// <summary>Raised before a cell value changes (by editing or by code); can keep the old value.</summary>
		public event ValueChangingEventHandler ValueChanging;

		/// <summary>Raised after a cell value changed (by editing or by code).</summary>
		public event ValueChangedEventHandler ValueChanged;

		/// <summary>Raised before the active cell moves.</summary>
		public event EnteringCellEventHandler EnteringCell;

		/// <summary>Raised after the active cell moved.</summary>
		public event EventHandler EnteredCell;

		/// <summary>Raised before the active cell is left.</summary>
		public event LeaveCellEventHandler LeaveCell;

		/// <summary>Raised when the user selected a block of more than one cell.</summary>
		public event BlockSelectedEventHandler BlockSelected;

		/// <summary>Raised when a body cell is clicked.</summary>
		public event ClickEventHandler CellClick;

		/// <summary>Raised when column widths change.</summary>
		public event ResizedEventHandler ColumnWidthChanged;

		/// <summary>Raised when row heights change.</summary>
		public event ResizedEventHandler RowHeightChanged;

		/// <summary>Raised when the height of a column header row changes.</summary>
		public event ResizedEventHandler ColumnHeadersRowHeightChanged;

		/// <summary>Raised when the width of a row header column changes.</summary>
		public event ResizedEventHandler RowHeadersColumnWidthChanged;

		/// <summary>Raised when the sheet scrolls.</summary>
		public event EventHandler Scroll;

		protected virtual void OnCellNotify(CellNotifyEventArgs e)
		{
			CellNotifyEventHandler handler = CellNotify;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnClippingData(ClippingDataEventArgs e)
		{
			ClippingDataEventHandler handler = ClippingData;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnEnterEdit(EnterEditEventArgs e)
		{
			EnterEditEventHandler handler = EnterEdit;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnLeaveEdit(LeaveEditEventArgs e)
		{
			LeaveEditEventHandler handler = LeaveEdit;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnValueChanging(ValueChangingEventArgs e)
		{
			ValueChangingEventHandler handler = ValueChanging;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnValueChanged(ValueChangedEventArgs e)
		{
			ValueChangedEventHandler handler = ValueChanged;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnEnteringCell(EnteringCellEventArgs e)
		{
			EnteringCellEventHandler handler = EnteringCell;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnEnteredCell(EventArgs e)
		{
			EventHandler handler = EnteredCell;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnLeaveCell(LeaveCellEventArgs e)
		{
			LeaveCellEventHandler handler = LeaveCell;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnBlockSelected(BlockSelectedEventArgs e)
		{
			BlockSelectedEventHandler handler = BlockSelected;
			if (handler != null)
				handler(this, e);
		}

		protected virtual void OnCellClick(ClickEventArgs e)
		{
			ClickEventHandler handler = CellClick;
			if (handler != null)
				handler(this, e);
		}

		/// <summary>Raises <see cref="Scroll"/>.</summary>
		protected virtual void OnScroll(object sender, EventArgs e)
		{
			EventHandler handler = Scroll;
			if (handler != null)
				handler(sender, e);
		}

		internal void RaiseColumnWidthChanged(int column, int width)
		{
			ResizedEventHandler handler = ColumnWidthChanged;
			if (handler != null)
				handler(this, new ResizedEventArgs(column, 1, width));
		}

		internal void RaiseRowHeightChanged(int row, int height)
		{
			ResizedEventHandler handler = RowHeightChanged;
			if (handler != null)
				handler(this, new ResizedEventArgs(row, 1, height));
		}

		internal void RaiseColumnHeadersRowHeightChanged(int row, int height)
		{
			ResizedEventHandler handler = ColumnHeadersRowHeightChanged;
			if (handler != null)
				handler(this, new ResizedEventArgs(row, 1, height));
		}

		internal void RaiseRowHeadersColumnWidthChanged(int column, int width)
		{
			ResizedEventHandler handler = RowHeadersColumnWidthChanged;
			if (handler != null)
				handler(this, new ResizedEventArgs(column, 1, width));
		}

		#endregion

		#region structure

		/// <summary>Number of columns.</summary>
		[DefaultValue(0)]
		public int MaxColumns
		{
			get { return _columns.Count; }
			set
			{
				value = Math.Max(0, value);
				if (value == _columns.Count)
					return;
				AbortEdit();
				while (_columns.Count > value)
					_columns.RemoveAt(_columns.Count - 1);
				while (_columns.Count < value)
					_columns.Add(new Column(this) { _index = _columns.Count });
				foreach (Row row in _rows)
				{
					foreach (int c in row.Cells.Keys.Where(c => c >= value).ToList())
						row.Cells.Remove(c);
				}
				_columnHeaders.Trim();
				TrimMerges();
				ClampSelection();
				LayoutChanged();
			}
		}

		/// <summary>Number of rows.</summary>
		[DefaultValue(0)]
		public int MaxRows
		{
			get { return _rows.Count; }
			set
			{
				value = Math.Max(0, value);
				if (value == _rows.Count)
					return;
				AbortEdit();
				if (_rows.Count > value)
					_rows.RemoveRange(value, _rows.Count - value);
				while (_rows.Count < value)
					_rows.Add(new Row(this));
				Renumber();
				TrimMerges();
				ClampSelection();
				LayoutChanged();
			}
		}

		/// <summary>The columns.</summary>
		[Browsable(false)]
		public ColumnCollection Columns
		{
			get { return _columnCollection; }
		}

		/// <summary>The rows.</summary>
		[Browsable(false)]
		public RowCollection Rows
		{
			get { return _rowCollection; }
		}

		/// <summary>Cell at (<paramref name="column"/>, <paramref name="row"/>).</summary>
		public Cell this[int column, int row]
		{
			get
			{
				CheckCell(column, row);
				return new Cell(this, column, row);
			}
		}

		/// <summary>Column headers above the cells.</summary>
		[Browsable(false)]
		public HeaderArea ColumnHeaders
		{
			get { return _columnHeaders; }
		}

		/// <summary>Row headers beside the cells.</summary>
		[Browsable(false)]
		public HeaderArea RowHeaders
		{
			get { return _rowHeaders; }
		}

		/// <summary>Corner between column and row headers.</summary>
		[Browsable(false)]
		public HeaderArea CornerHeaders
		{
			get { return _cornerHeaders; }
		}

		/// <summary>Column footers (not shown; font only).</summary>
		[Browsable(false)]
		public HeaderArea ColumnFooters
		{
			get { return _columnFooters; }
		}

		/// <summary>Row footers (not shown; font only).</summary>
		[Browsable(false)]
		public HeaderArea RowFooters
		{
			get { return _rowFooters; }
		}

		/// <summary>Corner footers (not shown; font only).</summary>
		[Browsable(false)]
		public HeaderArea CornerFooters
		{
			get { return _cornerFooters; }
		}

		/// <summary>Key bindings of the sheet.</summary>
		[Browsable(false)]
		public ShortCutCollection ShortCuts
		{
			get { return _shortCuts; }
		}

		/// <summary>Inserts <paramref name="count"/> empty rows before row <paramref name="index"/>.</summary>
		public void InsertRow(int index, int count)
		{
			if (index < 0 || index > _rows.Count)
				throw new ArgumentOutOfRangeException("index");
			if (count <= 0)
				return;
			AbortEdit();
			for (int i = 0; i < count; i++)
				_rows.Insert(index, new Row(this));
			Renumber();
			ShiftRows(_merges, index, count);
			ShiftRows(_blocks, index, count);
			if (_active.Row >= index)
				_active = new Position(_active.Column, _active.Row + count);
			if (_anchor.Row >= index)
				_anchor = new Position(_anchor.Column, _anchor.Row + count);
			ClampSelection();
			LayoutChanged();
		}

		/// <summary>
		/// Inserts one empty row before row <paramref name="index"/>; with
		/// <paramref name="keepRowCount"/> the last row is dropped so the count stays.
		/// </summary>
		public void InsertRow(int index, bool keepRowCount)
		{
			InsertRow(index, 1);
			if (keepRowCount)
				RemoveRow(_rows.Count - 1, 1, false);
		}

		/// <summary>
		/// Removes <paramref name="count"/> rows from row <paramref name="index"/>; later rows move
		/// up. With <paramref name="keepRowCount"/> as many empty rows are added at the end.
		/// </summary>
		public void RemoveRow(int index, int count, bool keepRowCount)
		{
			if (index < 0 || index >= _rows.Count)
				throw new ArgumentOutOfRangeException("index");
			count = Math.Min(count, _rows.Count - index);
			if (count <= 0)
				return;
			AbortEdit();
			_rows.RemoveRange(index, count);
			if (keepRowCount)
			{
				for (int i = 0; i < count; i++)
					_rows.Add(new Row(this));
			}
			Renumber();
			ShiftRows(_merges, index, -count);
			ShiftRows(_blocks, index, -count);
			if (_active.Row >= index + count)
				_active = new Position(_active.Column, _active.Row - count);
			ClampSelection();
			LayoutChanged();
		}

		/// <summary>Joins the cells of <paramref name="range"/> into one; overlapping merges are undone.</summary>
		public void Merge(Range range)
		{
			AddMerge(_merges, ResolveRange(range));
			Repaint();
		}

		/// <summary>Undoes the merges inside <paramref name="range"/>.</summary>
		public void UnMerge(Range range)
		{
			RemoveMerges(_merges, ResolveRange(range));
			Repaint();
		}

		internal static void AddMerge(List<Range> merges, Range range)
		{
			if (range.IsEmpty)
				return;
			merges.RemoveAll(m => m.Intersects(range));
			if (range.RowCount > 1 || range.ColumnCount > 1)
				merges.Add(new Range(range.LeftColumn, range.TopRow, range.RightColumn, range.BottomRow));
		}

		internal static void RemoveMerges(List<Range> merges, Range range)
		{
			merges.RemoveAll(m => m.Intersects(range));
		}

		/// <summary>Merged block that holds the cell, or an empty range.</summary>
		internal Range MergeAt(List<Range> merges, int column, int row)
		{
			foreach (Range m in merges)
			{
				if (m.Contains(column, row))
					return m;
			}
			return new Range();
		}

		/// <summary>
		/// Moves the ranges at or below row <paramref name="index"/> by <paramref name="delta"/> rows:
		/// down for inserted rows (a range across the insertion grows), up for removed rows (a
		/// range across the removed rows shrinks, one inside them goes).
		/// </summary>
		private static void ShiftRows(List<Range> ranges, int index, int delta)
		{
			for (int i = ranges.Count - 1; i >= 0; i--)
			{
				Range m = ranges[i];
				if (m.BottomRow < index)
					continue;
				if (delta > 0)
				{
					int top = m.TopRow >= index ? m.TopRow + delta : m.TopRow;
					ranges[i] = new Range(m.LeftColumn, top, m.RightColumn, m.BottomRow + delta, m.Style);
					continue;
				}
				int last = index - delta - 1;
				if (m.TopRow > last)
				{
					ranges[i] = new Range(m.LeftColumn, m.TopRow + delta, m.RightColumn, m.BottomRow + delta, m.Style);
					continue;
				}
				int newTop = Math.Min(m.TopRow, index);
				int newBottom = m.BottomRow - (Math.Min(m.BottomRow, last) - index + 1);
				if (newBottom < newTop)
					ranges.RemoveAt(i);
				else
					ranges[i] = new Range(m.LeftColumn, newTop, m.RightColumn, newBottom, m.Style);
			}
		}

		private void Renumber()
		{
			for (int i = 0; i < _rows.Count; i++)
				_rows[i]._index = i;
		}

		private void TrimMerges()
		{
			_merges.RemoveAll(m => m.RightColumn >= MaxColumns || m.BottomRow >= MaxRows);
			_columnHeaders.Merges.RemoveAll(m => m.RightColumn >= MaxColumns);
		}

		/// <summary>
		/// Fits <paramref name="range"/> to the sheet: open columns of a row range and open rows of a
		/// column range become the whole width or height; the rest is clipped.
		/// </summary>
		internal Range ResolveRange(Range range)
		{
			if (range.IsEmpty)
				return range;
			int left = range.LeftColumn, right = range.RightColumn, top = range.TopRow, bottom = range.BottomRow;
			if (range.Style == RangeStyle.Row && right < 0)
			{
				left = 0;
				right = MaxColumns - 1;
			}
			if (range.Style == RangeStyle.Column && bottom < 0)
			{
				top = 0;
				bottom = MaxRows - 1;
			}
			left = Math.Max(0, left);
			top = Math.Max(0, top);
			right = Math.Min(MaxColumns - 1, right);
			bottom = Math.Min(MaxRows - 1, bottom);
			if (right < left || bottom < top)
				return new Range();
			return new Range(left, top, right, bottom, range.Style);
		}

		private bool IsCell(int column, int row)
		{
			return column >= 0 && row >= 0 && column < _columns.Count && row < _rows.Count;
		}

		private void CheckCell(int column, int row)
		{
			if (column < 0 || column >= _columns.Count)
				throw new ArgumentOutOfRangeException("column");
			if (row < 0 || row >= _rows.Count)
				throw new ArgumentOutOfRangeException("row");
		}

		#endregion

		#region cells

		/// <summary>What the cell holds of its own, created on demand.</summary>
		internal CellData CellDataAt(int column, int row, bool create)
		{
			CheckCell(column, row);
			return _rows[row].GetData(column, create);
		}

		internal object GetCellValue(int column, int row)
		{
			CellData data = CellDataAt(column, row, false);
			return data == null ? null : data.Value;
		}

		internal void SetCellValue(int column, int row, object value)
		{
			if (!IsEditing(column, row))
			{
				UISetValue(column, row, value);
				return;
			}
			CellDataAt(column, row, true).Value = value;
			_editEditor.SetControlText(_editControl, _editEditor.EditText(value));
			Repaint();
		}

		internal string GetCellText(int column, int row)
		{
			if (IsEditing(column, row))
				return _editEditor.ControlText(_editControl);
			return GetEditor(column, row).FormatValue(GetCellValue(column, row), _active.Column == column && _active.Row == row);
		}

		internal void SetCellText(int column, int row, string text)
		{
			if (IsEditing(column, row))
			{
				_editEditor.SetControlText(_editControl, text ?? string.Empty);
				return;
			}
			UISetValue(column, row, GetEditor(column, row).ParseText(text));
		}

		/// <summary>Editor that applies to the cell: its own, else its row's, else its column's.</summary>
		internal GridEditor GetEditor(int column, int row)
		{
			CellData data = CellDataAt(column, row, false);
			if (data != null && data.Editor != null)
				return data.Editor;
			return _rows[row].Editor ?? _columns[column].Editor ?? _defaultEditor;
		}

		internal void SetCellEditor(int column, int row, GridEditor editor)
		{
			if (IsEditing(column, row) && !ReferenceEquals(editor, _editEditor))
				AbortEdit();
			CellDataAt(column, row, true).Editor = editor;
			Repaint();
		}

		internal bool IsCellEnabled(int column, int row)
		{
			CellData data = CellDataAt(column, row, false);
			return (data == null || data.Enabled != false) && _rows[row].Enabled && _columns[column].Enabled;
		}

		internal bool IsCellLocked(int column, int row)
		{
			CellData data = CellDataAt(column, row, false);
			return data != null && data.Lock.HasValue ? data.Lock.Value : _columns[column].Lock;
		}

		/// <summary>Whether the user may change the cell: enabled, and not locked on a protected sheet.</summary>
		internal bool CanChange(int column, int row)
		{
			return IsCellEnabled(column, row) && !(_protect && IsCellLocked(column, row));
		}

		/// <summary>
		/// Reads the value, the text or the editor of the cell at <paramref name="position"/>.
		/// </summary>
		public object GetCellInfo(Position position, CellInfo cellInfo)
		{
			return GetCellInfo(position.Column, position.Row, cellInfo);
		}

		/// <summary>
		/// Reads the value, the text or the editor of the cell at (<paramref name="column"/>, <paramref name="row"/>).
		/// </summary>
		public object GetCellInfo(int column, int row, CellInfo cellInfo)
		{
			CheckCell(column, row);
			switch (cellInfo)
			{
				case CellInfo.Value:
					return GetCellValue(column, row);
				case CellInfo.Text:
					return GetCellText(column, row);
				default:
					return GetEditor(column, row);
			}
		}

		/// <summary>
		/// Writes the value, the text (the value it stands for) or the editor of the cell at
		/// <paramref name="position"/>.
		/// </summary>
		public void SetCellInfo(Position position, CellInfo cellInfo, object value)
		{
			CheckCell(position.Column, position.Row);
			switch (cellInfo)
			{
				case CellInfo.Value:
					SetCellValue(position.Column, position.Row, value);
					break;
				case CellInfo.Text:
					SetCellText(position.Column, position.Row, value == null ? null : value.ToString());
					break;
				default:
					SetCellEditor(position.Column, position.Row, (GridEditor)value);
					break;
			}
		}

		/// <summary>Cell that the Cell* properties work on (the top left of <see cref="CellRange"/>).</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Position CellPosition
		{
			get { return new Position(_cellRange.LeftColumn, _cellRange.TopRow); }
			set { _cellRange = new Range(value.Column, value.Row, value.Column, value.Row); }
		}

		/// <summary>Cells that the Cell* setters work on.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Range CellRange
		{
			get { return _cellRange; }
			set { _cellRange = value.IsEmpty ? value : ResolveRange(value); }
		}

		/// <summary>Value of <see cref="CellPosition"/>; setting it sets every cell of <see cref="CellRange"/>.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object CellValue
		{
			get { return GetCellValue(CellPosition.Column, CellPosition.Row); }
			set { ForCellRange((c, r) => SetCellValue(c, r, value)); }
		}

		/// <summary>Editor of <see cref="CellPosition"/>; setting it sets every cell of <see cref="CellRange"/>.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public GridEditor CellEditor
		{
			get { return GetEditor(CellPosition.Column, CellPosition.Row); }
			set { ForCellRange((c, r) => SetCellEditor(c, r, value)); }
		}

		/// <summary>Whether <see cref="CellPosition"/> is enabled; setting it sets every cell of <see cref="CellRange"/>.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool CellEnabled
		{
			get { return IsCellEnabled(CellPosition.Column, CellPosition.Row); }
			set { ForCellRange((c, r) => CellDataAt(c, r, true).Enabled = value); }
		}

		/// <summary>Whether <see cref="CellPosition"/> is locked; setting it sets every cell of <see cref="CellRange"/>.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool CellLock
		{
			get { return IsCellLocked(CellPosition.Column, CellPosition.Row); }
			set { ForCellRange((c, r) => CellDataAt(c, r, true).Lock = value); }
		}

		/// <summary>Text colour of <see cref="CellPosition"/>; setting it sets every cell of <see cref="CellRange"/>.</summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Color CellForeColor
		{
			get
			{
				CellData data = CellDataAt(CellPosition.Column, CellPosition.Row, false);
				return data == null || data.ForeColor.IsEmpty ? ForeColor : data.ForeColor;
			}
			set { ForCellRange((c, r) => CellDataAt(c, r, true).ForeColor = value); }
		}

		private void ForCellRange(Action<int, int> action)
		{
			Range range = _cellRange;
			if (range.IsEmpty)
				return;
			for (int r = range.TopRow; r <= range.BottomRow; r++)
			{
				for (int c = range.LeftColumn; c <= range.RightColumn; c++)
				{
					if (IsCell(c, r))
						action(c, r);
				}
			}
			Repaint();
		}

		/// <summary>
		/// Copies the cells of <paramref name="range"/> so that its top left lands on
		/// <paramref name="position"/>; <paramref name="mode"/> says what is carried.
		/// </summary>
		public void Copy(Range range, Position position, DataTransferMode mode)
		{
			range = ResolveRange(range);
			if (range.IsEmpty)
				return;
			AbortEdit();
			CellData[,] source = new CellData[range.ColumnCount, range.RowCount];
			for (int r = 0; r < range.RowCount; r++)
			{
				for (int c = 0; c < range.ColumnCount; c++)
				{
					CellData data = CellDataAt(range.LeftColumn + c, range.TopRow + r, false);
					CellData copy = data == null ? new CellData() : data.Copy();
					if (mode == DataTransferMode.CopyValueAsText)
					{
						string text = GetCellText(range.LeftColumn + c, range.TopRow + r);
						copy.Value = text.Length == 0 ? null : text;
					}
					source[c, r] = copy;
				}
			}
			for (int r = 0; r < range.RowCount; r++)
			{
				for (int c = 0; c < range.ColumnCount; c++)
				{
					int column = position.Column + c;
					int row = position.Row + r;
					if (IsCell(column, row))
						Transfer(source[c, r], CellDataAt(column, row, true), mode);
				}
			}
			Repaint();
		}

		/// <summary>Carries what <paramref name="mode"/> names from <paramref name="from"/> to <paramref name="to"/>.</summary>
		private static void Transfer(CellData from, CellData to, DataTransferMode mode)
		{
			switch (mode)
			{
				case DataTransferMode.Note:
					return;
				case DataTransferMode.Value:
				case DataTransferMode.ValueOnly:
				case DataTransferMode.ValuesAndFormulas:
				case DataTransferMode.CopyValueAsText:
					to.Value = from.Value;
					return;
			}
			if (mode != DataTransferMode.NoValue)
				to.Value = from.Value;
			to.Editor = from.Editor;
			to.Enabled = from.Enabled;
			to.Lock = from.Lock;
			to.ForeColor = from.ForeColor;
			to.Tag = from.Tag;
		}

		/// <summary>Clears what <paramref name="mode"/> names from the cells of <paramref name="range"/>.</summary>
		public void Clear(Range range, DataTransferMode mode)
		{
			range = ResolveRange(range);
			if (range.IsEmpty)
				return;
			AbortEdit();
			for (int r = range.TopRow; r <= range.BottomRow; r++)
			{
				for (int c = range.LeftColumn; c <= range.RightColumn; c++)
				{
					CellData data = CellDataAt(c, r, false);
					if (data != null)
						Transfer(new CellData(), data, mode);
				}
			}
			Repaint();
		}

		#endregion

		#region sort

		/// <summary>
		/// Sorts the rows by the keys in order (keys with <see cref="SortOrder.None"/> are left out).
		/// Rows move whole: values, cell settings, header captions and row settings. Rows whose keys
		/// compare equal keep their order.
		/// </summary>
		public void Sort(SortItem[] sortItems)
		{
			List<SortItem> keys = sortItems.Where(i => i != null && i.Order != SortOrder.None && i.Key >= 0 && i.Key < MaxColumns).ToList();
			if (keys.Count == 0 || _rows.Count < 2)
				return;
			AbortEdit();
			Row[] rows = _rows.ToArray();
			int[] order = Enumerable.Range(0, rows.Length).ToArray();
			Array.Sort(order, (a, b) =>
			{
				if (a == b)
					return 0;
				foreach (SortItem key in keys)
				{
					CellData x = rows[a].GetData(key.Key, false);
					CellData y = rows[b].GetData(key.Key, false);
					int result = key.Comparer.Compare(x == null ? null : x.Value, y == null ? null : y.Value);
					if (result != 0)
						return key.Order == SortOrder.Descending ? -result : result;
				}
				return a.CompareTo(b);
			});
			_rows.Clear();
			foreach (int i in order)
				_rows.Add(rows[i]);
			Renumber();
			Repaint();
		}

		#endregion

		#region selection

		/// <summary>Cell that has the focus, or <c>null</c> when the sheet has no cells.</summary>
		[Browsable(false)]
		public Cell ActiveCell
		{
			get { return IsCell(_active.Column, _active.Row) ? new Cell(this, _active.Column, _active.Row) : null; }
		}

		/// <summary>
		/// Position of the active cell ((-1, -1) when the sheet has no cells). Setting it moves the
		/// focus there and selects that cell; a position outside the sheet is ignored.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Position ActivePosition
		{
			get { return _active; }
			set { MoveActive(value, false, false); }
		}

		/// <summary>
		/// The selected blocks; with <see cref="BlocksType.Row"/> or <see cref="BlocksType.Column"/> only
		/// those selected as whole rows or whole columns.
		/// </summary>
		public Range[] GetBlocks(BlocksType blocksType)
		{
			List<Range> result = new List<Range>();
			foreach (Range block in _blocks)
			{
				switch (blocksType)
				{
					case BlocksType.Row:
						if (block.Style == RangeStyle.Row)
							result.Add(block);
						break;
					case BlocksType.Column:
						if (block.Style == RangeStyle.Column)
							result.Add(block);
						break;
					default:
						result.Add(block);
						break;
				}
			}
			return result.ToArray();
		}

		/// <summary>Selects <paramref name="range"/> as the only block; the active cell moves into it.</summary>
		public void UIReSelection(Range range)
		{
			range = ResolveRange(range);
			if (range.IsEmpty)
				return;
			if (!range.Contains(_active.Column, _active.Row))
				MoveActive(new Position(range.LeftColumn, range.TopRow), false, false);
			_blocks.Clear();
			_blocks.Add(range);
			_anchor = new Position(range.LeftColumn, range.TopRow);
			Repaint();
		}

		/// <summary>
		/// Moves the active cell to <paramref name="position"/>, ending an edit first. With
		/// <paramref name="extend"/> the last block grows from the anchor to the position; with
		/// <paramref name="addBlock"/> a new block is added; else the cell becomes the only block.
		/// Returns <c>false</c> when the position is outside or the edit could not end.
		/// </summary>
		internal bool MoveActive(Position position, bool extend, bool addBlock)
		{
			if (!IsCell(position.Column, position.Row))
				return false;
			if (EditState && !EndEdit(true))
				return false;
			bool moved = position != _active;
			if (moved)
			{
				if (IsCell(_active.Column, _active.Row))
					OnLeaveCell(new LeaveCellEventArgs());
				OnEnteringCell(new EnteringCellEventArgs(position));
				_active = position;
			}
			if (extend && _blocks.Count > 0 && IsCell(_anchor.Column, _anchor.Row))
				_blocks[_blocks.Count - 1] = new Range(_anchor.Column, _anchor.Row, position.Column, position.Row);
			else
			{
				if (!addBlock)
					_blocks.Clear();
				_blocks.Add(new Range(position.Column, position.Row, position.Column, position.Row));
				_anchor = position;
			}
			EnsureVisible(position);
			Repaint();
			if (moved)
				OnEnteredCell(EventArgs.Empty);
			return true;
		}

		/// <summary>Keeps the active cell and the blocks inside the sheet.</summary>
		private void ClampSelection()
		{
			if (_columns.Count == 0 || _rows.Count == 0)
			{
				_active = new Position(-1, -1);
				_anchor = _active;
				_blocks.Clear();
				return;
			}
			_active = new Position(Math.Min(Math.Max(_active.Column, 0), _columns.Count - 1), Math.Min(Math.Max(_active.Row, 0), _rows.Count - 1));
			for (int i = _blocks.Count - 1; i >= 0; i--)
			{
				Range block = ResolveRange(_blocks[i]);
				if (block.IsEmpty)
					_blocks.RemoveAt(i);
				else
					_blocks[i] = block;
			}
			if (_blocks.Count == 0)
			{
				_blocks.Add(new Range(_active.Column, _active.Row, _active.Column, _active.Row));
				_anchor = _active;
			}
			if (!IsCell(_anchor.Column, _anchor.Row))
				_anchor = _active;
		}

		/// <summary>Whether the cell is inside a selected block.</summary>
		internal bool IsSelected(int column, int row)
		{
			foreach (Range block in _blocks)
			{
				if (block.Contains(column, row))
					return true;
			}
			return false;
		}

		#endregion

		#region settings

		/// <summary>Whether locked cells are kept from being changed.</summary>
		[DefaultValue(true)]
		public bool Protect
		{
			get { return _protect; }
			set
			{
				_protect = value;
				Repaint();
			}
		}

		/// <summary>Text colour of disabled cells.</summary>
		public Color DisabledForeColor
		{
			get { return _disabledForeColor; }
			set
			{
				_disabledForeColor = value;
				Repaint();
			}
		}

		/// <summary>Whether the sheet paints; turn it off while changing many cells.</summary>
		[DefaultValue(true)]
		public bool Redraw
		{
			get { return _redraw; }
			set
			{
				_redraw = value;
				if (value)
					LayoutChanged();
			}
		}

		/// <summary>Whether formulas are recalculated (the stand-in has none; the flag is only kept).</summary>
		[DefaultValue(true)]
		public bool AutoCalculate
		{
			get { return _autoCalculate; }
			set { _autoCalculate = value; }
		}

		/// <summary>Whether editors are converted when the sheet is restyled (only kept by the stand-in).</summary>
		[DefaultValue(true)]
		public bool TransformEditor
		{
			get { return _transformEditor; }
			set { _transformEditor = value; }
		}

		/// <summary>Whether cut, copy and paste work (keys and UI* methods).</summary>
		[DefaultValue(true)]
		public bool AllowClipboard
		{
			get { return _allowClipboard; }
			set { _allowClipboard = value; }
		}

		/// <summary>What copy to the clipboard carries: values (the value modes) or display texts.</summary>
		[DefaultValue(DataTransferMode.Normal)]
		public DataTransferMode ClipMode
		{
			get { return _clipMode; }
			set { _clipMode = value; }
		}

		/// <summary>Whether the text is selected when editing starts (else the caret goes to the end).</summary>
		[DefaultValue(true)]
		public bool HighlightEditText
		{
			get { return _highlightEditText; }
			set { _highlightEditText = value; }
		}

		/// <summary>Turns painting off until the matching <see cref="EndUpdate"/>.</summary>
		public void BeginUpdate()
		{
			if (_updateCount++ == 0)
			{
				_updateRedraw = _redraw;
				_redraw = false;
			}
		}

		/// <summary>Ends a <see cref="BeginUpdate"/>; the outermost one restores painting.</summary>
		public void EndUpdate()
		{
			if (_updateCount == 0)
				return;
			if (--_updateCount == 0)
				Redraw = _updateRedraw;
		}

		/// <summary>Designer initialization: painting stays off until <see cref="ISupportInitialize.EndInit"/>.</summary>
		void ISupportInitialize.BeginInit()
		{
			BeginUpdate();
		}

		/// <summary>Ends the designer initialization begun by <see cref="ISupportInitialize.BeginInit"/>.</summary>
		void ISupportInitialize.EndInit()
		{
			EndUpdate();
		}

		internal int DefaultColumnWidth
		{
			get { return 80; }
		}

		internal int DefaultRowHeight
		{
			get { return Math.Max(20, Font.Height + 6); }
		}

		#endregion
	}
}
