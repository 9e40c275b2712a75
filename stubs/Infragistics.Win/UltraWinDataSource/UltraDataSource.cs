// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinDataSource), written from the callers in part 006.
namespace Infragistics.Win.UltraWinDataSource
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Linq;

	/// <summary>
	/// A table kept in memory for a grid: columns declared in code, rows added as arrays of values.
	/// A grid bound to it shows its rows and follows its changes.
	/// </summary>
	public class UltraDataSource : Component, IListSource, ISupportInitialize
	{
		private int initCount;

		private bool changedWhileInit;

		public UltraDataSource()
		{
			this.Band = new UltraDataBand(this);
			this.Rows = new UltraDataRowsCollection(this);
		}

		public UltraDataSource(IContainer container)
			: this()
		{
			container?.Add(this);
		}

		/// <summary>
		/// The band: the columns of the table.
		/// </summary>
		public UltraDataBand Band { get; }

		public UltraDataRowsCollection Rows { get; }

		/// <summary>
		/// Whether a bound grid may add rows; stored only.
		/// </summary>
		public bool AllowAdd { get; set; } = true;

		/// <summary>
		/// Whether a bound grid may delete rows; stored only.
		/// </summary>
		public bool AllowDelete { get; set; } = true;

		/// <summary>
		/// Raised when rows, columns or values change.
		/// </summary>
		internal event ListChangedEventHandler ListChanged;

		bool IListSource.ContainsListCollection => false;

		IList IListSource.GetList()
		{
			return this.Rows;
		}

		public void BeginInit()
		{
			this.initCount++;
		}

		public void EndInit()
		{
			if (this.initCount > 0) this.initCount--;
			if (this.initCount == 0 && this.changedWhileInit)
			{
				this.changedWhileInit = false;
				this.OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
			}
		}

		internal void OnListChanged(ListChangedEventArgs e)
		{
			if (this.initCount > 0)
			{
				this.changedWhileInit = true;
				return;
			}

			this.ListChanged?.Invoke(this, e);
		}
	}

	/// <summary>
	/// The columns of an <see cref="UltraDataSource"/>.
	/// </summary>
	public class UltraDataBand
	{
		internal UltraDataBand(UltraDataSource owner)
		{
			this.Owner = owner;
			this.Columns = new UltraDataColumnsCollection(this);
		}

		internal UltraDataSource Owner { get; }

		public string Key { get; set; }

		public UltraDataColumnsCollection Columns { get; }
	}

	/// <summary>
	/// A column of an <see cref="UltraDataSource"/>.
	/// </summary>
	public class UltraDataColumn
	{
		public UltraDataColumn(string key)
		{
			this.Key = key;
		}

		public string Key { get; set; }

		/// <summary>
		/// Type of the column's values; string unless set.
		/// </summary>
		public Type DataType { get; set; } = typeof(string);

		/// <summary>
		/// Value of the column in a row that was not given one.
		/// </summary>
		public object DefaultValue { get; set; }

		/// <summary>
		/// Whether the column may hold no value; stored only.
		/// </summary>
		public DefaultableBoolean AllowDBNull { get; set; }

		internal UltraDataBand Band { get; set; }

		/// <summary>
		/// Position of the column in its band.
		/// </summary>
		public int Index => this.Band?.Columns.IndexOf(this) ?? -1;
	}

	/// <summary>
	/// The columns of a band; adding or removing one makes a bound grid bind again.
	/// </summary>
	public class UltraDataColumnsCollection : IEnumerable<UltraDataColumn>
	{
		private readonly List<UltraDataColumn> columns = new List<UltraDataColumn>();

		private readonly UltraDataBand band;

		internal UltraDataColumnsCollection(UltraDataBand band)
		{
			this.band = band;
		}

		public int Count => this.columns.Count;

		public UltraDataColumn this[int index] => this.columns[index];

		public UltraDataColumn this[string key] => this.columns.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.Ordinal))
			?? this.columns.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));

		public UltraDataColumn Add(string key, Type dataType)
		{
			var column = new UltraDataColumn(key) { DataType = dataType ?? typeof(string) };
			this.Insert(column);
			this.Changed();
			return column;
		}

		public void AddRange(object[] columns)
		{
			foreach (var column in columns.Cast<UltraDataColumn>())
			{
				this.Insert(column);
			}

			this.Changed();
		}

		public void RemoveAt(int index)
		{
			this.columns[index].Band = null;
			this.columns.RemoveAt(index);
			this.Changed();
		}

		internal int IndexOf(UltraDataColumn column)
		{
			return this.columns.IndexOf(column);
		}

		private void Insert(UltraDataColumn column)
		{
			column.Band = this.band;
			this.columns.Add(column);
		}

		private void Changed()
		{
			this.band.Owner.OnListChanged(new ListChangedEventArgs(ListChangedType.PropertyDescriptorChanged, -1));
		}

		public IEnumerator<UltraDataColumn> GetEnumerator()
		{
			return this.columns.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// A row of an <see cref="UltraDataSource"/>: one value per column.
	/// </summary>
	public class UltraDataRow
	{
		private readonly Dictionary<UltraDataColumn, object> values = new Dictionary<UltraDataColumn, object>();

		internal UltraDataRow(UltraDataRowsCollection rows)
		{
			this.Rows = rows;
		}

		internal UltraDataRowsCollection Rows { get; }

		/// <summary>
		/// Free data that the owner hangs on the row.
		/// </summary>
		public object Tag { get; set; }

		public object this[UltraDataColumn column]
		{
			get { return this.values.TryGetValue(column, out var value) ? value : column.DefaultValue; }
			set
			{
				this.values[column] = value;
				this.Rows.OnRowChanged(this);
			}
		}

		internal void SetInitialValue(UltraDataColumn column, object value)
		{
			this.values[column] = value;
		}
	}

	/// <summary>
	/// The rows of an <see cref="UltraDataSource"/>; as a list it is what a grid binds.
	/// </summary>
	public class UltraDataRowsCollection : IList, ITypedList, IEnumerable<UltraDataRow>
	{
		private readonly List<UltraDataRow> rows = new List<UltraDataRow>();

		private readonly UltraDataSource owner;

		internal UltraDataRowsCollection(UltraDataSource owner)
		{
			this.owner = owner;
		}

		internal UltraDataBand Band => this.owner.Band;

		public int Count => this.rows.Count;

		public UltraDataRow this[int index] => this.rows[index];

		/// <summary>
		/// Adds a row with <paramref name="values"/> in column order.
		/// </summary>
		public UltraDataRow Add(object[] values)
		{
			var row = new UltraDataRow(this);
			var columns = this.Band.Columns.ToArray();
			for (var i = 0; i < columns.Length && values != null && i < values.Length; i++)
			{
				row.SetInitialValue(columns[i], values[i]);
			}

			this.rows.Add(row);
			this.owner.OnListChanged(new ListChangedEventArgs(ListChangedType.ItemAdded, this.rows.Count - 1));
			return row;
		}

		public void Clear()
		{
			this.rows.Clear();
			this.owner.OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
		}

		internal void OnRowChanged(UltraDataRow row)
		{
			this.owner.OnListChanged(new ListChangedEventArgs(ListChangedType.ItemChanged, this.rows.IndexOf(row)));
		}

		public IEnumerator<UltraDataRow> GetEnumerator()
		{
			return this.rows.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}

		PropertyDescriptorCollection ITypedList.GetItemProperties(PropertyDescriptor[] listAccessors)
		{
			return new PropertyDescriptorCollection(this.Band.Columns.Select(c => (PropertyDescriptor)new ColumnDescriptor(c)).ToArray());
		}

		string ITypedList.GetListName(PropertyDescriptor[] listAccessors)
		{
			return this.Band.Key;
		}

		object IList.this[int index]
		{
			get { return this.rows[index]; }
			set { throw new NotSupportedException(); }
		}

		bool IList.IsReadOnly => true;

		bool IList.IsFixedSize => false;

		bool ICollection.IsSynchronized => false;

		object ICollection.SyncRoot => this;

		int IList.Add(object value)
		{
			throw new NotSupportedException();
		}

		bool IList.Contains(object value)
		{
			return value is UltraDataRow row && this.rows.Contains(row);
		}

		int IList.IndexOf(object value)
		{
			return value is UltraDataRow row ? this.rows.IndexOf(row) : -1;
		}

		void IList.Insert(int index, object value)
		{
			throw new NotSupportedException();
		}

		void IList.Remove(object value)
		{
			throw new NotSupportedException();
		}

		void IList.RemoveAt(int index)
		{
			throw new NotSupportedException();
		}

		void ICollection.CopyTo(Array array, int index)
		{
			((ICollection)this.rows).CopyTo(array, index);
		}

		/// <summary>
		/// Reads and writes a column's value in a row, for the grid's binding.
		/// </summary>
		private sealed class ColumnDescriptor : PropertyDescriptor
		{
			private readonly UltraDataColumn column;

			internal ColumnDescriptor(UltraDataColumn column)
				: base(column.Key, null)
			{
				this.column = column;
			}

			public override Type ComponentType => typeof(UltraDataRow);

			public override bool IsReadOnly => false;

			public override Type PropertyType => this.column.DataType ?? typeof(object);

			public override bool CanResetValue(object component)
			{
				return false;
			}

			public override object GetValue(object component)
			{
				return ((UltraDataRow)component)[this.column];
			}

			public override void ResetValue(object component)
			{
			}

			public override void SetValue(object component, object value)
			{
				((UltraDataRow)component)[this.column] = value;
			}

			public override bool ShouldSerializeValue(object component)
			{
				return false;
			}

			public override bool Equals(object obj)
			{
				return obj is ColumnDescriptor other && other.column == this.column;
			}

			public override int GetHashCode()
			{
				return this.column.GetHashCode();
			}
		}
	}
}
