// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), written from the callers in part 006.
// The grid control: binding to a list, rows and cells, edit mode, selection, sorting and actions. What
// the user sees is an inner DataGridView (GridView.cs) that shows this model.
namespace Infragistics.Win.UltraWinGrid
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Globalization;
	using System.Linq;
	using System.Text;
	using System.Windows.Forms;
	using Infragistics.Win.UltraWinDataSource;

	/// <summary>
	/// The grid. Bind it to an array, a list, a BindingSource or an <see cref="UltraDataSource"/>: each item
	/// becomes a row, each item property a column (columns the designer declares keep their settings;
	/// declared columns without a property keep their own values).
	/// </summary>
	public class UltraGridBase : Control, ISupportInitialize
	{
		private object dataSource;

		private IBindingList bindingList;

		private UltraDataSource boundDataSource;

		private int initCount;

		private bool bindPending;

		private int updateLock;

		private int internalLock;

		private int rowSyncLock;

		private bool resyncPending;

		private bool viewDirty = true;

		private bool visibleIndexValid;

		private readonly Dictionary<UltraGridRow, int> visibleIndexes = new Dictionary<UltraGridRow, int>();

		private UltraGridRow activeRow;

		private UltraGridCell activeCell;

		private int writingValue;

		private bool droppedDown;

		private bool exitingEditMode;

		public UltraGridBase()
		{
			this.DisplayLayout = new UltraGridLayout(this);
			this.Rows = new RowsCollection(this);
			this.Selected = new Selected(this.OnSelectionSet);
			this.View = new GridView(this) { Dock = DockStyle.Fill };
			this.Controls.Add(this.View);
		}

		#region Events

		public event CellEventHandler AfterCellUpdate;

		public event InitializeRowEventHandler InitializeRow;

		public event BeforeCellUpdateEventHandler BeforeCellUpdate;

		public event BeforeExitEditModeEventHandler BeforeExitEditMode;

		public event EventHandler AfterExitEditMode;

		public event CancelEventHandler BeforeEnterEditMode;

		public event BeforeSelectChangeEventHandler BeforeSelectChange;

		public event AfterSelectChangeEventHandler AfterSelectChange;

		public event ClickCellEventHandler ClickCell;

		public event DoubleClickCellEventHandler DoubleClickCell;

		public event CancelableCellEventHandler BeforeCellListDropDown;

		public event CellEventHandler AfterCellListCloseUp;

		/// <summary>
		/// Raised while a cell is edited, each time the edited value changes (typing, picking, ticking).
		/// </summary>
		public event CellEventHandler CellChange;

		public event CellDataErrorEventHandler CellDataError;

		public event CancelableCellEventHandler BeforeCellActivate;

		public event ErrorEventHandler Error;

		public event BandEventHandler AfterSortChange;

		#endregion

		#region Properties

		/// <summary>
		/// The inner DataGridView that shows the grid.
		/// </summary>
		internal GridView View { get; }

		public UltraGridLayout DisplayLayout { get; }

		/// <summary>
		/// The bound data: an array, an IList, an IListSource (BindingSource, <see cref="UltraDataSource"/>).
		/// Setting it (also to the same object) binds again and raises InitializeRow for every row.
		/// </summary>
		public object DataSource
		{
			get { return this.dataSource; }
			set
			{
				this.dataSource = value;
				this.Rebind();
			}
		}

		/// <summary>
		/// The rows of band 0 in shown order.
		/// </summary>
		public RowsCollection Rows { get; }

		public Selected Selected { get; }

		public TextRenderingMode TextRenderingMode { get; set; }

		public DefaultableBoolean UseFlatMode { get; set; }

		/// <summary>
		/// The row of the active cell, or the row made active on its own.
		/// </summary>
		public UltraGridRow ActiveRow
		{
			get { return this.activeRow; }
			set
			{
				if (this.activeRow == value) return;
				if (!this.ExitEditModeCore(false)) return;
				this.activeRow = value;
				if (this.activeCell != null && this.activeCell.Row != value) this.activeCell = null;
				this.View.SyncCurrentCell();
			}
		}

		/// <summary>
		/// The cell that has the focus; setting it raises BeforeCellActivate (which may cancel).
		/// </summary>
		public UltraGridCell ActiveCell
		{
			get { return this.activeCell; }
			set
			{
				if (this.activeCell == value) return;
				if (!this.ExitEditModeCore(false)) return;
				if (value != null)
				{
					var e = new CancelableCellEventArgs(value);
					this.BeforeCellActivate?.Invoke(this, e);
					if (e.Cancel) return;
					this.activeRow = value.Row;
				}

				this.activeCell = value;
				this.View.SyncCurrentCell();
			}
		}

		/// <summary>
		/// The cell in edit mode, or null.
		/// </summary>
		public UltraGridCell EditCell { get; private set; }

		public UltraGridState CurrentState => this.EditCell != null ? UltraGridState.InEditMode : UltraGridState.None;

		/// <summary>
		/// The value being edited (text typed or item picked).
		/// </summary>
		internal object EditValue { get; private set; }

		/// <summary>
		/// Whether the edited value was changed since edit mode began.
		/// </summary>
		internal bool EditDirty { get; private set; }

		internal string EditText => this.EditValue as string ?? this.EditCell?.FormatValue(this.EditValue) ?? string.Empty;

		internal bool IsDroppedDown => this.droppedDown;

		private UltraGridBand BaseBand => this.DisplayLayout.Bands[0];

		#endregion

		#region ISupportInitialize

		public void BeginInit()
		{
			this.initCount++;
		}

		public void EndInit()
		{
			if (this.initCount > 0) this.initCount--;
			if (this.initCount > 0) return;
			if (this.bindPending) this.Rebind();
			this.RequestViewSync();
		}

		#endregion

		#region Update locks

		/// <summary>
		/// Stops redrawing until the matching <see cref="EndUpdate"/>.
		/// </summary>
		public void BeginUpdate()
		{
			this.updateLock++;
		}

		public void EndUpdate()
		{
			if (this.updateLock > 0) this.updateLock--;
			if (this.updateLock == 0) this.RequestViewSync();
		}

		/// <summary>
		/// Holds back the rows' following of list changes until <see cref="ResumeRowSynchronization"/>.
		/// </summary>
		public void SuspendRowSynchronization()
		{
			this.rowSyncLock++;
		}

		public void ResumeRowSynchronization()
		{
			if (this.rowSyncLock > 0) this.rowSyncLock--;
			if (this.rowSyncLock == 0 && this.resyncPending)
			{
				this.resyncPending = false;
				this.Rebind();
			}
		}

		#endregion

		#region Binding

		/// <summary>
		/// Binds the data source again.
		/// </summary>
		public void DataBind()
		{
			this.Rebind();
		}

		private void Rebind()
		{
			if (this.initCount > 0)
			{
				this.bindPending = true;
				return;
			}

			this.bindPending = false;
			this.resyncPending = false;
			this.DropEdit();
			this.Unsubscribe();

			var list = ResolveList(this.dataSource, null, out var properties, out var notifier);

			this.internalLock++;
			try
			{
				this.BindColumns(properties);

				this.activeCell = null;
				this.activeRow = null;
				this.Selected.Rows.Reset(new UltraGridRow[0]);
				this.Selected.Cells.Reset(new UltraGridCell[0]);
				this.Selected.Columns.Reset(new ColumnHeader[0]);

				this.Rows.List.Clear();
				for (var i = 0; i < list.Count; i++)
				{
					this.Rows.List.Add(new UltraGridRow(this, this.BaseBand, list[i], i));
				}

				this.SortRows();
				this.Subscribe(notifier);

				foreach (var row in this.Rows.List.ToArray())
				{
					this.InitializeRow?.Invoke(this, new InitializeRowEventArgs(row, false));
				}
			}
			finally
			{
				this.internalLock--;
			}

			this.viewDirty = true;
			this.RequestViewSync();
		}

		/// <summary>
		/// The items of a data source (array, list, IListSource, BindingSource, single object), their
		/// properties, and the list that reports changes.
		/// </summary>
		private static IList ResolveList(object source, string member, out PropertyDescriptorCollection properties, out IBindingList notifier)
		{
			properties = new PropertyDescriptorCollection(new PropertyDescriptor[0]);
			notifier = null;
			if (source == null) return new object[0];
			if (source is BindingSource bindingSource)
			{
				notifier = bindingSource;
				if (bindingSource.DataSource is Type itemType)
				{
					properties = TypeDescriptor.GetProperties(itemType);
					return bindingSource;
				}

				ResolveList(bindingSource.DataSource, bindingSource.DataMember, out properties, out _);
				return bindingSource;
			}

			if (source is IListSource listSource) source = listSource.GetList();
			if (!string.IsNullOrEmpty(member) && source != null)
			{
				var owner = source is IList members && members.Count > 0 ? members[0] : source;
				source = TypeDescriptor.GetProperties(owner).Find(member, true)?.GetValue(owner);
			}

			if (source is Type type)
			{
				properties = TypeDescriptor.GetProperties(type);
				return new object[0];
			}

			IList list;
			if (source is IList sourceList)
			{
				list = sourceList;
			}
			else if (source is IEnumerable items && !(source is string))
			{
				list = items.Cast<object>().ToList();
			}
			else
			{
				list = source == null ? new object[0] : new[] { source };
			}

			notifier = source as IBindingList;
			if (source is ITypedList typed)
			{
				properties = typed.GetItemProperties(null);
				return list;
			}

			var elementType = ItemType(source);
			if (elementType != null && elementType != typeof(object))
			{
				properties = TypeDescriptor.GetProperties(elementType);
			}
			else if (list.Count > 0 && list[0] != null)
			{
				properties = TypeDescriptor.GetProperties(list[0]);
			}

			return list;
		}

		/// <summary>
		/// The item type a list declares: an array's element type, the T of IEnumerable&lt;T&gt;, or its indexer's type.
		/// </summary>
		private static Type ItemType(object list)
		{
			var type = list?.GetType();
			if (type == null) return null;
			if (type.IsArray) return type.GetElementType();
			var enumerable = type.GetInterfaces().FirstOrDefault(i => i.IsGenericType && i.GetGenericTypeDefinition() == typeof(IEnumerable<>));
			if (enumerable != null) return enumerable.GetGenericArguments()[0];
			if (!(list is IList)) return type;
			return type.GetProperties().FirstOrDefault(p => p.Name == "Item" && p.GetIndexParameters().Length == 1 && p.GetIndexParameters()[0].ParameterType == typeof(int))?.PropertyType;
		}

		/// <summary>
		/// Matches the band's columns with the item properties: declared columns take the property of their
		/// key, properties without a column get one, columns that binding added for a gone property go.
		/// </summary>
		private void BindColumns(PropertyDescriptorCollection properties)
		{
			var band = this.BaseBand;
			var childBandKeys = new HashSet<string>(this.DisplayLayout.Bands.Skip(1).Select(b => b.Key ?? string.Empty), StringComparer.OrdinalIgnoreCase);
			var bindable = properties.Cast<PropertyDescriptor>().Where(p => !childBandKeys.Contains(p.Name)).ToList();

			foreach (var column in band.Columns.ToArray())
			{
				column.Property = bindable.FirstOrDefault(p => string.Equals(p.Name, column.Key, StringComparison.Ordinal))
					?? bindable.FirstOrDefault(p => string.Equals(p.Name, column.Key, StringComparison.OrdinalIgnoreCase));
				if (column.Property == null && column.AddedByBinding) band.Columns.Remove(column);
			}

			foreach (var property in bindable)
			{
				if (band.Columns.Any(c => c.Property == property)) continue;
				band.Columns.Add(new UltraGridColumn(property.Name) { Property = property, AddedByBinding = true });
			}

			// Enum columns shown as lists get the enum's values when nobody gave them a list.
			foreach (var column in band.Columns.Where(c => c.ValueList == null && c.Property != null))
			{
				var type = Nullable.GetUnderlyingType(column.DataType) ?? column.DataType;
				var listStyle = column.Style == ColumnStyle.DropDownList || column.Style == ColumnStyle.DropDown || column.Style == ColumnStyle.DropDownValidate;
				if (!type.IsEnum || !listStyle) continue;
				var valueList = new ValueList();
				valueList.ValueListItems.AddRange(Enum.GetValues(type).Cast<object>().Select(v => new ValueListItem(v, v.ToString())));
				column.ValueList = valueList;
			}
		}

		private void Subscribe(IBindingList notifier)
		{
			this.boundDataSource = this.dataSource as UltraDataSource;
			if (this.boundDataSource != null)
			{
				this.boundDataSource.ListChanged += this.OnListChanged;
				return;
			}

			this.bindingList = notifier;
			if (this.bindingList != null) this.bindingList.ListChanged += this.OnListChanged;
		}

		private void Unsubscribe()
		{
			if (this.boundDataSource != null) this.boundDataSource.ListChanged -= this.OnListChanged;
			if (this.bindingList != null) this.bindingList.ListChanged -= this.OnListChanged;
			this.boundDataSource = null;
			this.bindingList = null;
		}

		/// <summary>
		/// Follows a change of the bound list: a changed item re-initializes its row, anything else binds again.
		/// </summary>
		private void OnListChanged(object sender, ListChangedEventArgs e)
		{
			if (this.writingValue > 0) return;
			if (e.ListChangedType == ListChangedType.ItemChanged)
			{
				var row = this.Rows.List.FirstOrDefault(r => r.ListIndex == e.NewIndex);
				if (row == null) return;
				this.InitializeRow?.Invoke(this, new InitializeRowEventArgs(row, true));
				this.OnRowChanged(row);
				return;
			}

			if (this.rowSyncLock > 0)
			{
				this.resyncPending = true;
				return;
			}

			this.Rebind();
		}

		#endregion

		#region Rows

		/// <summary>
		/// The first row in shown order, or null.
		/// </summary>
		public UltraGridRow GetRow(ChildRow child)
		{
			return this.Rows.Count == 0 ? null : this.Rows[0];
		}

		internal int GetVisibleIndex(UltraGridRow row)
		{
			if (!this.visibleIndexValid)
			{
				this.visibleIndexes.Clear();
				var next = 0;
				foreach (var r in this.Rows.List)
				{
					this.visibleIndexes[r] = r.HiddenResolved ? -1 : next++;
				}

				this.visibleIndexValid = true;
			}

			return this.visibleIndexes.TryGetValue(row, out var index) ? index : -1;
		}

		internal IEnumerable<UltraGridRow> VisibleRows => this.Rows.List.Where(r => !r.HiddenResolved);

		internal void OnRowHiddenChanged(UltraGridRow row)
		{
			this.visibleIndexValid = false;
			if (row.Hidden)
			{
				this.Selected.Rows.Set(row, false);
				if (this.activeRow == row) this.ActiveRow = null;
			}

			this.OnLayoutChanged();
		}

		/// <summary>
		/// Orders the rows by the sorted columns (in the order their sort was set), else by list position.
		/// </summary>
		private void SortRows()
		{
			var sorted = this.BaseBand.Columns.Where(c => c.SortIndicator != SortIndicator.None).OrderBy(c => c.SortOrder).ToList();
			IEnumerable<UltraGridRow> ordered = this.Rows.List.OrderBy(r => 0);
			foreach (var column in sorted)
			{
				var comparer = Comparer<UltraGridRow>.Create((a, b) => CompareValues(a.Cells[column].Value, b.Cells[column].Value, a.Cells[column], b.Cells[column]));
				ordered = column.SortIndicator == SortIndicator.Descending
					? ((IOrderedEnumerable<UltraGridRow>)ordered).ThenByDescending(r => r, comparer)
					: ((IOrderedEnumerable<UltraGridRow>)ordered).ThenBy(r => r, comparer);
			}

			var rows = ((IOrderedEnumerable<UltraGridRow>)ordered).ThenBy(r => r.ListIndex).ToList();
			this.Rows.List.Clear();
			this.Rows.List.AddRange(rows);
			for (var i = 0; i < rows.Count; i++)
			{
				rows[i].Index = i;
			}

			this.visibleIndexValid = false;
		}

		private static int CompareValues(object a, object b, UltraGridCell cellA, UltraGridCell cellB)
		{
			if (a == null || a is DBNull) return b == null || b is DBNull ? 0 : -1;
			if (b == null || b is DBNull) return 1;
			if (a.GetType() == b.GetType() && a is IComparable comparable) return comparable.CompareTo(b);
			return string.Compare(cellA.Text, cellB.Text, StringComparison.CurrentCulture);
		}

		internal void OnSortChanged(UltraGridBand band)
		{
			if (band != this.BaseBand || this.initCount > 0) return;
			this.SortRows();
			this.OnLayoutChanged();
			this.AfterSortChange?.Invoke(this, new BandEventArgs());
		}

		#endregion

		#region Values

		/// <summary>
		/// Sets a cell's value from code: converted to the column's type, then as a user's edit.
		/// </summary>
		internal void SetCellValue(UltraGridCell cell, object value)
		{
			if (!TryConvert(value, cell.Column.DataType, out var converted))
			{
				throw new ArgumentException($"'{value}' is not a value of type {cell.Column.DataType.Name} for the column '{cell.Column.Key}'.", nameof(value));
			}

			if (cell.Column.Property?.IsReadOnly == true)
			{
				throw new InvalidOperationException($"The column '{cell.Column.Key}' is read-only.");
			}

			this.UpdateCell(cell, converted, null);
		}

		/// <summary>
		/// Raises BeforeCellUpdate; unless it cancels, writes the value (when the handler did not write the cell
		/// itself) and raises AfterCellUpdate.
		/// </summary>
		private bool UpdateCell(UltraGridCell cell, object newValue, Action afterWrite)
		{
			var before = new BeforeCellUpdateEventArgs(cell, newValue);
			var writes = cell.WriteCount;
			this.BeforeCellUpdate?.Invoke(this, before);
			if (before.Cancel) return false;
			if (cell.WriteCount == writes) this.WriteValue(cell, newValue);
			afterWrite?.Invoke();
			this.AfterCellUpdate?.Invoke(this, new CellEventArgs(cell));
			return true;
		}

		private void WriteValue(UltraGridCell cell, object value)
		{
			cell.WriteCount++;
			this.writingValue++;
			try
			{
				if (cell.Column.Property != null)
				{
					cell.Column.Property.SetValue(cell.Row.ListObject, value);
				}
				else
				{
					cell.UnboundValue = value;
				}
			}
			finally
			{
				this.writingValue--;
			}

			if (cell.IsInEditMode && !this.exitingEditMode)
			{
				this.EditValue = value;
				this.EditDirty = false;
				this.View.OnEditValueChanged();
			}

			this.OnRowChanged(cell.Row);
		}

		/// <summary>
		/// Converts <paramref name="value"/> to <paramref name="type"/>; blank text and null become null where
		/// the type allows it.
		/// </summary>
		internal static bool TryConvert(object value, Type type, out object result)
		{
			result = value;
			if (type == typeof(object)) return true;
			var underlying = Nullable.GetUnderlyingType(type);
			var target = underlying ?? type;
			if (value == null || value is DBNull || (value is string blank && blank.Trim().Length == 0 && target != typeof(string)))
			{
				result = null;
				return underlying != null || !type.IsValueType;
			}

			if (target.IsInstanceOfType(value)) return true;
			try
			{
				if (target.IsEnum)
				{
					result = value is string name
						? Enum.Parse(target, name.Trim(), true)
						: Enum.ToObject(target, Convert.ChangeType(value, Enum.GetUnderlyingType(target), CultureInfo.InvariantCulture));
					return true;
				}

				if (target == typeof(string))
				{
					result = Convert.ToString(value, CultureInfo.CurrentCulture);
					return true;
				}

				if (value is IConvertible && typeof(IConvertible).IsAssignableFrom(target))
				{
					result = Convert.ChangeType(value is string text ? text.Trim() : value, target, CultureInfo.CurrentCulture);
					return true;
				}

				var converter = TypeDescriptor.GetConverter(target);
				if (converter.CanConvertFrom(value.GetType()))
				{
					result = converter.ConvertFrom(null, CultureInfo.CurrentCulture, value);
					return true;
				}
			}
			catch (Exception)
			{
				// Any failure of the conversion means the value does not fit the type.
			}

			result = null;
			return false;
		}

		/// <summary>
		/// Converts the edited value for the cell and checks it against the column's style and range.
		/// </summary>
		private bool TryConvertEdit(UltraGridCell cell, object editValue, out object result, out string error)
		{
			var value = editValue;
			var type = cell.Column.DataType;
			var target = Nullable.GetUnderlyingType(type) ?? type;
			if (value is string text)
			{
				var item = cell.ValueListResolved?.FindByText(text);
				if (item != null)
				{
					value = item.DataValue;
				}
				else if (target != typeof(string) && target != typeof(object) && cell.Column.PromptChar != '\0')
				{
					value = text.Replace(cell.Column.PromptChar, ' ').Trim();
				}
			}

			error = null;
			if (cell.Column.Property?.IsReadOnly == true)
			{
				result = null;
				error = $"The column '{cell.Column.Header.Caption}' cannot be changed.";
				return false;
			}

			if (!TryConvert(value, type, out result))
			{
				error = $"'{editValue}' is not a valid value for '{cell.Column.Header.Caption}'.";
				return false;
			}

			if (result == null || !IsNumber(result)) return true;
			var number = Convert.ToDecimal(result, CultureInfo.InvariantCulture);
			var style = cell.StyleResolved;
			var styleName = style.ToString();
			if ((styleName.Contains("NonNegative") && number < 0) || (styleName.Contains("Positive") && !styleName.Contains("NonNegative") && number <= 0)
				|| !InRange(number, cell.Column.MinValue, cell.Column.MaxValue)
				|| (cell.NumericEditor != null && !InRange(number, cell.NumericEditor.MinValue, cell.NumericEditor.MaxValue)))
			{
				error = $"'{editValue}' is out of the range of '{cell.Column.Header.Caption}'.";
				return false;
			}

			return true;
		}

		private static bool IsNumber(object value)
		{
			var code = Type.GetTypeCode(value.GetType());
			return !value.GetType().IsEnum && code >= TypeCode.SByte && code <= TypeCode.Decimal;
		}

		private static bool InRange(decimal number, object min, object max)
		{
			try
			{
				if (min != null && !(min is DBNull) && number < Convert.ToDecimal(min, CultureInfo.InvariantCulture)) return false;
				if (max != null && !(max is DBNull) && number > Convert.ToDecimal(max, CultureInfo.InvariantCulture)) return false;
			}
			catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
			{
				// A bound that is not a number does not limit.
			}

			return true;
		}

		#endregion

		#region Edit mode

		/// <summary>
		/// Puts the active cell in edit mode if it may be edited; raises BeforeEnterEditMode (which may cancel).
		/// </summary>
		private bool EnterEditMode()
		{
			if (this.EditCell != null) return true;
			var cell = this.activeCell;
			if (cell == null || cell.ActivationResolved != Activation.AllowEdit || cell.Hidden || cell.Row.HiddenResolved) return false;
			var e = new CancelEventArgs();
			this.BeforeEnterEditMode?.Invoke(this, e);
			if (e.Cancel || this.activeCell != cell) return false;
			this.EditCell = cell;
			this.EditValue = cell.Value;
			this.EditDirty = false;
			this.View.OnEditStarted();
			return true;
		}

		/// <summary>
		/// Changes the edited value; from the user it raises CellChange.
		/// </summary>
		internal void SetEditValue(object value, bool fromUser)
		{
			if (this.EditCell == null) return;
			if (!Equals(this.EditValue, value))
			{
				this.EditValue = value;
				this.EditDirty = true;
			}

			if (!fromUser)
			{
				this.View.OnEditValueChanged();
				return;
			}

			this.CellChange?.Invoke(this, new CellEventArgs(this.EditCell));
		}

		/// <summary>
		/// Leaves edit mode: raises BeforeExitEditMode (which may cancel), then commits a changed value unless
		/// <paramref name="cancel"/>. Returns false while the cell stays in edit mode (cancelled, refused value).
		/// </summary>
		internal bool ExitEditModeCore(bool cancel)
		{
			if (this.EditCell == null) return true;
			if (this.exitingEditMode) return false;
			if (this.droppedDown)
			{
				this.CloseUp();
				if (this.EditCell == null) return true;
			}

			var cell = this.EditCell;
			var before = new BeforeExitEditModeEventArgs(cancel);
			this.BeforeExitEditMode?.Invoke(this, before);
			if (before.Cancel || this.EditCell != cell) return this.EditCell == null;

			if (cancel || !this.EditDirty)
			{
				this.EndEdit();
				this.AfterExitEditMode?.Invoke(this, EventArgs.Empty);
				return true;
			}

			if (!this.TryConvertEdit(cell, this.EditValue, out var newValue, out var error))
			{
				var dataError = new CellDataErrorEventArgs(false);
				this.CellDataError?.Invoke(this, dataError);
				if (dataError.RaiseErrorEvent) this.View.ShowCellError(cell, error);
				if (dataError.StayInEditMode || this.EditCell != cell) return false;
				this.EndEdit();
				this.AfterExitEditMode?.Invoke(this, EventArgs.Empty);
				return true;
			}

			this.exitingEditMode = true;
			bool updated;
			try
			{
				this.EditDirty = false;
				updated = this.UpdateCell(cell, newValue, () =>
				{
					this.exitingEditMode = false;
					this.EndEdit();
				});
			}
			finally
			{
				this.exitingEditMode = false;
			}

			if (!updated)
			{
				this.EditDirty = this.EditCell == cell;
				return this.EditCell == null;
			}

			this.AfterExitEditMode?.Invoke(this, EventArgs.Empty);
			return true;
		}

		private void EndEdit()
		{
			var cell = this.EditCell;
			this.EditCell = null;
			this.EditValue = null;
			this.EditDirty = false;
			this.droppedDown = false;
			if (cell != null) this.View.OnEditEnded(cell);
		}

		/// <summary>
		/// Ends edit mode without events (the rows are being rebuilt).
		/// </summary>
		private void DropEdit()
		{
			this.EditCell = null;
			this.EditValue = null;
			this.EditDirty = false;
			this.droppedDown = false;
			this.View.OnEditDropped();
		}

		/// <summary>
		/// Opens the drop-down list of the active cell: enters edit mode and raises BeforeCellListDropDown.
		/// </summary>
		private bool DropDown(bool toggle)
		{
			var cell = this.activeCell;
			if (cell == null || cell.ValueListResolved == null) return false;
			if (this.droppedDown)
			{
				if (toggle) this.CloseUp();
				return true;
			}

			if (!this.EnterEditMode()) return false;
			var e = new CancelableCellEventArgs(cell);
			this.droppedDown = true;
			this.BeforeCellListDropDown?.Invoke(this, e);
			if (e.Cancel)
			{
				this.droppedDown = false;
				return false;
			}

			this.View.ShowDropDown(cell);
			return true;
		}

		/// <summary>
		/// Closes the open drop-down list and raises AfterCellListCloseUp.
		/// </summary>
		internal void CloseUp()
		{
			if (!this.droppedDown) return;
			this.droppedDown = false;
			var cell = this.EditCell;
			this.View.HideDropDown();
			if (cell != null) this.AfterCellListCloseUp?.Invoke(this, new CellEventArgs(cell));
		}

		#endregion

		#region Actions

		public bool PerformAction(UltraGridAction action)
		{
			return this.PerformAction(action, false, false);
		}

		/// <summary>
		/// Runs an action as the keyboard would (shift and control keys as given).
		/// </summary>
		public bool PerformAction(UltraGridAction action, bool shift, bool control)
		{
			switch (action)
			{
				case UltraGridAction.EnterEditMode:
					return this.EnterEditMode();
				case UltraGridAction.ExitEditMode:
				case UltraGridAction.CommitRow:
					return this.ExitEditModeCore(false);
				case UltraGridAction.AboveCell:
					return this.MoveVertically(-1);
				case UltraGridAction.BelowCell:
					return this.MoveVertically(1);
				case UltraGridAction.ToggleDropdown:
					return this.DropDown(true);
				case UltraGridAction.ShowDropDown:
					return this.DropDown(false);
				default:
					return false;
			}
		}

		private bool MoveVertically(int step)
		{
			var row = this.activeCell?.Row ?? this.activeRow;
			if (row == null || !this.ExitEditModeCore(false)) return false;
			var rows = this.VisibleRows.ToList();
			var index = rows.IndexOf(row) + step;
			if (index < 0 || index >= rows.Count) return false;
			var column = this.activeCell?.Column;
			if (column != null)
			{
				this.ActiveCell = rows[index].Cells[column];
			}
			else
			{
				this.ActiveRow = rows[index];
			}

			return true;
		}

		/// <summary>
		/// Copies the selected cells (or the cells of the selected rows) to the clipboard as tab-separated
		/// text; a cut then empties the editable ones.
		/// </summary>
		internal void CopyCells(bool cut)
		{
			var cells = this.Selected.Cells.Concat(this.Selected.Rows.SelectMany(r => r.Cells)).Where(c => !c.Hidden).Distinct().ToList();
			if (cells.Count == 0 && this.activeCell != null) cells.Add(this.activeCell);
			if (cells.Count == 0) return;
			var text = new StringBuilder();
			foreach (var row in cells.GroupBy(c => c.Row).OrderBy(g => g.Key.VisibleIndex))
			{
				text.AppendLine(string.Join("\t", row.OrderBy(c => c.Column.Header.VisiblePosition).ThenBy(c => c.Column.Index).Select(c => c.Text)));
			}

			Clipboard.SetText(text.ToString());
			if (!cut) return;
			foreach (var cell in cells.Where(c => c.ActivationResolved == Activation.AllowEdit))
			{
				if (TryConvert(null, cell.Column.DataType, out var empty) || TryConvert(string.Empty, cell.Column.DataType, out empty))
				{
					this.UpdateCell(cell, empty, null);
				}
			}
		}

		/// <summary>
		/// Pastes tab-separated clipboard text from the active cell on; a value that does not fit raises Error.
		/// </summary>
		internal void PasteCells()
		{
			var start = this.activeCell;
			if (start == null || !Clipboard.ContainsText()) return;
			var lines = Clipboard.GetText().Replace("\r\n", "\n").TrimEnd('\n').Split('\n');
			var rows = this.VisibleRows.ToList();
			var columns = this.View.ShownColumns;
			var rowStart = rows.IndexOf(start.Row);
			var columnStart = columns.IndexOf(start.Column);
			if (rowStart < 0 || columnStart < 0) return;
			for (var r = 0; r < lines.Length && rowStart + r < rows.Count; r++)
			{
				var values = lines[r].Split('\t');
				for (var c = 0; c < values.Length && columnStart + c < columns.Count; c++)
				{
					var cell = rows[rowStart + r].Cells[columns[columnStart + c]];
					if (cell.ActivationResolved != Activation.AllowEdit) continue;
					if (this.TryConvertEdit(cell, values[c], out var value, out var error))
					{
						this.UpdateCell(cell, value, null);
						continue;
					}

					var e = new ErrorEventArgs(ErrorType.MultiCellOperation, new MultiCellOperationErrorInfo(MultiCellOperation.Paste));
					this.Error?.Invoke(this, e);
					if (!e.Cancel) this.View.ShowCellError(cell, error);
					return;
				}
			}
		}

		#endregion

		#region From the view

		/// <summary>
		/// Applies a selection the user made: raises BeforeSelectChange (which may cancel) and AfterSelectChange.
		/// </summary>
		internal bool SelectFromUser(IEnumerable<UltraGridRow> rows, IEnumerable<UltraGridCell> cells)
		{
			var newSelection = new Selected();
			newSelection.Rows.Reset(rows);
			newSelection.Cells.Reset(cells);
			if (newSelection.Rows.SequenceEqual(this.Selected.Rows) && newSelection.Cells.SequenceEqual(this.Selected.Cells)) return true;
			var e = new BeforeSelectChangeEventArgs(newSelection);
			this.BeforeSelectChange?.Invoke(this, e);
			if (e.Cancel) return false;
			this.Selected.Rows.Reset(newSelection.Rows);
			this.Selected.Cells.Reset(newSelection.Cells);
			this.AfterSelectChange?.Invoke(this, new AfterSelectChangeEventArgs());
			return true;
		}

		internal void RaiseClickCell(UltraGridCell cell)
		{
			this.ClickCell?.Invoke(this, new ClickCellEventArgs(cell));
		}

		internal void RaiseDoubleClickCell(UltraGridCell cell)
		{
			this.DoubleClickCell?.Invoke(this, new DoubleClickCellEventArgs(cell));
		}

		internal void RaiseKeyDown(KeyEventArgs e)
		{
			this.OnKeyDown(e);
		}

		internal void RaiseMouse(MouseEventArgs e, bool down)
		{
			if (down)
			{
				this.OnMouseDown(e);
			}
			else
			{
				this.OnMouseUp(e);
			}
		}

		#endregion

		#region To the view

		internal void OnLayoutChanged()
		{
			this.viewDirty = true;
			this.RequestViewSync();
		}

		internal void OnRowChanged(UltraGridRow row)
		{
			if (!this.viewDirty) this.View.InvalidateRow(row);
		}

		internal void OnSelectionSet()
		{
			if (!this.viewDirty) this.View.SyncSelection();
		}

		internal void RequestViewSync()
		{
			if (!this.viewDirty || this.updateLock > 0 || this.internalLock > 0 || this.initCount > 0 || !this.View.IsHandleCreated) return;
			this.viewDirty = false;
			this.View.SyncAll();
		}

		protected override void OnContextMenuStripChanged(EventArgs e)
		{
			base.OnContextMenuStripChanged(e);
			this.View.ContextMenuStrip = this.ContextMenuStrip;
		}

		protected override void OnLeave(EventArgs e)
		{
			base.OnLeave(e);
			this.OnLostFocus(e);
		}

		protected override void OnGotFocus(EventArgs e)
		{
			base.OnGotFocus(e);
			if (this.View.CanFocus) this.View.Focus();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing) this.Unsubscribe();
			base.Dispose(disposing);
		}

		#endregion
	}

	/// <summary>
	/// The grid control that windows place.
	/// </summary>
	public class UltraGrid : UltraGridBase
	{
	}
}
