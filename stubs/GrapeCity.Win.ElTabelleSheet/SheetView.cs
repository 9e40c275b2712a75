// Stand-in for GrapeCity ElTabelleSheet: the sheet control; this part holds the layout, painting,
// scrolling, hit testing, mouse handling, header menus and autofit.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GrapeCity.Win.ElTabelleSheet.Editors;

namespace GrapeCity.Win.ElTabelleSheet
{
	public partial class Sheet
	{
		/// <summary>
		/// Lays out and paints the grid from the first scrolled row and column, giving hidden
		/// columns and hidden or filtered-out rows zero size, and HitTest maps a point back to a
		/// cell, merged block or header cell. Scroll bars, EnsureVisible and the wheel all move the
		/// view through ScrollTo, which clamps the position, moves the edit control, repaints and
		/// raises OnScroll. A left or right press selects cells, columns, rows or the sheet, or a
		/// left press on an edge starts a resize; _dragMode then steers the mouse moves and the
		/// release. Header drop-downs open a sort and one-value filter menu.
		/// </summary>
		private enum DragMode
		{
			None,
			Cells,
			Rows,
			Columns,
			ColumnWidth,
			RowHeight,
			HeaderRowHeight,
			HeaderColumnWidth,
		}

		private const int ResizeZone = 3;
		private const int DropButtonWidth = 14;

		private readonly HScrollBar _hScroll = new HScrollBar();
		private readonly VScrollBar _vScroll = new VScrollBar();
		private readonly Dictionary<int, string> _filters = new Dictionary<int, string>();
		private int _firstColumn;
		private int _firstRow;
		private DragMode _dragMode;
		private int _dragIndex;
		private int _dragOrigin;
		private int _dragSize;
		private Point _downPoint;
		private Position _downCell = new Position(-1, -1);
		private int _downHeaderRow = -1;
		private bool _dragged;

		private void InitializeView()
		{
			_hScroll.Dock = DockStyle.Bottom;
			_vScroll.Dock = DockStyle.Right;
			_hScroll.Visible = false;
			_vScroll.Visible = false;
			_hScroll.TabStop = false;
			_vScroll.TabStop = false;
			_hScroll.ValueChanged += delegate { ScrollTo(_firstRow, _hScroll.Value); };
			_vScroll.ValueChanged += delegate { ScrollTo(_vScroll.Value, _firstColumn); };
			Controls.Add(_vScroll);
			Controls.Add(_hScroll);
		}

		#region layout

		/// <summary>Repaints when painting is on.</summary>
		internal void Repaint()
		{
			if (_redraw)
				Invalidate();
		}

		/// <summary>Sizes changed: scroll bars, edit control and picture follow.</summary>
		internal void LayoutChanged()
		{
			if (!_redraw)
				return;
			UpdateScrollBars();
			PlaceEditControl();
			Invalidate();
		}

		protected override void OnResize(EventArgs e)
		{
			base.OnResize(e);
			LayoutChanged();
		}

		protected override void OnFontChanged(EventArgs e)
		{
			base.OnFontChanged(e);
			LayoutChanged();
		}

		private int RowHeaderWidth
		{
			get { return _rowHeaders.Sizes.Sum(); }
		}

		private int ColumnHeaderHeight
		{
			get { return _columnHeaders.Sizes.Sum(); }
		}

		/// <summary>Part of the client area that shows cells.</summary>
		private Rectangle CellArea
		{
			get
			{
				int right = ClientSize.Width - (_vScroll.Visible ? _vScroll.Width : 0);
				int bottom = ClientSize.Height - (_hScroll.Visible ? _hScroll.Height : 0);
				return Rectangle.FromLTRB(RowHeaderWidth, ColumnHeaderHeight, Math.Max(RowHeaderWidth, right), Math.Max(ColumnHeaderHeight, bottom));
			}
		}

		private bool IsRowShown(int row)
		{
			if (_rows[row].Hidden)
				return false;
			foreach (KeyValuePair<int, string> filter in _filters)
			{
				if (filter.Key < MaxColumns && GetCellText(filter.Key, row) != filter.Value)
					return false;
			}
			return true;
		}

		private int ColumnWidthOf(int column)
		{
			return _columns[column].Hidden ? 0 : _columns[column].Width;
		}

		private int RowHeightOf(int row)
		{
			return IsRowShown(row) ? _rows[row].Height : 0;
		}

		/// <summary>Left edge of a column (columns left of the scroll position lie before the cell area).</summary>
		private int ColumnX(int column)
		{
			int x = RowHeaderWidth;
			if (column >= _firstColumn)
			{
				for (int c = _firstColumn; c < column; c++)
					x += ColumnWidthOf(c);
			}
			else
			{
				for (int c = column; c < _firstColumn; c++)
					x -= ColumnWidthOf(c);
			}
			return x;
		}

		/// <summary>Top edge of a row (rows above the scroll position lie before the cell area).</summary>
		private int RowY(int row)
		{
			int y = ColumnHeaderHeight;
			if (row >= _firstRow)
			{
				for (int r = _firstRow; r < row; r++)
					y += RowHeightOf(r);
			}
			else
			{
				for (int r = row; r < _firstRow; r++)
					y -= RowHeightOf(r);
			}
			return y;
		}

		/// <summary>Bounds of a cell, or of the merged block that holds it.</summary>
		private Rectangle CellBounds(int column, int row)
		{
			Range merge = MergeAt(_merges, column, row);
			if (merge.IsEmpty)
				return new Rectangle(ColumnX(column), RowY(row), ColumnWidthOf(column), RowHeightOf(row));
			int x = ColumnX(merge.LeftColumn);
			int y = RowY(merge.TopRow);
			return Rectangle.FromLTRB(x, y, ColumnX(merge.RightColumn) + ColumnWidthOf(merge.RightColumn), RowY(merge.BottomRow) + RowHeightOf(merge.BottomRow));
		}

		private int ColumnAt(int x)
		{
			if (x < RowHeaderWidth)
				return -1;
			int left = RowHeaderWidth;
			for (int c = _firstColumn; c < MaxColumns; c++)
			{
				int width = ColumnWidthOf(c);
				if (width > 0 && x < left + width)
					return c;
				left += width;
			}
			return -1;
		}

		private int RowAt(int y)
		{
			if (y < ColumnHeaderHeight)
				return -1;
			int top = ColumnHeaderHeight;
			for (int r = _firstRow; r < MaxRows; r++)
			{
				int height = RowHeightOf(r);
				if (height > 0 && y < top + height)
					return r;
				top += height;
			}
			return -1;
		}

		private static int IndexAt(List<int> sizes, int offset)
		{
			int start = 0;
			for (int i = 0; i < sizes.Count; i++)
			{
				if (offset < start + sizes[i])
					return i;
				start += sizes[i];
			}
			return -1;
		}

		/// <summary>
		/// Finds the part of the sheet under <paramref name="point"/> and the cell there (for headers:
		/// header column and header row; for column headers the column is the sheet column, for row
		/// headers the row is the sheet row).
		/// </summary>
		public SheetArea HitTest(Point point, out Range range)
		{
			range = new Range();
			Rectangle area = CellArea;
			if (point.X < 0 || point.Y < 0 || point.X >= area.Right || point.Y >= area.Bottom)
				return SheetArea.None;
			int headerRow = IndexAt(_columnHeaders.Sizes, point.Y);
			int headerColumn = IndexAt(_rowHeaders.Sizes, point.X);
			if (point.Y < ColumnHeaderHeight)
			{
				if (point.X < RowHeaderWidth)
				{
					if (headerColumn < 0 || headerRow < 0)
						return SheetArea.None;
					range = new Range(headerColumn, headerRow, headerColumn, headerRow);
					return SheetArea.CornerHeaders;
				}
				int column = ColumnAt(point.X);
				if (column < 0 || headerRow < 0)
					return SheetArea.None;
				range = new Range(column, headerRow, column, headerRow);
				return SheetArea.ColumnHeaders;
			}
			int row = RowAt(point.Y);
			if (row < 0)
				return SheetArea.None;
			if (point.X < RowHeaderWidth)
			{
				if (headerColumn < 0)
					return SheetArea.None;
				range = new Range(headerColumn, row, headerColumn, row);
				return SheetArea.RowHeaders;
			}
			int cellColumn = ColumnAt(point.X);
			if (cellColumn < 0)
				return SheetArea.None;
			Range merge = MergeAt(_merges, cellColumn, row);
			range = merge.IsEmpty ? new Range(cellColumn, row, cellColumn, row) : merge;
			return SheetArea.Cells;
		}

		#endregion

		#region scrolling

		private void UpdateScrollBars()
		{
			if (!IsHandleCreated && Parent == null)
				return;
			int totalHeight = 0;
			for (int r = 0; r < MaxRows; r++)
				totalHeight += RowHeightOf(r);
			int totalWidth = 0;
			for (int c = 0; c < MaxColumns; c++)
				totalWidth += ColumnWidthOf(c);
			int availableHeight = ClientSize.Height - ColumnHeaderHeight;
			int availableWidth = ClientSize.Width - RowHeaderWidth;
			bool vertical = totalHeight > availableHeight;
			bool horizontal = totalWidth > availableWidth - (vertical ? _vScroll.Width : 0);
			vertical = totalHeight > availableHeight - (horizontal ? _hScroll.Height : 0);
			_vScroll.Visible = vertical && MaxRows > 0;
			_hScroll.Visible = horizontal && MaxColumns > 0;
			if (_vScroll.Visible)
			{
				_vScroll.Maximum = Math.Max(0, MaxRows - 1);
				_vScroll.LargeChange = Math.Max(1, VisibleCount(availableHeight, DefaultRowHeight));
				_vScroll.Value = Math.Min(_firstRow, _vScroll.Maximum);
			}
			else if (_firstRow != 0)
				ScrollTo(0, _firstColumn);
			if (_hScroll.Visible)
			{
				_hScroll.Maximum = Math.Max(0, MaxColumns - 1);
				_hScroll.LargeChange = Math.Max(1, VisibleCount(availableWidth, DefaultColumnWidth));
				_hScroll.Value = Math.Min(_firstColumn, _hScroll.Maximum);
			}
			else if (_firstColumn != 0)
				ScrollTo(_firstRow, 0);
		}

		private static int VisibleCount(int space, int size)
		{
			return size <= 0 ? 1 : space / size;
		}

		/// <summary>Makes <paramref name="row"/> and <paramref name="column"/> the first scrolled row and column.</summary>
		private void ScrollTo(int row, int column)
		{
			row = Math.Max(0, Math.Min(row, Math.Max(0, MaxRows - 1)));
			column = Math.Max(0, Math.Min(column, Math.Max(0, MaxColumns - 1)));
			if (row == _firstRow && column == _firstColumn)
				return;
			_firstRow = row;
			_firstColumn = column;
			if (_vScroll.Visible && _vScroll.Value != row && row <= _vScroll.Maximum)
				_vScroll.Value = row;
			if (_hScroll.Visible && _hScroll.Value != column && column <= _hScroll.Maximum)
				_hScroll.Value = column;
			PlaceEditControl();
			Repaint();
			OnScroll(this, EventArgs.Empty);
		}

		/// <summary>Scrolls so that the cell is inside the cell area.</summary>
		private void EnsureVisible(Position position)
		{
			if (!IsCell(position.Column, position.Row))
				return;
			Rectangle area = CellArea;
			int row = _firstRow;
			int column = _firstColumn;
			if (position.Row < row)
				row = position.Row;
			else
			{
				while (row < position.Row && RowY(position.Row) + RowHeightOf(position.Row) - Offset(row, true) > area.Bottom)
					row++;
			}
			if (position.Column < column)
				column = position.Column;
			else
			{
				while (column < position.Column && ColumnX(position.Column) + ColumnWidthOf(position.Column) - Offset(column, false) > area.Right)
					column++;
			}
			ScrollTo(row, column);
		}

		/// <summary>Pixels between the current first row (column) and <paramref name="index"/>.</summary>
		private int Offset(int index, bool rows)
		{
			int size = 0;
			int first = rows ? _firstRow : _firstColumn;
			for (int i = first; i < index; i++)
				size += rows ? RowHeightOf(i) : ColumnWidthOf(i);
			return size;
		}

		protected override void OnMouseWheel(MouseEventArgs e)
		{
			base.OnMouseWheel(e);
			int rows = e.Delta / 120 * SystemInformation.MouseWheelScrollLines;
			ScrollTo(_firstRow - rows, _firstColumn);
		}

		#endregion

		#region painting

		protected override void OnPaint(PaintEventArgs e)
		{
			base.OnPaint(e);
			if (!_redraw)
				return;
			Graphics g = e.Graphics;
			Rectangle area = CellArea;
			g.SetClip(area);
			PaintCells(g, area);
			g.ResetClip();
			PaintColumnHeaders(g, area);
			PaintRowHeaders(g, area);
			PaintCorner(g);
		}

		private void PaintCells(Graphics g, Rectangle area)
		{
			HashSet<Range> painted = new HashSet<Range>();
			using (Pen grid = new Pen(SystemColors.ControlLight))
			using (Brush selection = new SolidBrush(Color.FromArgb(60, SystemColors.Highlight)))
			{
				int y = area.Top;
				for (int r = _firstRow; r < MaxRows && y < area.Bottom; r++)
				{
					int height = RowHeightOf(r);
					if (height == 0)
						continue;
					int x = area.Left;
					for (int c = _firstColumn; c < MaxColumns && x < area.Right; c++)
					{
						int width = ColumnWidthOf(c);
						if (width == 0)
							continue;
						Range merge = MergeAt(_merges, c, r);
						Rectangle bounds = new Rectangle(x, y, width, height);
						int column = c, row = r;
						if (!merge.IsEmpty)
						{
							if (!painted.Add(merge))
							{
								x += width;
								continue;
							}
							bounds = CellBounds(c, r);
							column = merge.LeftColumn;
							row = merge.TopRow;
						}
						PaintCell(g, bounds, column, row);
						if (IsSelected(column, row) && !(column == _active.Column && row == _active.Row))
							g.FillRectangle(selection, bounds);
						g.DrawLine(grid, bounds.Right - 1, bounds.Top, bounds.Right - 1, bounds.Bottom - 1);
						g.DrawLine(grid, bounds.Left, bounds.Bottom - 1, bounds.Right - 1, bounds.Bottom - 1);
						x += width;
					}
					y += height;
				}
			}
			if (IsCell(_active.Column, _active.Row) && Focused)
			{
				Rectangle active = CellBounds(_active.Column, _active.Row);
				using (Pen pen = new Pen(SystemColors.WindowText, 2))
				{
					g.DrawRectangle(pen, active.X + 1, active.Y + 1, Math.Max(0, active.Width - 2), Math.Max(0, active.Height - 2));
				}
			}
		}

		private void PaintCell(Graphics g, Rectangle bounds, int column, int row)
		{
			if (IsEditing(column, row))
				return;
			GridEditor editor = GetEditor(column, row);
			object value = GetCellValue(column, row);
			string text = editor.FormatValue(value, column == _active.Column && row == _active.Row);
			CellData data = CellDataAt(column, row, false);
			Color fore = !IsCellEnabled(column, row) ? _disabledForeColor : (data != null && !data.ForeColor.IsEmpty ? data.ForeColor : ForeColor);
			editor.Paint(g, bounds, text, value, Font, fore, _columns[column].AlignHorizontal);
		}

		private void PaintHeaderCell(Graphics g, Rectangle bounds, string text, Font font, bool selected)
		{
			g.FillRectangle(selected ? SystemBrushes.ControlLight : SystemBrushes.Control, bounds);
			ControlPaint.DrawBorder3D(g, bounds, Border3DStyle.Etched, Border3DSide.Right | Border3DSide.Bottom);
			GridEditor.DrawText(g, bounds, text, font, SystemColors.ControlText, AlignHorizontal.Center, false);
		}

		private void PaintColumnHeaders(Graphics g, Rectangle area)
		{
			g.SetClip(Rectangle.FromLTRB(area.Left, 0, area.Right, area.Top));
			HashSet<Range> painted = new HashSet<Range>();
			int y = 0;
			for (int hr = 0; hr < _columnHeaders.Sizes.Count; hr++)
			{
				int height = _columnHeaders.Sizes[hr];
				for (int c = _firstColumn, x = area.Left; c < MaxColumns && x < area.Right; c++)
				{
					int width = ColumnWidthOf(c);
					if (width == 0)
						continue;
					Rectangle bounds = new Rectangle(x, y, width, height);
					int column = c, headerRow = hr;
					Range merge = MergeAt(_columnHeaders.Merges, c, hr);
					if (!merge.IsEmpty)
					{
						x += width;
						if (!painted.Add(merge))
							continue;
						column = merge.LeftColumn;
						headerRow = merge.TopRow;
						bounds = Rectangle.FromLTRB(ColumnX(merge.LeftColumn), HeaderOffset(_columnHeaders.Sizes, merge.TopRow),
							ColumnX(merge.RightColumn) + ColumnWidthOf(merge.RightColumn), HeaderOffset(_columnHeaders.Sizes, merge.BottomRow + 1));
					}
					else
						x += width;
					string caption = _columnHeaders[column, headerRow].Caption;
					if (caption.Length == 0 && _columnHeaders.Sizes.Count == 1)
						caption = ColumnLetters(column);
					bool selected = _blocks.Any(b => column >= b.LeftColumn && column <= b.RightColumn);
					PaintHeaderCell(g, bounds, caption, _columnHeaders.Font, selected);
					HeaderDropDown drop = _columnHeaders[column, headerRow].DropDown;
					if (drop != null && (drop.EnableAutoFilter || drop.EnableAutoSort))
						ControlPaint.DrawComboButton(g, DropButtonBounds(bounds), _filters.ContainsKey(column) ? ButtonState.Checked : ButtonState.Normal);
				}
				y += height;
			}
			g.ResetClip();
		}

		private void PaintRowHeaders(Graphics g, Rectangle area)
		{
			g.SetClip(Rectangle.FromLTRB(0, area.Top, area.Left, area.Bottom));
			HashSet<Range> painted = new HashSet<Range>();
			int y = area.Top;
			for (int r = _firstRow; r < MaxRows && y < area.Bottom; r++)
			{
				int height = RowHeightOf(r);
				if (height == 0)
					continue;
				int x = 0;
				for (int hc = 0; hc < _rowHeaders.Sizes.Count; hc++)
				{
					int width = _rowHeaders.Sizes[hc];
					Range merge = MergeAt(_rowHeaders.Merges, hc, r);
					Rectangle bounds = new Rectangle(x, y, width, height);
					x += width;
					if (!merge.IsEmpty)
					{
						if (!painted.Add(merge))
							continue;
						bounds = Rectangle.FromLTRB(HeaderOffset(_rowHeaders.Sizes, merge.LeftColumn), RowY(merge.TopRow),
							HeaderOffset(_rowHeaders.Sizes, merge.RightColumn + 1), RowY(merge.BottomRow) + RowHeightOf(merge.BottomRow));
					}
					string caption = _rowHeaders[hc, merge.IsEmpty ? r : merge.TopRow].Caption;
					if (caption.Length == 0 && _rowHeaders.Sizes.Count == 1)
						caption = (r + 1).ToString(System.Globalization.CultureInfo.InvariantCulture);
					bool selected = _blocks.Any(b => r >= b.TopRow && r <= b.BottomRow);
					PaintHeaderCell(g, bounds, caption, _rowHeaders.Font, selected);
				}
				if (_rows[r].ErrorText.Length > 0)
				{
					using (Brush brush = new SolidBrush(Color.Red))
					{
						g.FillPolygon(brush, new[] { new Point(1, y + 1), new Point(8, y + 1), new Point(1, y + 8) });
					}
				}
				y += height;
			}
			g.ResetClip();
		}

		private void PaintCorner(Graphics g)
		{
			HashSet<Range> painted = new HashSet<Range>();
			for (int hr = 0, y = 0; hr < _columnHeaders.Sizes.Count; y += _columnHeaders.Sizes[hr], hr++)
			{
				for (int hc = 0, x = 0; hc < _rowHeaders.Sizes.Count; x += _rowHeaders.Sizes[hc], hc++)
				{
					Rectangle bounds = new Rectangle(x, y, _rowHeaders.Sizes[hc], _columnHeaders.Sizes[hr]);
					Range merge = MergeAt(_cornerHeaders.Merges, hc, hr);
					int column = hc, row = hr;
					if (!merge.IsEmpty)
					{
						if (!painted.Add(merge))
							continue;
						column = merge.LeftColumn;
						row = merge.TopRow;
						bounds = Rectangle.FromLTRB(HeaderOffset(_rowHeaders.Sizes, merge.LeftColumn), HeaderOffset(_columnHeaders.Sizes, merge.TopRow),
							HeaderOffset(_rowHeaders.Sizes, merge.RightColumn + 1), HeaderOffset(_columnHeaders.Sizes, merge.BottomRow + 1));
					}
					PaintHeaderCell(g, bounds, _cornerHeaders[column, row].Caption, _cornerHeaders.Font, false);
				}
			}
		}

		private static int HeaderOffset(List<int> sizes, int index)
		{
			int offset = 0;
			for (int i = 0; i < index && i < sizes.Count; i++)
				offset += sizes[i];
			return offset;
		}

		private static Rectangle DropButtonBounds(Rectangle header)
		{
			return new Rectangle(header.Right - DropButtonWidth - 2, header.Top + 2, DropButtonWidth, Math.Max(4, header.Height - 4));
		}

		/// <summary>Column letters of a zero-based index: 0 gives A, 26 gives AA.</summary>
		private static string ColumnLetters(int column)
		{
			string letters = string.Empty;
			for (int n = column + 1; n > 0; n = (n - 1) / 26)
				letters = (char)('A' + (n - 1) % 26) + letters;
			return letters;
		}

		#endregion

		#region mouse

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (!Focused && !(_editControl != null && _editControl.Focused))
				Focus();
			_downPoint = e.Location;
			_dragged = false;
			_downCell = new Position(-1, -1);
			_downHeaderRow = -1;
			if (e.Button != MouseButtons.Left && e.Button != MouseButtons.Right)
				return;
			if (e.Button == MouseButtons.Left && StartResize(e.Location))
				return;
			Range range;
			SheetArea area = HitTest(e.Location, out range);
			bool shift = (ModifierKeys & Keys.Shift) != 0;
			bool control = (ModifierKeys & Keys.Control) != 0;
			switch (area)
			{
				case SheetArea.Cells:
					Position cell = new Position(range.LeftColumn, range.TopRow);
					if (e.Button == MouseButtons.Right && IsSelected(cell.Column, cell.Row))
						return;
					if (!MoveActive(cell, shift, control && !shift))
						return;
					_downCell = cell;
					OnCellNotify(new CellNotifyEventArgs(CellNotifyEvents.MouseDown, cell, EventArgs.Empty));
					if (e.Button == MouseButtons.Left)
					{
						_dragMode = DragMode.Cells;
						GridEditor editor = GetEditor(cell.Column, cell.Row);
						if (editor.IsToggle && !shift && !control)
							UIToggle(cell.Column, cell.Row);
					}
					break;
				case SheetArea.ColumnHeaders:
					HeaderDropDown drop = _columnHeaders[range.LeftColumn, range.TopRow].DropDown;
					if (drop != null && (drop.EnableAutoFilter || drop.EnableAutoSort) &&
						DropButtonBounds(new Rectangle(ColumnX(range.LeftColumn), HeaderOffset(_columnHeaders.Sizes, range.TopRow),
							ColumnWidthOf(range.LeftColumn), _columnHeaders.Sizes[range.TopRow])).Contains(e.Location))
					{
						ShowHeaderMenu(range.LeftColumn, drop, e.Location);
						return;
					}
					if (MaxRows == 0 || !MoveActive(new Position(range.LeftColumn, shift ? _active.Row : _firstRow), shift, control && !shift))
						return;
					SelectLastBlock(RangeStyle.Column);
					_downCell = new Position(range.LeftColumn, -1);
					_downHeaderRow = range.TopRow;
					_dragMode = e.Button == MouseButtons.Left ? DragMode.Columns : DragMode.None;
					break;
				case SheetArea.RowHeaders:
					if (MaxColumns == 0 || !MoveActive(new Position(shift ? _active.Column : FirstShownColumn(), range.TopRow), shift, control && !shift))
						return;
					SelectLastBlock(RangeStyle.Row);
					_dragMode = e.Button == MouseButtons.Left ? DragMode.Rows : DragMode.None;
					break;
				case SheetArea.CornerHeaders:
					if (MaxRows > 0 && MaxColumns > 0 && MoveActive(new Position(FirstShownColumn(), _firstRow), false, false))
					{
						_blocks.Clear();
						_blocks.Add(new Range(0, 0, MaxColumns - 1, MaxRows - 1));
						Repaint();
						if (MaxRows * MaxColumns > 1)
							OnBlockSelected(new BlockSelectedEventArgs());
					}
					break;
			}
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (_dragMode == DragMode.None)
			{
				Cursor = ResizeCursor(e.Location);
				return;
			}
			if (Math.Abs(e.X - _downPoint.X) > 2 || Math.Abs(e.Y - _downPoint.Y) > 2)
				_dragged = true;
			switch (_dragMode)
			{
				case DragMode.ColumnWidth:
					_columns[_dragIndex].Width = Math.Max(ResizeZone, _dragSize + e.X - _dragOrigin);
					break;
				case DragMode.RowHeight:
					_rows[_dragIndex].Height = Math.Max(ResizeZone, _dragSize + e.Y - _dragOrigin);
					break;
				case DragMode.HeaderRowHeight:
					_columnHeaders.GetRow(_dragIndex).Height = Math.Max(ResizeZone, _dragSize + e.Y - _dragOrigin);
					break;
				case DragMode.HeaderColumnWidth:
					int width = Math.Max(ResizeZone, _dragSize + e.X - _dragOrigin);
					if (_rowHeaders.Sizes[_dragIndex] != width)
					{
						_rowHeaders.Sizes[_dragIndex] = width;
						LayoutChanged();
						RaiseRowHeadersColumnWidthChanged(_dragIndex, width);
					}
					break;
				case DragMode.Cells:
				case DragMode.Rows:
				case DragMode.Columns:
					int column = Math.Max(0, ColumnAt(Math.Max(e.X, RowHeaderWidth)));
					int row = Math.Max(0, RowAt(Math.Max(e.Y, ColumnHeaderHeight)));
					if (_dragMode == DragMode.Columns)
						row = MaxRows - 1;
					if (_dragMode == DragMode.Rows)
						column = MaxColumns - 1;
					if (_dragged && _blocks.Count > 0 && IsCell(_anchor.Column, _anchor.Row) && IsCell(column, row))
					{
						Range block = new Range(_anchor.Column, _anchor.Row, column, row);
						if (_dragMode == DragMode.Columns)
							block = new Range(_anchor.Column, 0, column, MaxRows - 1, RangeStyle.Column);
						else if (_dragMode == DragMode.Rows)
							block = new Range(0, _anchor.Row, MaxColumns - 1, row, RangeStyle.Row);
						_blocks[_blocks.Count - 1] = block;
						Repaint();
					}
					break;
			}
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			DragMode mode = _dragMode;
			_dragMode = DragMode.None;
			if (mode == DragMode.Cells || mode == DragMode.Rows || mode == DragMode.Columns)
			{
				Range last = _blocks.Count > 0 ? _blocks[_blocks.Count - 1] : new Range();
				if ((_dragged || mode != DragMode.Cells) && last.RowCount * last.ColumnCount > 1)
					OnBlockSelected(new BlockSelectedEventArgs());
			}
			if (_dragged)
				return;
			if (mode == DragMode.Columns && _downHeaderRow >= 0)
				_columnHeaders.RaiseHeaderClick(_downCell.Column, _downHeaderRow);
			else if (mode == DragMode.Cells && IsCell(_downCell.Column, _downCell.Row))
				OnCellClick(new ClickEventArgs(_downCell.Column, _downCell.Row));
		}

		protected override void OnMouseDoubleClick(MouseEventArgs e)
		{
			base.OnMouseDoubleClick(e);
			Range range;
			if (e.Button == MouseButtons.Left && HitTest(e.Location, out range) == SheetArea.Cells &&
				range.Contains(_active.Column, _active.Row))
				BeginEdit(null);
		}

		private int FirstShownColumn()
		{
			for (int c = _firstColumn; c < MaxColumns; c++)
			{
				if (!_columns[c].Hidden)
					return c;
			}
			return Math.Min(_firstColumn, MaxColumns - 1);
		}

		/// <summary>Widens the last block to whole rows or columns.</summary>
		private void SelectLastBlock(RangeStyle style)
		{
			if (_blocks.Count == 0)
				return;
			Range block = _blocks[_blocks.Count - 1];
			_blocks[_blocks.Count - 1] = style == RangeStyle.Row
				? new Range(0, block.TopRow, MaxColumns - 1, block.BottomRow, RangeStyle.Row)
				: new Range(block.LeftColumn, 0, block.RightColumn, MaxRows - 1, RangeStyle.Column);
			Repaint();
		}

		/// <summary>Edge under the point that can be dragged, as the drag mode, index and start size.</summary>
		private DragMode ResizeTarget(Point point, out int index, out int size)
		{
			index = -1;
			size = 0;
			int headerHeight = ColumnHeaderHeight;
			int headerWidth = RowHeaderWidth;
			if (point.Y < headerHeight && point.X >= headerWidth)
			{
				for (int c = _firstColumn, x = headerWidth; c < MaxColumns && x <= ClientSize.Width; c++)
				{
					x += ColumnWidthOf(c);
					if (ColumnWidthOf(c) > 0 && Math.Abs(point.X - x) <= ResizeZone)
					{
						index = c;
						size = _columns[c].Width;
						return DragMode.ColumnWidth;
					}
				}
			}
			if (point.X < headerWidth && point.Y >= headerHeight)
			{
				for (int r = _firstRow, y = headerHeight; r < MaxRows && y <= ClientSize.Height; r++)
				{
					y += RowHeightOf(r);
					if (RowHeightOf(r) > 0 && Math.Abs(point.Y - y) <= ResizeZone)
					{
						index = r;
						size = _rows[r].Height;
						return DragMode.RowHeight;
					}
				}
			}
			if (point.Y < headerHeight)
			{
				for (int i = 0, y = 0; i < _columnHeaders.Sizes.Count; i++)
				{
					y += _columnHeaders.Sizes[i];
					if (Math.Abs(point.Y - y) <= ResizeZone)
					{
						index = i;
						size = _columnHeaders.Sizes[i];
						return DragMode.HeaderRowHeight;
					}
				}
			}
			if (point.X < headerWidth + ResizeZone)
			{
				for (int i = 0, x = 0; i < _rowHeaders.Sizes.Count; i++)
				{
					x += _rowHeaders.Sizes[i];
					if (Math.Abs(point.X - x) <= ResizeZone)
					{
						index = i;
						size = _rowHeaders.Sizes[i];
						return DragMode.HeaderColumnWidth;
					}
				}
			}
			return DragMode.None;
		}

		private bool StartResize(Point point)
		{
			int index, size;
			DragMode mode = ResizeTarget(point, out index, out size);
			if (mode == DragMode.None)
				return false;
			if (EditState && !EndEdit(true))
				return true;
			_dragMode = mode;
			_dragIndex = index;
			_dragSize = size;
			_dragOrigin = mode == DragMode.ColumnWidth || mode == DragMode.HeaderColumnWidth ? point.X : point.Y;
			_dragged = true;
			return true;
		}

		private Cursor ResizeCursor(Point point)
		{
			int index, size;
			switch (ResizeTarget(point, out index, out size))
			{
				case DragMode.ColumnWidth:
				case DragMode.HeaderColumnWidth:
					return Cursors.VSplit;
				case DragMode.RowHeight:
				case DragMode.HeaderRowHeight:
					return Cursors.HSplit;
				default:
					return Cursors.Default;
			}
		}

		/// <summary>Shows the sort and filter menu of a header drop-down.</summary>
		private void ShowHeaderMenu(int column, HeaderDropDown drop, Point location)
		{
			ContextMenuStrip menu = new ContextMenuStrip();
			if (drop.EnableAutoSort)
			{
				menu.Items.Add("Sort ascending", null, delegate { Sort(new[] { new SortItem(column, SortOrder.Ascending, null) }); });
				menu.Items.Add("Sort descending", null, delegate { Sort(new[] { new SortItem(column, SortOrder.Descending, null) }); });
			}
			if (drop.EnableAutoFilter)
			{
				if (menu.Items.Count > 0)
					menu.Items.Add(new ToolStripSeparator());
				ToolStripMenuItem all = new ToolStripMenuItem("(All)", null, delegate { SetFilter(column, null); });
				all.Checked = !_filters.ContainsKey(column);
				menu.Items.Add(all);
				IEnumerable<string> texts = Enumerable.Range(0, MaxRows).Where(r => !_rows[r].Hidden)
					.Select(r => GetCellText(column, r)).Distinct().OrderBy(t => t, StringComparer.CurrentCulture);
				foreach (string text in texts)
				{
					string value = text;
					ToolStripMenuItem item = new ToolStripMenuItem(text.Length == 0 ? "(Blank)" : text, null, delegate { SetFilter(column, value); });
					string current;
					item.Checked = _filters.TryGetValue(column, out current) && current == text;
					menu.Items.Add(item);
				}
			}
			menu.Closed += delegate { BeginInvoke(new MethodInvoker(menu.Dispose)); };
			menu.Show(this, location);
		}

		/// <summary>Shows only the rows whose text in <paramref name="column"/> is <paramref name="text"/> (all rows for <c>null</c>).</summary>
		private void SetFilter(int column, string text)
		{
			AbortEdit();
			if (text == null)
				_filters.Remove(column);
			else
				_filters[column] = text;
			LayoutChanged();
		}

		#endregion

		#region autofit

		/// <summary>Fits the width of every column to its texts.</summary>
		public void AutofitColumnWidth()
		{
			for (int c = 0; c < MaxColumns; c++)
				AutofitColumnWidth(c);
		}

		/// <summary>Fits the width of <paramref name="column"/> to its header captions and cell texts.</summary>
		public void AutofitColumnWidth(int column)
		{
			if (column < 0 || column >= MaxColumns)
				throw new ArgumentOutOfRangeException("column");
			int width = 0;
			for (int hr = 0; hr < _columnHeaders.MaxRows; hr++)
			{
				Range merge = MergeAt(_columnHeaders.Merges, column, hr);
				if (!merge.IsEmpty && merge.ColumnCount > 1)
					continue;
				string caption = _columnHeaders[column, hr].Caption;
				if (caption.Length > 0)
					width = Math.Max(width, TextRenderer.MeasureText(caption, _columnHeaders.Font).Width + 8);
			}
			for (int r = 0; r < MaxRows; r++)
			{
				Range merge = MergeAt(_merges, column, r);
				if (!IsRowShown(r) || (!merge.IsEmpty && merge.ColumnCount > 1))
					continue;
				string text = GetCellText(column, r);
				int extra = GetEditor(column, r) is CheckBoxEditor ? 20 : 8;
				if (text.Length > 0 || extra > 8)
					width = Math.Max(width, TextRenderer.MeasureText(text, Font).Width + extra);
			}
			if (width > 0)
				_columns[column].Width = width;
		}

		/// <summary>Fits the height of every row to its texts.</summary>
		public void AutofitRowHeight()
		{
			for (int r = 0; r < MaxRows; r++)
				AutofitRowHeight(r);
		}

		/// <summary>Fits the height of <paramref name="row"/> to its cell texts (at least one line).</summary>
		public void AutofitRowHeight(int row)
		{
			if (row < 0 || row >= MaxRows)
				throw new ArgumentOutOfRangeException("row");
			int height = Font.Height + 6;
			for (int c = 0; c < MaxColumns; c++)
			{
				Range merge = MergeAt(_merges, c, row);
				if (_columns[c].Hidden || (!merge.IsEmpty && merge.RowCount > 1))
					continue;
				string text = GetCellText(c, row);
				if (text.Length == 0)
					continue;
				Size size = TextRenderer.MeasureText(text, Font, new Size(Math.Max(1, ColumnWidthOf(c) - 4), int.MaxValue), TextFormatFlags.WordBreak | TextFormatFlags.NoPrefix);
				height = Math.Max(height, size.Height + 6);
			}
			_rows[row].Height = height;
		}

		#endregion
	}
}
