// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), written from the callers in part 006.
// The DataGridView that shows an UltraGrid: it mirrors the grid's shown columns and rows, and hands
// the user's clicks, selection, keys and edits to the grid, which raises the grid events.
namespace Infragistics.Win.UltraWinGrid
{
	using System;
	using System.Collections.Generic;
	using System.Drawing;
	using System.Linq;
	using System.Windows.Forms;

	internal sealed class GridView : DataGridView
	{
		private readonly UltraGridBase grid;

		private readonly ComboBox listEditor;

		private List<UltraGridRow> shownRows = new List<UltraGridRow>();

		private bool syncing;

		private bool beginningEdit;

		private bool endingFromModel;

		private bool updatingEditor;

		/// <summary>
		/// True while the view validates the edited cell (it ends the edit itself then).
		/// </summary>
		private bool validating;

		/// <summary>
		/// Depth of user-input handlers running; the view does not rebuild itself inside them.
		/// </summary>
		private int busy;

		private readonly List<Action> deferred = new List<Action>();

		internal GridView(UltraGridBase grid)
		{
			this.grid = grid;
			this.AllowUserToAddRows = false;
			this.AllowUserToDeleteRows = false;
			this.AllowUserToOrderColumns = false;
			this.AllowUserToResizeRows = false;
			this.AutoGenerateColumns = false;
			this.EditMode = DataGridViewEditMode.EditProgrammatically;
			this.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
			this.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
			this.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True;
			this.StandardTab = true;

			this.listEditor = new ComboBox { Visible = false, FormattingEnabled = false };
			this.listEditor.SelectionChangeCommitted += this.ListEditor_SelectionChangeCommitted;
			this.listEditor.TextUpdate += this.ListEditor_TextUpdate;
			this.listEditor.DropDown += this.ListEditor_DropDown;
			this.listEditor.DropDownClosed += this.ListEditor_DropDownClosed;
			this.listEditor.KeyDown += this.ListEditor_KeyDown;
			this.listEditor.Leave += (s, e) => this.grid.ExitEditModeCore(false);
			this.Controls.Add(this.listEditor);
		}

		/// <summary>
		/// The grid columns shown, left to right.
		/// </summary>
		internal List<UltraGridColumn> ShownColumns { get; private set; } = new List<UltraGridColumn>();

		/// <summary>
		/// Only the first band is read, so a child band's rows are never shown here, unlike
		/// UltraGrid, which shows the rows of child bands nested under their parent rows.
		/// </summary>
		private UltraGridBand Band => this.grid.DisplayLayout.Bands[0];

		#region Model to view

		/// <summary>
		/// Rebuilds columns and rows from the grid.
		/// </summary>
		internal void SyncAll()
		{
			if (this.Defer(this.SyncAll)) return;
			this.syncing = true;
			try
			{
				this.HideListEditor();
				if (this.IsCurrentCellInEditMode) this.CancelEdit();
				this.Rows.Clear();
				this.Columns.Clear();

				var band = this.Band;
				this.ShownColumns = band.Columns.Where(c => !c.HiddenResolved)
					.OrderBy(c => c.Header.VisiblePosition).ThenBy(c => c.Index).ToList();
				foreach (var column in this.ShownColumns)
				{
					this.Columns.Add(this.MakeColumn(column));
				}

				var selectorWidth = band.RowSelectorWidthResolved;
				this.RowHeadersVisible = selectorWidth > 0;
				if (selectorWidth > 0) this.RowHeadersWidth = Math.Max(4, selectorWidth);
				this.ColumnHeadersHeight = Math.Max(18, band.TotalHeaderHeight);
				this.RowTemplate.Height = Math.Max(18, band.ResolveOverride(o => o.MinRowHeight, 0));
				var rowSelect = band.ResolveOverride(o => o.CellClickAction, CellClickAction.Edit) == CellClickAction.RowSelect;
				this.SelectionMode = rowSelect ? DataGridViewSelectionMode.FullRowSelect : DataGridViewSelectionMode.RowHeaderSelect;
				this.MultiSelect = band.ResolveOverride(o => rowSelect ? o.SelectTypeRow : o.SelectTypeCell, SelectType.Extended) == SelectType.Extended;
				this.ApplyLayoutAppearance();

				this.shownRows = this.grid.VisibleRows.ToList();
				if (this.ShownColumns.Count > 0 && this.shownRows.Count > 0)
				{
					this.Rows.Add(this.shownRows.Count);
					for (var i = 0; i < this.shownRows.Count; i++)
					{
						this.FillRow(i);
					}
				}

				this.SyncSelectionCore();
				this.SyncCurrentCellCore();
			}
			finally
			{
				this.syncing = false;
			}
		}

		/// <summary>
		/// Inside a user-input handler, queues <paramref name="action"/> to run after it and returns true.
		/// </summary>
		private bool Defer(Action action)
		{
			if (this.busy == 0 || !this.IsHandleCreated) return false;
			if (!this.deferred.Contains(action))
			{
				this.deferred.Add(action);
				if (this.deferred.Count == 1) this.BeginInvoke((Action)this.RunDeferred);
			}

			return true;
		}

		private void RunDeferred()
		{
			var actions = this.deferred.ToArray();
			this.deferred.Clear();
			foreach (var action in actions)
			{
				action();
			}
		}

		/// <summary>
		/// Runs a handler of user input with the view's rebuilding held back.
		/// </summary>
		private void Busy(Action action)
		{
			this.busy++;
			try
			{
				action();
			}
			finally
			{
				this.busy--;
			}
		}

		private DataGridViewColumn MakeColumn(UltraGridColumn column)
		{
			DataGridViewColumn result = column.StyleResolved == ColumnStyle.CheckBox
				? new DataGridViewCheckBoxColumn { ThreeState = false }
				: (DataGridViewColumn)new DataGridViewTextBoxColumn { MaxInputLength = column.MaxLength > 0 ? column.MaxLength : 32767 };
			result.Name = column.Key;
			result.HeaderText = HeaderText(column);
			result.SortMode = DataGridViewColumnSortMode.NotSortable;
			result.MinimumWidth = Math.Max(2, column.MinWidth);
			var width = column.Width > 0 ? column.Width : column.RowLayoutColumnInfo.PreferredCellSize.Width;
			result.Width = Math.Max(result.MinimumWidth, width > 0 ? width : 100);
			result.Frozen = column.Header.Fixed;
			result.Resizable = this.Band.ResolveOverride(o => o.AllowColSizing, AllowColSizing.Free) == AllowColSizing.None ? DataGridViewTriState.False : DataGridViewTriState.True;
			if (column.HasCellAppearance) column.CellAppearance.ApplyTo(result.DefaultCellStyle, false);
			return result;
		}

		/// <summary>
		/// The captions of the groups above the column and the column's own, one line each.
		/// </summary>
		private static string HeaderText(UltraGridColumn column)
		{
			var lines = new List<string>();
			if (column.RowLayoutColumnInfo.LabelPosition != LabelPosition.None) lines.Add(column.Header.Caption);
			var seen = new HashSet<UltraGridGroup>();
			for (var group = column.ParentGroupOrNull; group != null && seen.Add(group); group = group.RowLayoutGroupInfo.ParentGroup)
			{
				lines.Insert(0, group.Header.Caption);
			}

			return string.Join(Environment.NewLine, lines);
		}

		private void ApplyLayoutAppearance()
		{
			var layout = this.grid.DisplayLayout;
			if (layout.Appearance != null && !layout.Appearance.BackColor.IsEmpty) this.BackgroundColor = layout.Appearance.BackColor;
			if (!layout.DefaultSelectedBackColor.IsEmpty) this.DefaultCellStyle.SelectionBackColor = layout.DefaultSelectedBackColor;
			if (!layout.DefaultSelectedForeColor.IsEmpty) this.DefaultCellStyle.SelectionForeColor = layout.DefaultSelectedForeColor;
		}

		private void FillRow(int index)
		{
			var row = this.shownRows[index];
			var viewRow = this.Rows[index];
			var number = this.Band.ResolveOverride(o => o.RowSelectorNumberStyle, RowSelectorNumberStyle.None);
			viewRow.HeaderCell.Value = number == RowSelectorNumberStyle.RowIndex ? (row.Index + 1).ToString()
				: number == RowSelectorNumberStyle.VisibleIndex ? (row.VisibleIndex + 1).ToString() : null;
			for (var c = 0; c < this.ShownColumns.Count; c++)
			{
				var cell = row.Cells[this.ShownColumns[c]];
				if (cell.IsInEditMode && this.IsCurrentCellInEditMode && this.CurrentCell?.RowIndex == index && this.CurrentCell.ColumnIndex == c) continue;
				viewRow.Cells[c].Value = this.ShownValue(cell);
			}
		}

		private object ShownValue(UltraGridCell cell)
		{
			if (this.Columns[this.ShownColumns.IndexOf(cell.Column)] is DataGridViewCheckBoxColumn)
			{
				var value = cell.IsInEditMode ? this.grid.EditValue : cell.Value;
				return value is bool b && b;
			}

			return cell.Text;
		}

		internal void InvalidateRow(UltraGridRow row)
		{
			if (!this.IsHandleCreated || this.syncing) return;
			var index = this.shownRows.IndexOf(row);
			if (index < 0 || index >= this.Rows.Count) return;
			this.FillRow(index);
			this.InvalidateRow(index);
		}

		internal void SyncSelection()
		{
			if (!this.IsHandleCreated || this.syncing || this.Defer(this.SyncSelection)) return;
			this.syncing = true;
			try
			{
				this.SyncSelectionCore();
			}
			finally
			{
				this.syncing = false;
			}
		}

		private void SyncSelectionCore()
		{
			this.ClearSelection();
			foreach (var row in this.grid.Selected.Rows)
			{
				var index = this.shownRows.IndexOf(row);
				if (index >= 0 && index < this.Rows.Count) this.Rows[index].Selected = true;
			}

			foreach (var cell in this.grid.Selected.Cells)
			{
				var (column, row) = this.Locate(cell);
				if (row >= 0) this[column, row].Selected = true;
			}
		}

		internal void SyncCurrentCell()
		{
			if (!this.IsHandleCreated || this.syncing || this.Defer(this.SyncCurrentCell)) return;
			this.syncing = true;
			try
			{
				this.SyncCurrentCellCore();
			}
			finally
			{
				this.syncing = false;
			}
		}

		private void SyncCurrentCellCore()
		{
			var cell = this.grid.ActiveCell;
			var (column, row) = cell == null ? (-1, -1) : this.Locate(cell);
			if (row < 0 && this.grid.ActiveRow != null)
			{
				row = this.shownRows.IndexOf(this.grid.ActiveRow);
				column = row >= 0 && this.ColumnCount > 0 ? Math.Max(0, this.CurrentCell?.ColumnIndex ?? 0) : -1;
			}

			try
			{
				this.CurrentCell = row >= 0 && row < this.RowCount && column >= 0 ? this[column, row] : null;
			}
			catch (InvalidOperationException)
			{
				// The view refuses to move while it commits an edit; the next sync places the cell.
			}
		}

		private (int column, int row) Locate(UltraGridCell cell)
		{
			var row = this.shownRows.IndexOf(cell.Row);
			var column = this.ShownColumns.IndexOf(cell.Column);
			return row < 0 || column < 0 || row >= this.RowCount ? (-1, -1) : (column, row);
		}

		private UltraGridCell CellAt(int column, int row)
		{
			if (row < 0 || column < 0 || row >= this.shownRows.Count || column >= this.ShownColumns.Count) return null;
			return this.shownRows[row].Cells[this.ShownColumns[column]];
		}

		#endregion

		#region Edit mode

		/// <summary>
		/// The grid entered edit mode: the view opens an editor on the cell.
		/// </summary>
		internal void OnEditStarted()
		{
			var cell = this.grid.EditCell;
			if (!this.IsHandleCreated || cell == null) return;
			var (column, row) = this.Locate(cell);
			if (row < 0) return;
			this.syncing = true;
			try
			{
				this[column, row].ErrorText = string.Empty;
				if (this.CurrentCell != this[column, row]) this.CurrentCell = this[column, row];
			}
			catch (InvalidOperationException)
			{
				return;
			}
			finally
			{
				this.syncing = false;
			}

			if (cell.StyleResolved == ColumnStyle.CheckBox) return;
			if (cell.ValueListResolved != null)
			{
				this.ShowListEditor(cell, column, row);
				return;
			}

			this.beginningEdit = true;
			try
			{
				this.BeginEdit(true);
			}
			finally
			{
				this.beginningEdit = false;
			}
		}

		/// <summary>
		/// The grid changed the edited value itself: the open editor shows it.
		/// </summary>
		internal void OnEditValueChanged()
		{
			if (!this.IsHandleCreated || this.grid.EditCell == null) return;
			this.updatingEditor = true;
			try
			{
				if (this.listEditor.Visible)
				{
					this.SelectListItem(this.grid.EditCell);
				}
				else if (this.EditingControl is TextBox box && box.Text != this.grid.EditText)
				{
					box.Text = this.grid.EditText;
					box.SelectionStart = box.Text.Length;
				}
			}
			finally
			{
				this.updatingEditor = false;
			}
		}

		/// <summary>
		/// The grid left edit mode: the view closes its editor and shows the cell's value.
		/// </summary>
		internal void OnEditEnded(UltraGridCell cell)
		{
			this.HideListEditor();
			if (this.IsHandleCreated && this.IsCurrentCellInEditMode && !this.validating)
			{
				this.endingFromModel = true;
				try
				{
					this.EndEdit();
				}
				catch (InvalidOperationException)
				{
					// Already ending: the cell is refreshed below.
				}
				finally
				{
					this.endingFromModel = false;
				}
			}

			this.InvalidateRow(cell.Row);
		}

		internal void OnEditDropped()
		{
			this.HideListEditor();
			if (this.IsHandleCreated && this.IsCurrentCellInEditMode && !this.syncing) this.CancelEdit();
		}

		internal void ShowCellError(UltraGridCell cell, string message)
		{
			if (!this.IsHandleCreated) return;
			var (column, row) = this.Locate(cell);
			if (row >= 0) this[column, row].ErrorText = message;
		}

		protected override void OnCellBeginEdit(DataGridViewCellCancelEventArgs e)
		{
			if (!this.beginningEdit) e.Cancel = true;
			base.OnCellBeginEdit(e);
		}

		protected override void OnEditingControlShowing(DataGridViewEditingControlShowingEventArgs e)
		{
			base.OnEditingControlShowing(e);
			if (e.Control is TextBox box)
			{
				box.TextChanged -= this.EditingTextChanged;
				box.TextChanged += this.EditingTextChanged;
			}
		}

		private void EditingTextChanged(object sender, EventArgs e)
		{
			if (this.updatingEditor || !this.IsCurrentCellInEditMode || this.grid.EditCell == null) return;
			this.grid.SetEditValue(((Control)sender).Text, true);
		}

		protected override void OnCellValidating(DataGridViewCellValidatingEventArgs e)
		{
			base.OnCellValidating(e);
			if (this.endingFromModel || this.syncing || this.grid.EditCell == null || this.grid.EditCell != this.CellAt(e.ColumnIndex, e.RowIndex)) return;
			if (!this.IsCurrentCellInEditMode) return;
			if (this.EditingControl is TextBox && !Equals(this.grid.EditText, e.FormattedValue))
			{
				this.grid.SetEditValue(e.FormattedValue?.ToString(), true);
			}

			this.validating = true;
			try
			{
				this.Busy(() =>
				{
					if (!this.grid.ExitEditModeCore(false)) e.Cancel = true;
				});
			}
			finally
			{
				this.validating = false;
			}
		}

		protected override void OnCellEndEdit(DataGridViewCellEventArgs e)
		{
			base.OnCellEndEdit(e);
			var cell = this.CellAt(e.ColumnIndex, e.RowIndex);
			if (cell == null) return;
			if (!this.endingFromModel && this.grid.EditCell == cell) this.Busy(() => this.grid.ExitEditModeCore(true));
			if (e.RowIndex < this.Rows.Count && !this.syncing) this.FillRow(e.RowIndex);
		}

		#endregion

		#region Drop-down lists

		private void ShowListEditor(UltraGridCell cell, int column, int row)
		{
			this.updatingEditor = true;
			try
			{
				var list = cell.ValueListResolved;
				this.listEditor.DropDownStyle = cell.StyleResolved == ColumnStyle.DropDown || cell.StyleResolved == ColumnStyle.DropDownValidate
					? ComboBoxStyle.DropDown : ComboBoxStyle.DropDownList;
				this.listEditor.Items.Clear();
				this.listEditor.Items.AddRange(list.GetItems().Cast<object>().ToArray());
				if (list is ValueList valueList && valueList.ItemHeight > 0) this.listEditor.ItemHeight = valueList.ItemHeight;
				this.listEditor.Bounds = this.GetCellDisplayRectangle(column, row, false);
				this.listEditor.Font = this.Font;
				this.SelectListItem(cell);
				this.listEditor.Visible = true;
				this.listEditor.Focus();
			}
			finally
			{
				this.updatingEditor = false;
			}
		}

		private void SelectListItem(UltraGridCell cell)
		{
			var item = cell.ValueListResolved?.FindByDataValue(this.grid.EditValue);
			if (item != null && this.listEditor.Items.Contains(item))
			{
				this.listEditor.SelectedItem = item;
			}
			else if (this.listEditor.DropDownStyle == ComboBoxStyle.DropDown)
			{
				this.listEditor.Text = this.grid.EditText;
			}
			else
			{
				this.listEditor.SelectedIndex = -1;
			}
		}

		internal void ShowDropDown(UltraGridCell cell)
		{
			if (!this.IsHandleCreated) return;
			if (!this.listEditor.Visible)
			{
				var (column, row) = this.Locate(cell);
				if (row < 0) return;
				this.ShowListEditor(cell, column, row);
			}
			else
			{
				this.updatingEditor = true;
				try
				{
					this.listEditor.Items.Clear();
					this.listEditor.Items.AddRange(cell.ValueListResolved.GetItems().Cast<object>().ToArray());
					this.SelectListItem(cell);
				}
				finally
				{
					this.updatingEditor = false;
				}
			}

			if (!this.listEditor.DroppedDown)
			{
				this.updatingEditor = true;
				try
				{
					this.listEditor.DroppedDown = true;
				}
				finally
				{
					this.updatingEditor = false;
				}
			}
		}

		internal void HideDropDown()
		{
			if (this.listEditor.DroppedDown)
			{
				this.updatingEditor = true;
				try
				{
					this.listEditor.DroppedDown = false;
				}
				finally
				{
					this.updatingEditor = false;
				}
			}
		}

		private void HideListEditor()
		{
			if (!this.listEditor.Visible) return;
			this.updatingEditor = true;
			try
			{
				this.listEditor.Visible = false;
				if (this.IsHandleCreated && this.CanFocus) this.Focus();
			}
			finally
			{
				this.updatingEditor = false;
			}
		}

		private void ListEditor_SelectionChangeCommitted(object sender, EventArgs e)
		{
			if (this.updatingEditor) return;
			if (this.listEditor.SelectedItem is ValueListItem item) this.grid.SetEditValue(item.DataValue, true);
		}

		private void ListEditor_TextUpdate(object sender, EventArgs e)
		{
			if (!this.updatingEditor) this.grid.SetEditValue(this.listEditor.Text, true);
		}

		private void ListEditor_DropDown(object sender, EventArgs e)
		{
			if (!this.updatingEditor && !this.grid.IsDroppedDown) this.grid.PerformAction(UltraGridAction.ShowDropDown);
		}

		private void ListEditor_DropDownClosed(object sender, EventArgs e)
		{
			if (!this.updatingEditor && this.grid.IsDroppedDown) this.grid.CloseUp();
		}

		private void ListEditor_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Escape)
			{
				this.grid.ExitEditModeCore(true);
				e.Handled = true;
				return;
			}

			this.grid.RaiseKeyDown(e);
			if (!e.Handled && e.KeyCode == Keys.Enter)
			{
				this.grid.ExitEditModeCore(false);
				e.Handled = true;
			}
		}

		#endregion

		#region User input

		protected override void OnCellMouseDown(DataGridViewCellMouseEventArgs e)
		{
			base.OnCellMouseDown(e);
			this.grid.RaiseMouse(new MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta), true);
		}

		protected override void OnCellMouseUp(DataGridViewCellMouseEventArgs e)
		{
			base.OnCellMouseUp(e);
			this.grid.RaiseMouse(new MouseEventArgs(e.Button, e.Clicks, e.X, e.Y, e.Delta), false);
		}

		protected override void OnCellClick(DataGridViewCellEventArgs e)
		{
			base.OnCellClick(e);
			var cell = this.CellAt(e.ColumnIndex, e.RowIndex);
			if (cell == null || this.syncing) return;
			this.Busy(() => this.Clicked(cell));
		}

		private void Clicked(UltraGridCell cell)
		{
			this.grid.ActiveCell = cell;
			if (this.grid.ActiveCell != cell) return;
			var action = cell.Column.CellClickAction != CellClickAction.Default ? cell.Column.CellClickAction
				: this.Band.ResolveOverride(o => o.CellClickAction, CellClickAction.Edit);
			if (cell.StyleResolved == ColumnStyle.CheckBox)
			{
				this.Toggle(cell);
			}
			else if ((action == CellClickAction.Edit || action == CellClickAction.EditAndSelectText) && cell.ActivationResolved == Activation.AllowEdit)
			{
				this.grid.PerformAction(UltraGridAction.EnterEditMode);
			}

			this.grid.RaiseClickCell(cell);
		}

		/// <summary>
		/// Ticks or clears a check-box cell: it enters edit mode with the other value (which raises CellChange).
		/// </summary>
		private void Toggle(UltraGridCell cell)
		{
			if (cell.ActivationResolved != Activation.AllowEdit || !this.grid.PerformAction(UltraGridAction.EnterEditMode)) return;
			this.grid.SetEditValue(!(this.grid.EditValue is bool b && b), true);
			this.InvalidateRow(cell.Row);
		}

		protected override void OnCellDoubleClick(DataGridViewCellEventArgs e)
		{
			base.OnCellDoubleClick(e);
			var cell = this.CellAt(e.ColumnIndex, e.RowIndex);
			if (cell != null && !this.syncing) this.Busy(() => this.grid.RaiseDoubleClickCell(cell));
		}

		protected override void OnCurrentCellChanged(EventArgs e)
		{
			base.OnCurrentCellChanged(e);
			if (this.syncing || this.CurrentCell == null) return;
			var cell = this.CellAt(this.CurrentCell.ColumnIndex, this.CurrentCell.RowIndex);
			if (cell != null && cell != this.grid.ActiveCell)
			{
				this.Busy(() => this.grid.ActiveCell = cell);
				if (this.grid.ActiveCell != cell) this.SyncCurrentCell();
			}
		}

		protected override void OnSelectionChanged(EventArgs e)
		{
			base.OnSelectionChanged(e);
			if (this.syncing) return;
			List<UltraGridRow> rows;
			List<UltraGridCell> cells;
			if (this.SelectionMode == DataGridViewSelectionMode.FullRowSelect)
			{
				rows = this.SelectedCells.Cast<DataGridViewCell>().Select(c => c.RowIndex).Distinct().Where(i => i >= 0 && i < this.shownRows.Count)
					.Select(i => this.shownRows[i]).ToList();
				cells = new List<UltraGridCell>();
			}
			else
			{
				rows = this.SelectedRows.Cast<DataGridViewRow>().Select(r => r.Index).Where(i => i >= 0 && i < this.shownRows.Count)
					.Select(i => this.shownRows[i]).ToList();
				cells = this.SelectedCells.Cast<DataGridViewCell>().Where(c => !rows.Any(r => this.shownRows.IndexOf(r) == c.RowIndex))
					.Select(c => this.CellAt(c.ColumnIndex, c.RowIndex)).Where(c => c != null).ToList();
			}

			var accepted = true;
			this.Busy(() => accepted = this.grid.SelectFromUser(rows, cells));
			if (!accepted) this.SyncSelection();
		}

		protected override void OnKeyDown(KeyEventArgs e)
		{
			this.grid.RaiseKeyDown(e);
			if (e.Handled) return;
			var operations = this.Band.ResolveOverride(o => o.AllowMultiCellOperations, AllowMultiCellOperation.Default);
			if (e.Control && !this.IsCurrentCellInEditMode)
			{
				if (e.KeyCode == Keys.C && operations.HasFlag(AllowMultiCellOperation.Copy)) { this.grid.CopyCells(false); e.Handled = true; return; }
				if (e.KeyCode == Keys.X && operations.HasFlag(AllowMultiCellOperation.Cut)) { this.grid.CopyCells(true); e.Handled = true; return; }
				if (e.KeyCode == Keys.V && operations.HasFlag(AllowMultiCellOperation.Paste)) { this.grid.PasteCells(); e.Handled = true; return; }
			}

			if (e.KeyCode == Keys.F2 && this.grid.EditCell == null)
			{
				this.grid.PerformAction(UltraGridAction.EnterEditMode);
				e.Handled = true;
				return;
			}

			base.OnKeyDown(e);
		}

		protected override void OnKeyPress(KeyPressEventArgs e)
		{
			base.OnKeyPress(e);
			if (e.Handled || char.IsControl(e.KeyChar)) return;
			if (e.KeyChar == ' ' && this.grid.ActiveCell?.StyleResolved == ColumnStyle.CheckBox)
			{
				this.Busy(() => this.Toggle(this.grid.ActiveCell));
				e.Handled = true;
				return;
			}

			if (this.grid.EditCell != null) return;
			if (this.Band.ResolveOverride(o => o.AutoEditMode, DefaultableBoolean.True) == DefaultableBoolean.False) return;
			if (!this.grid.PerformAction(UltraGridAction.EnterEditMode) || !(this.EditingControl is TextBox box)) return;
			box.Text = e.KeyChar.ToString();
			box.SelectionStart = box.Text.Length;
			e.Handled = true;
		}

		protected override bool ProcessDialogKey(Keys keyData)
		{
			if ((keyData & Keys.KeyCode) == Keys.Enter && this.IsCurrentCellInEditMode)
			{
				var e = new KeyEventArgs(keyData);
				this.grid.RaiseKeyDown(e);
				if (e.Handled) return true;
				this.grid.ExitEditModeCore(false);
				return true;
			}

			if ((keyData & Keys.KeyCode) == Keys.Escape && this.IsCurrentCellInEditMode)
			{
				this.grid.ExitEditModeCore(true);
				return true;
			}

			return base.ProcessDialogKey(keyData);
		}

		protected override void OnCellFormatting(DataGridViewCellFormattingEventArgs e)
		{
			base.OnCellFormatting(e);
			var cell = this.CellAt(e.ColumnIndex, e.RowIndex);
			if (cell == null) return;
			var disabled = cell.ActivationResolved == Activation.Disabled;
			if (cell.Column.HasCellAppearance) cell.Column.CellAppearance.ApplyTo(e.CellStyle, disabled);
			if (cell.Row.HasAppearance) cell.Row.Appearance.ApplyTo(e.CellStyle, disabled);
			if (cell.HasAppearance) cell.Appearance.ApplyTo(e.CellStyle, disabled);
			cell.Column.ValueBasedAppearance?.GetAppearance(cell.Value)?.ApplyTo(e.CellStyle, disabled);
			if (disabled)
			{
				e.CellStyle.BackColor = SystemColors.Control;
				if (!cell.HasAppearance || cell.Appearance.ForeColorDisabled.IsEmpty) e.CellStyle.ForeColor = SystemColors.GrayText;
			}
		}

		protected override void OnHandleCreated(EventArgs e)
		{
			base.OnHandleCreated(e);
			this.grid.OnLayoutChanged();
		}

		protected override void OnDataError(bool displayErrorDialogIfNoHandler, DataGridViewDataErrorEventArgs e)
		{
			// The grid keeps the values; the view's own conversion errors are not shown.
			e.ThrowException = false;
		}

		#endregion
	}
}
