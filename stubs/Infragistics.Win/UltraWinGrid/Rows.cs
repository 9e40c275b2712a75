// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), written from the callers in part 006.
// Rows, cells and the collections that hold them.
namespace Infragistics.Win.UltraWinGrid
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Globalization;
	using System.Linq;
	using System.Text;
	using Infragistics.Win.UltraWinEditors;
	using Infragistics.Win.UltraWinMaskedEdit;

	/// <summary>
	/// A row of the grid: one item of the bound list.
	/// </summary>
	public class UltraGridRow
	{
		private readonly Dictionary<UltraGridColumn, UltraGridCell> cells = new Dictionary<UltraGridColumn, UltraGridCell>();

		private bool hidden;

		private Activation activation;

		private AppearanceBase appearance;

		internal UltraGridRow(UltraGridBase grid, UltraGridBand band, object listObject, int listIndex)
		{
			this.Grid = grid;
			this.Band = band;
			this.ListObject = listObject;
			this.ListIndex = listIndex;
			this.Cells = new CellsCollection(this);
		}

		internal UltraGridBase Grid { get; }

		public UltraGridBand Band { get; }

		/// <summary>
		/// The list item the row shows.
		/// </summary>
		internal object ListObject { get; }

		/// <summary>
		/// Position of the row's item in the bound list.
		/// </summary>
		public int ListIndex { get; internal set; }

		/// <summary>
		/// Position of the row in <see cref="UltraGridBase.Rows"/> (the shown order, which sorting changes).
		/// </summary>
		public int Index { get; internal set; }

		/// <summary>
		/// Position among the rows not hidden, in shown order; -1 for a hidden row.
		/// </summary>
		public int VisibleIndex => this.Grid.GetVisibleIndex(this);

		public CellsCollection Cells { get; }

		public bool Hidden
		{
			get { return this.hidden; }
			set
			{
				if (this.hidden == value) return;
				this.hidden = value;
				this.Grid.OnRowHiddenChanged(this);
			}
		}

		/// <summary>
		/// Whether the row is hidden itself or by its hidden band.
		/// </summary>
		public bool HiddenResolved => this.hidden || this.Band.Hidden;

		/// <summary>
		/// Whether the row is in <see cref="Selected.Rows"/>.
		/// </summary>
		public bool Selected
		{
			get { return this.Grid.Selected.Rows.Contains(this); }
			set { this.Grid.Selected.Rows.Set(this, value); this.Grid.OnSelectionSet(); }
		}

		/// <summary>
		/// What the user may do with the row's cells (the strictest of column, row and cell applies).
		/// </summary>
		public Activation Activation
		{
			get { return this.activation; }
			set { this.activation = value; this.Grid.OnRowChanged(this); }
		}

		/// <summary>
		/// Look of the row; made on first use.
		/// </summary>
		public AppearanceBase Appearance
		{
			get { return this.appearance ?? (this.appearance = new Appearance()); }
			set { this.appearance = value; this.Grid.OnRowChanged(this); }
		}

		internal bool HasAppearance => this.appearance != null;

		internal UltraGridCell GetCell(UltraGridColumn column)
		{
			if (column.Band != this.Band) throw new ArgumentException($"The column '{column.Key}' is not in the row's band.", nameof(column));
			if (!this.cells.TryGetValue(column, out var cell))
			{
				cell = new UltraGridCell(this, column);
				this.cells.Add(column, cell);
			}

			return cell;
		}
	}

	/// <summary>
	/// The cells of a row, one per column of its band.
	/// </summary>
	public class CellsCollection : IEnumerable<UltraGridCell>
	{
		private readonly UltraGridRow row;

		internal CellsCollection(UltraGridRow row)
		{
			this.row = row;
		}

		public UltraGridCell this[int index] => this.row.GetCell(this.row.Band.Columns[index]);

		public UltraGridCell this[string key] => this.row.GetCell(this.row.Band.Columns[key]);

		public UltraGridCell this[UltraGridColumn column] => this.row.GetCell(column);

		public IEnumerator<UltraGridCell> GetEnumerator()
		{
			return this.row.Band.Columns.ToArray().Select(c => this.row.GetCell(c)).GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// A cell: the value of one column in one row. Setting <see cref="Value"/> raises BeforeCellUpdate (which
	/// may cancel) and AfterCellUpdate, as an edit by the user does.
	/// </summary>
	public class UltraGridCell
	{
		private ColumnStyle style;

		private IValueList valueList;

		private Activation activation;

		private AppearanceBase appearance;

		private bool hidden;

		internal UltraGridCell(UltraGridRow row, UltraGridColumn column)
		{
			this.Row = row;
			this.Column = column;
		}

		public UltraGridRow Row { get; }

		public UltraGridColumn Column { get; }

		internal UltraGridBase Grid => this.Row.Grid;

		/// <summary>
		/// Value of a column that binds no property.
		/// </summary>
		internal object UnboundValue { get; set; }

		/// <summary>
		/// Counts the writes, so an update can tell that its handler already wrote the cell.
		/// </summary>
		internal int WriteCount { get; set; }

		/// <summary>
		/// The cell's value: the bound property of the row's item, else the value the cell keeps.
		/// </summary>
		public object Value
		{
			get
			{
				var property = this.Column.Property;
				return property == null ? this.UnboundValue : property.GetValue(this.Row.ListObject);
			}

			set { this.Grid.SetCellValue(this, value); }
		}

		/// <summary>
		/// Sets the value as <see cref="Value"/> does.
		/// </summary>
		public void SetValue(object value, bool storeInUndo)
		{
			this.Grid.SetCellValue(this, value);
		}

		/// <summary>
		/// The shown text: the edited text while in edit mode, else the value's list text or formatted text.
		/// </summary>
		public string Text => this.IsInEditMode ? this.Grid.EditText : this.FormatValue(this.Value);

		/// <summary>
		/// The text with or without the literal characters of the column's input mask.
		/// </summary>
		public string GetText(MaskMode maskMode)
		{
			var text = this.Text ?? string.Empty;
			var mask = this.Column.MaskInput;
			if (string.IsNullOrEmpty(mask) || maskMode == MaskMode.IncludeBoth) return text;
			var literals = MaskLiterals(mask);
			var result = new StringBuilder();
			foreach (var c in text)
			{
				if (c == this.Column.PromptChar && this.Column.PromptChar != '\0') continue;
				if (maskMode == MaskMode.Raw && literals.Contains(c)) continue;
				result.Append(c);
			}

			return result.ToString().Trim();
		}

		public ColumnStyle Style
		{
			get { return this.style; }
			set { this.style = value; this.Grid.OnRowChanged(this.Row); }
		}

		/// <summary>
		/// The cell's own style, else the column's.
		/// </summary>
		public ColumnStyle StyleResolved => this.style != ColumnStyle.Default ? this.style : this.Column.StyleResolved;

		/// <summary>
		/// The cell's own drop-down list; null uses the column's.
		/// </summary>
		public IValueList ValueList
		{
			get { return this.valueList; }
			set { this.valueList = value; this.Grid.OnRowChanged(this.Row); }
		}

		internal IValueList ValueListResolved => this.valueList ?? this.Column.ValueList;

		/// <summary>
		/// Whether the cell is in <see cref="Selected.Cells"/>.
		/// </summary>
		public bool Selected
		{
			get { return this.Grid.Selected.Cells.Contains(this); }
			set { this.Grid.Selected.Cells.Set(this, value); this.Grid.OnSelectionSet(); }
		}

		/// <summary>
		/// Look of the cell; made on first use.
		/// </summary>
		public AppearanceBase Appearance
		{
			get { return this.appearance ?? (this.appearance = new Appearance()); }
			set { this.appearance = value; this.Grid.OnRowChanged(this.Row); }
		}

		internal bool HasAppearance => this.appearance != null;

		/// <summary>
		/// Whether the cell is hidden itself or by its hidden column.
		/// </summary>
		public bool Hidden
		{
			get { return this.hidden || this.Column.HiddenResolved; }
			set { this.hidden = value; this.Grid.OnRowChanged(this.Row); }
		}

		/// <summary>
		/// The cell's own activation (the strictest of column, row and cell applies).
		/// </summary>
		public Activation Activation
		{
			get { return this.activation; }
			set { this.activation = value; this.Grid.OnRowChanged(this.Row); }
		}

		/// <summary>
		/// The strictest of the column's, the row's and the cell's activation.
		/// </summary>
		public Activation ActivationResolved
		{
			get
			{
				var result = this.Column.CellActivation;
				if (this.Row.Activation > result) result = this.Row.Activation;
				if (this.activation > result) result = this.activation;
				return result;
			}
		}

		public bool IsInEditMode => this.Grid.EditCell == this;

		/// <summary>
		/// Whether the value being edited differs from the cell's value.
		/// </summary>
		public bool DataChanged => this.IsInEditMode && this.Grid.EditDirty;

		/// <summary>
		/// The column's editor, handed out for this cell: its value is the edited value while the cell is in edit mode.
		/// </summary>
		public EmbeddableEditorBase EditorResolved
		{
			get
			{
				var editor = this.Column.Editor;
				editor.Cell = this;
				return editor;
			}
		}

		/// <summary>
		/// The cell's own editor component; null uses the column's.
		/// </summary>
		public Component EditorComponent { get; set; }

		public Component EditorComponentResolved => this.EditorComponent ?? this.Column.EditorComponent;

		/// <summary>
		/// Text of <paramref name="value"/> as the cell shows it.
		/// </summary>
		internal string FormatValue(object value)
		{
			if (value == null || value is DBNull) return this.Column.NullText ?? string.Empty;
			var item = this.ValueListResolved?.FindByDataValue(value);
			if (item != null) return item.DisplayText;
			if (!string.IsNullOrEmpty(this.Column.Format) && value is IFormattable formattable)
			{
				return formattable.ToString(this.Column.Format, CultureInfo.CurrentCulture);
			}

			return Convert.ToString(value, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// The characters of an input mask that are literals: those after a backslash and the separators.
		/// </summary>
		private static HashSet<char> MaskLiterals(string mask)
		{
			var literals = new HashSet<char>();
			var inFormat = false;
			for (var i = 0; i < mask.Length; i++)
			{
				var c = mask[i];
				if (c == '{') inFormat = true;
				if (inFormat)
				{
					if (c == '}') inFormat = false;
					continue;
				}

				if (c == '\\' && i + 1 < mask.Length)
				{
					literals.Add(mask[++i]);
				}
				else if (c == ':' || c == '/' || c == '-' || c == ' ')
				{
					literals.Add(c);
				}
			}

			return literals;
		}

		/// <summary>
		/// The range the cell's numeric editor component allows, if it has one.
		/// </summary>
		internal UltraNumericEditor NumericEditor => this.EditorComponentResolved as UltraNumericEditor;
	}

	/// <summary>
	/// The rows of band 0, in shown order.
	/// </summary>
	public class RowsCollection : IEnumerable<UltraGridRow>
	{
		internal readonly List<UltraGridRow> List = new List<UltraGridRow>();

		private readonly UltraGridBase grid;

		internal RowsCollection(UltraGridBase grid)
		{
			this.grid = grid;
		}

		public int Count => this.List.Count;

		public UltraGridRow this[int index] => this.List[index];

		/// <summary>
		/// The row at <paramref name="visibleIndex"/> among the rows not hidden, or null.
		/// </summary>
		public UltraGridRow GetRowAtVisibleIndex(int visibleIndex)
		{
			return this.List.FirstOrDefault(r => r.VisibleIndex == visibleIndex && visibleIndex >= 0);
		}

		/// <summary>
		/// The rows of the given type (data rows are all the rows here) in shown order.
		/// </summary>
		public IEnumerable GetRowEnumerator(GridRowType rowType, UltraGridBand fromBand, UltraGridBand toBand)
		{
			return this.List.ToArray();
		}

		public IEnumerator<UltraGridRow> GetEnumerator()
		{
			return this.List.ToList().GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// Selected rows, cells or columns.
	/// </summary>
	public abstract class SelectedCollectionBase<T> : IEnumerable<T>
	{
		private readonly List<T> items = new List<T>();

		public int Count => this.items.Count;

		/// <summary>
		/// Unselects all.
		/// </summary>
		public void Clear()
		{
			this.items.Clear();
			this.Changed?.Invoke();
		}

		public bool Contains(T item)
		{
			return this.items.Contains(item);
		}

		/// <summary>
		/// Called when the collection is cleared from outside the grid.
		/// </summary>
		internal Action Changed { get; set; }

		internal void Set(T item, bool selected)
		{
			if (selected && !this.items.Contains(item)) this.items.Add(item);
			if (!selected) this.items.Remove(item);
		}

		internal void Reset(IEnumerable<T> items)
		{
			this.items.Clear();
			this.items.AddRange(items.Distinct());
		}

		public IEnumerator<T> GetEnumerator()
		{
			return this.items.ToList().GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	public class SelectedRowsCollection : SelectedCollectionBase<UltraGridRow>
	{
	}

	public class SelectedCellsCollection : SelectedCollectionBase<UltraGridCell>
	{
	}

	public class SelectedColsCollection : SelectedCollectionBase<ColumnHeader>
	{
	}

	/// <summary>
	/// What is selected: rows, cells and columns.
	/// </summary>
	public class Selected
	{
		public Selected()
		{
		}

		internal Selected(Action changed)
		{
			this.Rows.Changed = changed;
			this.Cells.Changed = changed;
			this.Columns.Changed = changed;
		}

		public SelectedRowsCollection Rows { get; } = new SelectedRowsCollection();

		public SelectedCellsCollection Cells { get; } = new SelectedCellsCollection();

		public SelectedColsCollection Columns { get; } = new SelectedColsCollection();
	}
}
