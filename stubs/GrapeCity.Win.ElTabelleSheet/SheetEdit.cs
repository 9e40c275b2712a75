// Stand-in for GrapeCity ElTabelleSheet: the sheet control; this part holds editing, the keyboard,
// short-cuts and the clipboard.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using GrapeCity.Win.ElTabelleSheet.Editors;

namespace GrapeCity.Win.ElTabelleSheet
{
	public partial class Sheet
	{
		/// <summary>Clipboard format of the spreadsheet XML that copy writes.</summary>
		private const string XmlSpreadsheetFormat = "XML Spreadsheet";

		private Control _editControl;
		private GridEditor _editEditor;
		private Position _editPosition = new Position(-1, -1);
		private bool _editVetoed;
		private Range _cutRange;

		#region editing

		/// <summary>
		/// Whether the active cell is being edited. Setting <c>true</c> starts editing; setting
		/// <c>false</c> commits the edit (it stays open when a handler keeps it).
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool EditState
		{
			get { return _editControl != null; }
			set
			{
				if (value)
					BeginEdit(null);
				else if (_editControl != null)
					EndEdit(true);
				else
					_editVetoed = true;
			}
		}

		private bool IsEditing(int column, int row)
		{
			return _editControl != null && _editPosition.Column == column && _editPosition.Row == row;
		}

		/// <summary>
		/// Opens the editor of the active cell; <paramref name="initialText"/> replaces the text when
		/// given. Returns <c>false</c> when the cell cannot be edited.
		/// </summary>
		internal bool BeginEdit(string initialText)
		{
			if (_editControl != null)
				return true;
			if (!IsCell(_active.Column, _active.Row) || !CanChange(_active.Column, _active.Row))
				return false;
			GridEditor editor = GetEditor(_active.Column, _active.Row);
			if (!editor.CanEdit || editor.EditControl != null)
				return false;
			EnsureVisible(_active);
			Control control = editor.BeginEdit(GetCellValue(_active.Column, _active.Row));
			_editControl = control;
			_editEditor = editor;
			_editPosition = _active;
			control.Font = Font;
			control.KeyDown += EditControlKeyDown;
			control.KeyUp += EditControlKeyUp;
			PlaceEditControl();
			Controls.Add(control);
			control.BringToFront();
			control.Focus();
			TextBox box = control as TextBox;
			if (initialText != null)
				editor.SetControlText(control, initialText);
			if (box != null)
			{
				if (initialText == null && _highlightEditText)
					box.SelectAll();
				else
					box.Select(box.TextLength, 0);
			}
			Repaint();
			OnEnterEdit(new EnterEditEventArgs());
			return true;
		}

		/// <summary>
		/// Closes the editor. With <paramref name="commit"/> the typed text becomes the value
		/// (after <see cref="LeaveEdit"/>, the validity check and <see cref="ValueChanging"/>);
		/// returns <c>false</c> when the editor stays open.
		/// </summary>
		internal bool EndEdit(bool commit)
		{
			if (_editControl == null)
				return true;
			Position position = _editPosition;
			if (!commit)
			{
				CloseEditor();
				return true;
			}
			LeaveEditEventArgs leave = new LeaveEditEventArgs();
			OnLeaveEdit(leave);
			if (_editControl == null)
				return true;
			if (leave.Cancel)
			{
				_editControl.Focus();
				return false;
			}
			object value;
			if (!_editEditor.TryParseInput(_editEditor.ControlText(_editControl), out value))
			{
				InvalidEventArgs invalid = new InvalidEventArgs();
				OnCellNotify(new CellNotifyEventArgs(CellNotifyEvents.Invalid, position, invalid));
				if (_editControl == null)
					return true;
				if (invalid.Cancel)
				{
					if (invalid.Restore)
						_editEditor.SetControlText(_editControl, _editEditor.EditText(GetCellValue(position.Column, position.Row)));
					_editControl.Focus();
					return false;
				}
				CloseEditor();
				return true;
			}
			CloseEditor();
			UISetValue(position.Column, position.Row, value);
			return true;
		}

		/// <summary>Closes the editor without any event and without keeping the typed text.</summary>
		private void AbortEdit()
		{
			if (_editControl != null)
				CloseEditor();
		}

		private void CloseEditor()
		{
			Control control = _editControl;
			bool hadFocus = control.ContainsFocus;
			_editControl = null;
			_editEditor.EndEdit();
			_editEditor = null;
			control.KeyDown -= EditControlKeyDown;
			control.KeyUp -= EditControlKeyUp;
			if (hadFocus)
				Focus();
			control.Visible = false;
			Controls.Remove(control);
			// The editor may close from inside one of its own key events; it is disposed once
			// that event is over.
			if (IsHandleCreated)
				BeginInvoke(new MethodInvoker(control.Dispose));
			else
				control.Dispose();
			Repaint();
		}

		private void PlaceEditControl()
		{
			if (_editControl == null)
				return;
			System.Drawing.Rectangle bounds = CellBounds(_editPosition.Column, _editPosition.Row);
			bounds.Inflate(-2, -2);
			_editControl.Bounds = bounds;
		}

		/// <summary>
		/// Sets a value changed by editing or by code: raises <see cref="ValueChanging"/> (which can keep the
		/// old value or set another) and <see cref="ValueChanged"/>; nothing happens when the value
		/// is the same.
		/// </summary>
		private bool UISetValue(int column, int row, object value)
		{
			object old = GetCellValue(column, row);
			if (Equals(old, value))
				return true;
			Position position = new Position(column, row);
			ValueChangingEventArgs changing = new ValueChangingEventArgs(position, value, old);
			OnValueChanging(changing);
			if (changing.Cancel)
			{
				Repaint();
				return false;
			}
			CellDataAt(column, row, true).Value = changing.Value;
			Repaint();
			OnValueChanged(new ValueChangedEventArgs(position));
			return true;
		}

		/// <summary>Turns over the value of a check box or radio group cell as the user's change.</summary>
		private void UIToggle(int column, int row)
		{
			GridEditor editor = GetEditor(column, row);
			if (editor.IsToggle && CanChange(column, row))
				UISetValue(column, row, editor.Toggle(GetCellValue(column, row)));
		}

		/// <summary>Empties the selected cells that the user may change.</summary>
		private void UIClear()
		{
			foreach (Range block in _blocks)
			{
				for (int r = block.TopRow; r <= block.BottomRow; r++)
				{
					for (int c = block.LeftColumn; c <= block.RightColumn; c++)
					{
						GridEditor editor = GetEditor(c, r);
						if (IsCell(c, r) && CanChange(c, r) && (editor.CanEdit || editor.IsToggle))
							UISetValue(c, r, null);
					}
				}
			}
		}

		/// <summary>Raises the drop-open notification and opens the drop-down of the active cell.</summary>
		private void OpenDropDown()
		{
			if (!IsCell(_active.Column, _active.Row))
				return;
			DropOpenEventArgs drop = new DropOpenEventArgs();
			OnCellNotify(new CellNotifyEventArgs(CellNotifyEvents.DropOpen, _active, drop));
			if (drop.Cancel)
				return;
			if (_editControl == null && !BeginEdit(null))
				return;
			_editEditor.OpenDropDown(_editControl);
		}

		protected override void OnLeave(EventArgs e)
		{
			EndEdit(true);
			base.OnLeave(e);
		}

		#endregion

		#region keyboard

		protected override bool IsInputKey(Keys keyData)
		{
			switch (keyData & Keys.KeyCode)
			{
				case Keys.Up:
				case Keys.Down:
				case Keys.Left:
				case Keys.Right:
				case Keys.Home:
				case Keys.End:
				case Keys.PageUp:
				case Keys.PageDown:
				case Keys.Tab:
				case Keys.Enter:
				case Keys.Escape:
					return true;
			}
			return base.IsInputKey(keyData);
		}

		/// <summary>Runs the short-cut bound to the key, if any.</summary>
		protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
		{
			ShortCut shortCut = _shortCuts.Find(keyData);
			if (shortCut != null && IsCell(_active.Column, _active.Row))
			{
				shortCut.RaiseShortCutNotify(this, _active);
				foreach (KeyAction action in shortCut.KeyActions)
					PerformKeyAction(action);
				return true;
			}
			return base.ProcessCmdKey(ref msg, keyData);
		}

		/// <summary>Runs one key action on the active cell.</summary>
		private void PerformKeyAction(KeyAction action)
		{
			switch (action)
			{
				case KeyAction.NextRow:
					MoveBy(0, 1, false);
					break;
				case KeyAction.PrevRow:
					MoveBy(0, -1, false);
					break;
				case KeyAction.EditLeave:
					EndEdit(true);
					break;
				case KeyAction.EditEnter:
					BeginEdit(null);
					break;
				case KeyAction.CancelEdit:
					EndEdit(false);
					break;
			}
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			base.OnKeyDown(e);
			if (e.Handled)
				return;
			e.Handled = _editControl != null ? HandleEditKey(e) : HandleKey(e);
		}

		protected override void OnKeyUp(KeyEventArgs e)
		{
			base.OnKeyUp(e);
			if (_editControl == null && IsCell(_active.Column, _active.Row))
				OnCellNotify(new CellNotifyEventArgs(CellNotifyEvents.KeyUp, _active, e));
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			if (e.Handled || _editControl != null || char.IsControl(e.KeyChar) || !IsCell(_active.Column, _active.Row))
				return;
			GridEditor editor = GetEditor(_active.Column, _active.Row);
			if (editor.IsToggle && e.KeyChar == ' ')
			{
				UIToggle(_active.Column, _active.Row);
				e.Handled = true;
				return;
			}
			if (!editor.CanEdit || !CanChange(_active.Column, _active.Row))
				return;
			_editVetoed = false;
			OnCellNotify(new CellNotifyEventArgs(CellNotifyEvents.DirectEditKeyDown, _active, e));
			if (!_editVetoed)
				BeginEdit(e.KeyChar.ToString());
			e.Handled = true;
		}

		private void EditControlKeyDown(object sender, KeyEventArgs e)
		{
			OnKeyDown(e);
			if (e.Handled)
				e.SuppressKeyPress = true;
		}

		private void EditControlKeyUp(object sender, KeyEventArgs e)
		{
			OnKeyUp(e);
		}

		/// <summary>Ctrl+C, Ctrl+X and Ctrl+V: copy, cut and paste; returns whether the key was used.</summary>
		private bool HandleClipboardKey(KeyEventArgs e)
		{
			if (!e.Control || e.Alt)
				return false;
			if (e.KeyCode == Keys.C)
				UICopy();
			else if (e.KeyCode == Keys.X)
				UICut();
			else
				UIPaste();
			return true;
		}

		/// <summary>Default keys while a cell is edited; returns whether the key was used.</summary>
		private bool HandleEditKey(KeyEventArgs e)
		{
			bool multiLine = _editControl is TextBox && ((TextBox)_editControl).Multiline;
			bool dropped = _editControl is ComboBox && ((ComboBox)_editControl).DroppedDown;
			switch (e.KeyCode)
			{
				case Keys.Escape:
					EndEdit(false);
					return true;
				case Keys.Enter:
					if (e.Alt || dropped)
						return false;
					if (EndEdit(true))
						MoveBy(0, e.Shift ? -1 : 1, false);
					return true;
				case Keys.Tab:
					if (EndEdit(true))
						MoveBy(e.Shift ? -1 : 1, 0, false);
					return true;
				case Keys.Up:
				case Keys.Down:
					if (multiLine || dropped || _editControl is ComboBox)
						return false;
					if (EndEdit(true))
						MoveBy(0, e.KeyCode == Keys.Up ? -1 : 1, false);
					return true;
				case Keys.F4:
					OpenDropDown();
					return true;
				case Keys.C:
				case Keys.X:
				case Keys.V:
					return HandleClipboardKey(e);
			}
			if (e.KeyCode == Keys.Down && e.Alt)
			{
				OpenDropDown();
				return true;
			}
			return false;
		}

		/// <summary>Default keys on the sheet; returns whether the key was used.</summary>
		private bool HandleKey(KeyEventArgs e)
		{
			if (!IsCell(_active.Column, _active.Row))
				return false;
			switch (e.KeyCode)
			{
				case Keys.Up:
					if (e.Alt)
						return false;
					MoveBy(0, -1, e.Shift);
					return true;
				case Keys.Down:
					if (e.Alt)
					{
						OpenDropDown();
						return true;
					}
					MoveBy(0, 1, e.Shift);
					return true;
				case Keys.Left:
					MoveBy(-1, 0, e.Shift);
					return true;
				case Keys.Right:
					MoveBy(1, 0, e.Shift);
					return true;
				case Keys.PageUp:
					MoveBy(0, -Math.Max(1, _vScroll.LargeChange), e.Shift);
					return true;
				case Keys.PageDown:
					MoveBy(0, Math.Max(1, _vScroll.LargeChange), e.Shift);
					return true;
				case Keys.Home:
					MoveTo(e.Control ? new Position(0, 0) : new Position(0, _active.Row), e.Shift);
					return true;
				case Keys.End:
					MoveTo(e.Control ? new Position(MaxColumns - 1, MaxRows - 1) : new Position(MaxColumns - 1, _active.Row), e.Shift);
					return true;
				case Keys.Tab:
					MoveBy(e.Shift ? -1 : 1, 0, false);
					return true;
				case Keys.Enter:
					MoveBy(0, e.Shift ? -1 : 1, false);
					return true;
				case Keys.F2:
					BeginEdit(null);
					return true;
				case Keys.F4:
					OpenDropDown();
					return true;
				case Keys.Delete:
				case Keys.Back:
					UIClear();
					return true;
				case Keys.C:
				case Keys.X:
				case Keys.V:
					return HandleClipboardKey(e);
			}
			return false;
		}

		/// <summary>Moves the active cell by whole shown rows and columns.</summary>
		private void MoveBy(int columns, int rows, bool extend)
		{
			if (!IsCell(_active.Column, _active.Row))
				return;
			Position from = extend && _blocks.Count > 0 ? FarCorner() : _active;
			int column = Step(from.Column, columns, MaxColumns, c => !_columns[c].Hidden);
			int row = Step(from.Row, rows, MaxRows, IsRowShown);
			MoveTo(new Position(column, row), extend);
		}

		/// <summary>Corner of the last block opposite the anchor.</summary>
		private Position FarCorner()
		{
			Range block = _blocks[_blocks.Count - 1];
			int column = block.LeftColumn == _anchor.Column ? block.RightColumn : block.LeftColumn;
			int row = block.TopRow == _anchor.Row ? block.BottomRow : block.TopRow;
			return new Position(column, row);
		}

		private static int Step(int from, int count, int max, Func<int, bool> shown)
		{
			int index = from;
			int direction = Math.Sign(count);
			for (int moved = 0; moved < Math.Abs(count); moved++)
			{
				int next = index + direction;
				while (next >= 0 && next < max && !shown(next))
					next += direction;
				if (next < 0 || next >= max)
					break;
				index = next;
			}
			return index;
		}

		private void MoveTo(Position position, bool extend)
		{
			if (!extend)
			{
				MoveActive(position, false, false);
				return;
			}
			if (!IsCell(position.Column, position.Row) || _blocks.Count == 0)
				return;
			_blocks[_blocks.Count - 1] = new Range(_anchor.Column, _anchor.Row, position.Column, position.Row);
			EnsureVisible(position);
			Repaint();
			OnBlockSelected(new BlockSelectedEventArgs());
		}

		#endregion

		#region clipboard

		/// <summary>Copies the last selected block (or, while editing, the selected text) to the clipboard.</summary>
		public void UICopy()
		{
			ClipboardCopy(ClippingAction.Copy);
		}

		/// <summary>
		/// Cuts the last selected block (or, while editing, the selected text): the cells are copied
		/// now and emptied when the copy is pasted into this sheet.
		/// </summary>
		public void UICut()
		{
			ClipboardCopy(ClippingAction.Cut);
		}

		private void ClipboardCopy(ClippingAction action)
		{
			if (!_allowClipboard || (_editControl == null && _blocks.Count == 0))
				return;
			bool editing = _editControl != null;
			Range block = editing ? new Range() : _blocks[_blocks.Count - 1];
			IDataObject data = editing ? null : BuildClipboardData(block);
			ClippingDataEventArgs e = new ClippingDataEventArgs(action, data);
			OnClippingData(e);
			if (e.Cancel)
				return;
			if (editing)
			{
				TextBox box = _editControl as TextBox;
				if (box != null && action == ClippingAction.Cut)
					box.Cut();
				else if (box != null)
					box.Copy();
				return;
			}
			ClippingDataEventArgs copying = new ClippingDataEventArgs(ClippingAction.Copying, data);
			OnClippingData(copying);
			if (copying.Cancel)
				return;
			Clipboard.SetDataObject(data, true);
			_cutRange = action == ClippingAction.Cut ? block : new Range();
		}

		/// <summary>Pastes the clipboard text at the last selected block (or, while editing, into the editor).</summary>
		public void UIPaste()
		{
			if (!_allowClipboard || (_editControl == null && _blocks.Count == 0))
				return;
			bool editing = _editControl != null;
			IDataObject data = editing ? null : Clipboard.GetDataObject();
			ClippingDataEventArgs e = new ClippingDataEventArgs(ClippingAction.Paste, data);
			OnClippingData(e);
			if (e.Cancel)
				return;
			if (editing)
			{
				TextBox box = _editControl as TextBox;
				if (box != null)
					box.Paste();
				else if (_editControl is ComboBox && ((ComboBox)_editControl).DropDownStyle != ComboBoxStyle.DropDownList)
					_editControl.Text = Clipboard.GetText();
				return;
			}
			if (data == null)
				return;
			string text = data.GetData(DataFormats.UnicodeText) as string ?? data.GetData(DataFormats.Text) as string;
			if (text == null)
				return;
			ClippingDataEventArgs pasting = new ClippingDataEventArgs(ClippingAction.Pasting, data);
			OnClippingData(pasting);
			if (pasting.Cancel)
				return;
			PasteText(text);
		}

		/// <summary>Writes tab-separated lines into the cells from the top left of the last block.</summary>
		private void PasteText(string text)
		{
			List<List<string>> table = ParseTable(text);
			Range block = _blocks[_blocks.Count - 1];
			int rows = 0, columns = 0;
			for (int r = 0; r < table.Count; r++)
			{
				for (int c = 0; c < table[r].Count; c++)
				{
					int column = block.LeftColumn + c;
					int row = block.TopRow + r;
					if (!IsCell(column, row))
						continue;
					rows = Math.Max(rows, r + 1);
					columns = Math.Max(columns, c + 1);
					GridEditor editor = GetEditor(column, row);
					object value;
					if (CanChange(column, row) && (editor.CanEdit || editor.IsToggle) && editor.TryParseInput(table[r][c], out value))
						UISetValue(column, row, value);
				}
			}
			if (rows == 0)
				return;
			Range pasted = new Range(block.LeftColumn, block.TopRow, block.LeftColumn + columns - 1, block.TopRow + rows - 1);
			if (!_cutRange.IsEmpty)
			{
				Range cut = ResolveRange(_cutRange);
				_cutRange = new Range();
				for (int r = cut.TopRow; !cut.IsEmpty && r <= cut.BottomRow; r++)
				{
					for (int c = cut.LeftColumn; c <= cut.RightColumn; c++)
					{
						if (!pasted.Contains(c, r) && CanChange(c, r))
							UISetValue(c, r, null);
					}
				}
			}
			UIReSelection(pasted);
		}

		/// <summary>
		/// Splits clipboard text into lines (CR LF or LF) and cells (tabs); a cell in double quotes
		/// may hold tabs, line breaks and doubled quotes. A final line break ends the last line.
		/// </summary>
		internal static List<List<string>> ParseTable(string text)
		{
			List<List<string>> table = new List<List<string>>();
			List<string> line = new List<string>();
			StringBuilder cell = new StringBuilder();
			bool quoted = false;
			bool cellStart = true;
			for (int i = 0; i < text.Length; i++)
			{
				char ch = text[i];
				if (quoted)
				{
					if (ch == '"' && i + 1 < text.Length && text[i + 1] == '"')
					{
						cell.Append('"');
						i++;
					}
					else if (ch == '"')
						quoted = false;
					else
						cell.Append(ch);
					continue;
				}
				if (ch == '"' && cellStart)
				{
					quoted = true;
					cellStart = false;
					continue;
				}
				cellStart = false;
				if (ch == '\t')
				{
					line.Add(cell.ToString());
					cell.Length = 0;
					cellStart = true;
				}
				else if (ch == '\r' || ch == '\n')
				{
					if (ch == '\r' && i + 1 < text.Length && text[i + 1] == '\n')
						i++;
					line.Add(cell.ToString());
					cell.Length = 0;
					table.Add(line);
					line = new List<string>();
					cellStart = true;
				}
				else
					cell.Append(ch);
			}
			if (cell.Length > 0 || line.Count > 0)
			{
				line.Add(cell.ToString());
				table.Add(line);
			}
			return table;
		}

		/// <summary>
		/// Clipboard data of a block: tab-separated text (quoted where a cell holds a tab, a line
		/// break or a quote; every line ends with CR LF) and the same cells as spreadsheet XML.
		/// </summary>
		private IDataObject BuildClipboardData(Range block)
		{
			bool values = _clipMode == DataTransferMode.Value || _clipMode == DataTransferMode.ValueOnly || _clipMode == DataTransferMode.ValuesAndFormulas;
			string[,] cells = new string[block.ColumnCount, block.RowCount];
			for (int r = 0; r < block.RowCount; r++)
			{
				for (int c = 0; c < block.ColumnCount; c++)
				{
					int column = block.LeftColumn + c, row = block.TopRow + r;
					cells[c, r] = values
						? Convert.ToString(GetCellValue(column, row), CultureInfo.InvariantCulture) ?? string.Empty
						: GetEditor(column, row).FormatValue(GetCellValue(column, row), false);
				}
			}
			StringBuilder text = new StringBuilder();
			for (int r = 0; r < block.RowCount; r++)
			{
				for (int c = 0; c < block.ColumnCount; c++)
				{
					if (c > 0)
						text.Append('\t');
					string cell = cells[c, r];
					if (cell.IndexOfAny(new[] { '\t', '\r', '\n', '"' }) >= 0)
						cell = "\"" + cell.Replace("\"", "\"\"") + "\"";
					text.Append(cell);
				}
				text.Append("\r\n");
			}
			DataObject data = new DataObject();
			data.SetData(DataFormats.UnicodeText, text.ToString());
			data.SetData(DataFormats.Text, text.ToString());
			data.SetData(XmlSpreadsheetFormat, new MemoryStream(SpreadsheetXml(cells)));
			return data;
		}

		/// <summary>
		/// The cells as a spreadsheet XML workbook (every cell written, as a string), in Excel's form:
		/// elements in the default namespace, attributes with the ss prefix.
		/// </summary>
		private static byte[] SpreadsheetXml(string[,] cells)
		{
			const string ns = "urn:schemas-microsoft-com:office:spreadsheet";
			using (MemoryStream stream = new MemoryStream())
			{
				XmlWriterSettings settings = new XmlWriterSettings();
				settings.Encoding = new UTF8Encoding(false);
				using (XmlWriter writer = XmlWriter.Create(stream, settings))
				{
					writer.WriteStartDocument();
					writer.WriteStartElement("", "Workbook", ns);
					writer.WriteAttributeString("xmlns", "ss", null, ns);
					writer.WriteStartElement("", "Styles", ns);
					writer.WriteStartElement("", "Style", ns);
					writer.WriteAttributeString("ss", "ID", ns, "Default");
					writer.WriteEndElement();
					writer.WriteEndElement();
					writer.WriteStartElement("", "Worksheet", ns);
					writer.WriteAttributeString("ss", "Name", ns, "Sheet1");
					writer.WriteStartElement("", "Table", ns);
					writer.WriteAttributeString("ss", "ExpandedColumnCount", ns, cells.GetLength(0).ToString(CultureInfo.InvariantCulture));
					writer.WriteAttributeString("ss", "ExpandedRowCount", ns, cells.GetLength(1).ToString(CultureInfo.InvariantCulture));
					for (int r = 0; r < cells.GetLength(1); r++)
					{
						writer.WriteStartElement("", "Row", ns);
						for (int c = 0; c < cells.GetLength(0); c++)
						{
							writer.WriteStartElement("", "Cell", ns);
							writer.WriteStartElement("", "Data", ns);
							writer.WriteAttributeString("ss", "Type", ns, "String");
							writer.WriteString(cells[c, r]);
							writer.WriteEndElement();
							writer.WriteEndElement();
						}
						writer.WriteEndElement();
					}
					writer.WriteEndElement();
					writer.WriteEndElement();
					writer.WriteEndElement();
					writer.WriteEndDocument();
				}
				return stream.ToArray();
			}
		}

		#endregion
	}
}
