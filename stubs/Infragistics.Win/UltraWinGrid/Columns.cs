// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), written from the callers in part 006.
// Columns, groups and their headers.
namespace Infragistics.Win.UltraWinGrid
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.ComponentModel;
	using System.Drawing;
	using System.Linq;
	using System.Windows.Forms;
	using Infragistics.Shared;
	using Infragistics.Win.UltraWinMaskedEdit;

	/// <summary>
	/// Header of a column or group.
	/// </summary>
	public abstract class HeaderBase
	{
		private string caption;

		private bool isFixed;

		internal abstract string DefaultCaption { get; }

		internal abstract void OnChanged();

		/// <summary>
		/// The header text; the key when none was set.
		/// </summary>
		public string Caption
		{
			get { return this.caption ?? this.DefaultCaption; }
			set { this.caption = value; this.OnChanged(); }
		}

		/// <summary>
		/// Whether the column stays in place when the grid scrolls sideways.
		/// </summary>
		public bool Fixed
		{
			get { return this.isFixed; }
			set { this.isFixed = value; this.OnChanged(); }
		}

		/// <summary>
		/// Editor drawn in the header; stored only.
		/// </summary>
		public EmbeddableEditorBase Editor { get; set; }

		public AppearanceBase Appearance { get; set; }
	}

	/// <summary>
	/// Header of a column.
	/// </summary>
	public class ColumnHeader : HeaderBase
	{
		private readonly UltraGridColumn column;

		private int visiblePosition;

		internal ColumnHeader(UltraGridColumn column)
		{
			this.column = column;
		}

		internal override string DefaultCaption => this.column.Key;

		internal override void OnChanged()
		{
			this.column.OnChanged();
		}

		/// <summary>
		/// Position of the column among the shown columns, left to right.
		/// </summary>
		public int VisiblePosition
		{
			get { return this.visiblePosition; }
			set { this.visiblePosition = value; this.OnChanged(); }
		}

		public FixedHeaderIndicator FixedHeaderIndicator { get; set; }
	}

	/// <summary>
	/// Header of a group.
	/// </summary>
	public class GroupHeader : HeaderBase
	{
		private readonly UltraGridGroup group;

		internal GroupHeader(UltraGridGroup group)
		{
			this.group = group;
		}

		internal override string DefaultCaption => this.group.Key;

		internal override void OnChanged()
		{
			this.group.Band?.OnChanged();
		}
	}

	/// <summary>
	/// A column of a band. It is bound when the bound list's items have a property of its key; else its cells
	/// keep their own values.
	/// </summary>
	public class UltraGridColumn : KeyedSubObjectBase
	{
		private RowLayoutColumnInfo rowLayoutColumnInfo;

		private AppearanceBase cellAppearance;

		private bool hidden;

		private int width;

		private ColumnStyle style;

		private Activation cellActivation;

		private IValueList valueList;

		private SortIndicator sortIndicator;

		private EmbeddableEditorBase editor;

		public UltraGridColumn(string key)
			: base(key)
		{
			this.Header = new ColumnHeader(this);
		}

		/// <summary>
		/// A column the designer declares at a fixed position (its cells keep their own values unless a
		/// property of the same name is bound).
		/// </summary>
		public UltraGridColumn(string key, int position)
			: this(key)
		{
		}

		/// <summary>
		/// A column as a generated designer declares it: key, position, value list and layout numbers.
		/// </summary>
		public UltraGridColumn(string key, int position, IValueList valueList, int layoutId, int layoutPosition, int reserved)
			: this(key)
		{
			this.valueList = valueList;
		}

		/// <summary>
		/// The band the column belongs to.
		/// </summary>
		public UltraGridBand Band { get; internal set; }

		/// <summary>
		/// Position of the column in its band's columns.
		/// </summary>
		public int Index => this.Band?.Columns.IndexOf(this) ?? -1;

		public ColumnHeader Header { get; }

		public RowLayoutColumnInfo RowLayoutColumnInfo
		{
			get
			{
				if (this.rowLayoutColumnInfo == null) this.rowLayoutColumnInfo = new RowLayoutColumnInfo(this.Band, RowLayoutColumnInfoContext.Column, this.Key);
				this.rowLayoutColumnInfo.Band = this.Band;
				return this.rowLayoutColumnInfo;
			}
		}

		/// <summary>
		/// The bound property, or null for a column whose cells keep their own values.
		/// </summary>
		internal PropertyDescriptor Property { get; set; }

		/// <summary>
		/// True for a column that binding added (not the designer); binding removes it when its property goes.
		/// </summary>
		internal bool AddedByBinding { get; set; }

		/// <summary>
		/// Type of the column's values: the bound property's type, else object.
		/// </summary>
		public Type DataType => this.Property?.PropertyType ?? typeof(object);

		public ColumnStyle Style
		{
			get { return this.style; }
			set { this.style = value; this.OnChanged(); }
		}

		/// <summary>
		/// The style set, else one that fits the value type (check box, list, number or text).
		/// </summary>
		internal ColumnStyle StyleResolved
		{
			get
			{
				if (this.style != ColumnStyle.Default) return this.style;
				var type = Nullable.GetUnderlyingType(this.DataType) ?? this.DataType;
				if (type == typeof(bool)) return ColumnStyle.CheckBox;
				if (this.valueList != null || type.IsEnum) return ColumnStyle.DropDownList;
				switch (Type.GetTypeCode(type))
				{
					case TypeCode.Byte:
					case TypeCode.SByte:
					case TypeCode.Int16:
					case TypeCode.UInt16:
					case TypeCode.Int32:
					case TypeCode.UInt32:
					case TypeCode.Int64:
					case TypeCode.UInt64:
						return ColumnStyle.Integer;
					case TypeCode.Single:
					case TypeCode.Double:
						return ColumnStyle.Double;
					case TypeCode.Decimal:
						return ColumnStyle.Decimal;
					default:
						return ColumnStyle.Edit;
				}
			}
		}

		public Activation CellActivation
		{
			get { return this.cellActivation; }
			set { this.cellActivation = value; this.OnChanged(); }
		}

		public CellClickAction CellClickAction { get; set; }

		public CellDisplayStyle CellDisplayStyle { get; set; }

		/// <summary>
		/// Look of the column's cells; made on first use.
		/// </summary>
		public AppearanceBase CellAppearance
		{
			get { return this.cellAppearance ?? (this.cellAppearance = new Infragistics.Win.Appearance()); }
			set { this.cellAppearance = value; this.OnChanged(); }
		}

		internal bool HasCellAppearance => this.cellAppearance != null;

		public ConditionValueAppearance ValueBasedAppearance { get; set; }

		public AppearanceBase MaskLiteralsAppearance { get; set; }

		/// <summary>
		/// Width in pixels; 0 lets the grid choose.
		/// </summary>
		public int Width
		{
			get { return this.width; }
			set { this.width = value; this.OnChanged(); }
		}

		public int MinWidth { get; set; }

		public int MaxWidth { get; set; }

		public bool Hidden
		{
			get { return this.hidden; }
			set { this.hidden = value; this.OnChanged(); }
		}

		/// <summary>
		/// Whether the column is hidden itself, by a hidden group it sits in, or by a hidden band.
		/// </summary>
		public bool HiddenResolved
		{
			get
			{
				if (this.hidden || (this.Band?.Hidden ?? false)) return true;
				var seen = new HashSet<UltraGridGroup>();
				for (var group = this.ParentGroupOrNull; group != null && seen.Add(group); group = group.RowLayoutGroupInfo.ParentGroup)
				{
					if (group.Hidden) return true;
				}

				return false;
			}
		}

		internal UltraGridGroup ParentGroupOrNull => this.rowLayoutColumnInfo == null && this.Band == null ? null : this.RowLayoutColumnInfo.ParentGroup;

		/// <summary>
		/// Number of groups above the column.
		/// </summary>
		internal int GroupDepth
		{
			get
			{
				var depth = 0;
				var seen = new HashSet<UltraGridGroup>();
				for (var group = this.ParentGroupOrNull; group != null && seen.Add(group); group = group.RowLayoutGroupInfo.ParentGroup)
				{
					depth++;
				}

				return depth;
			}
		}

		/// <summary>
		/// The drop-down list of the column's cells.
		/// </summary>
		public IValueList ValueList
		{
			get { return this.valueList; }
			set { this.valueList = value; this.OnChanged(); }
		}

		/// <summary>
		/// Largest value a numeric cell takes from the user (boxed int or double); null is no limit.
		/// </summary>
		public object MaxValue { get; set; }

		/// <summary>
		/// Smallest value a numeric cell takes from the user; null is no limit.
		/// </summary>
		public object MinValue { get; set; }

		/// <summary>
		/// Longest text the user may type; 0 is no limit.
		/// </summary>
		public int MaxLength { get; set; }

		public int MinLength { get; set; }

		/// <summary>
		/// Format string for the shown text of the values.
		/// </summary>
		public string Format { get; set; }

		/// <summary>
		/// Text shown for an empty value.
		/// </summary>
		public string NullText { get; set; }

		/// <summary>
		/// Input mask: n or # for a digit, \ before a literal character, {...} for a whole-number format.
		/// </summary>
		public string MaskInput { get; set; }

		public char PromptChar { get; set; } = '_';

		public MaskMode MaskClipMode { get; set; }

		public MaskMode MaskDataMode { get; set; }

		public MaskMode MaskDisplayMode { get; set; }

		public MergedCellStyle MergedCellStyle { get; set; }

		public MergedCellEvaluationType MergedCellEvaluationType { get; set; }

		public MergedCellContentArea MergedCellContentArea { get; set; }

		public SortDirection InitialSortDirection { get; set; }

		/// <summary>
		/// Sort state of the column; setting it sorts the band's rows by the sorted columns.
		/// </summary>
		public SortIndicator SortIndicator
		{
			get { return this.sortIndicator; }
			set
			{
				if (this.sortIndicator == value) return;
				this.sortIndicator = value;
				this.SortOrder = value == SortIndicator.None ? 0 : ++sortCounter;
				this.Band?.Layout?.Grid?.OnSortChanged(this.Band);
			}
		}

		private static long sortCounter;

		/// <summary>
		/// When the sort was set, so the first sorted column sorts first.
		/// </summary>
		internal long SortOrder { get; private set; }

		/// <summary>
		/// The column's editor: the one set, else a check-box editor for check-box columns and a text editor
		/// for the rest.
		/// </summary>
		public EmbeddableEditorBase Editor
		{
			get
			{
				if (this.editor != null) return this.editor;
				return this.StyleResolved == ColumnStyle.CheckBox
					? (this.defaultCheckEditor ?? (this.defaultCheckEditor = new CheckEditor { DefaultOwner = this }))
					: (this.defaultTextEditor ?? (this.defaultTextEditor = new CellTextEditor { DefaultOwner = this }));
			}

			set { this.editor = value; this.OnChanged(); }
		}

		private CheckEditor defaultCheckEditor;

		private CellTextEditor defaultTextEditor;

		/// <summary>
		/// A component that edits the cells (a numeric editor whose range the cells keep to).
		/// </summary>
		public Component EditorComponent { get; set; }

		/// <summary>
		/// Sets <see cref="Width"/> to fit the header and the texts of the cells.
		/// </summary>
		public void PerformAutoResize(PerformAutoSizeType autoSizeType)
		{
			this.AutoResize(autoSizeType, true);
		}

		internal void AutoResize(PerformAutoSizeType autoSizeType, bool includeHeader)
		{
			var grid = this.Band?.Layout?.Grid;
			var font = grid?.Font ?? System.Windows.Forms.Control.DefaultFont;
			var texts = new List<string>();
			if (includeHeader) texts.Add(this.Header.Caption);
			if (grid != null && autoSizeType == PerformAutoSizeType.VisibleRows && this.Band.Index == 0)
			{
				texts.AddRange(grid.Rows.Where(r => !r.HiddenResolved).Select(r => r.Cells[this].Text));
			}

			var widest = texts.Select(t => TextRenderer.MeasureText(t ?? string.Empty, font).Width).DefaultIfEmpty(0).Max() + 12;
			if (this.MinWidth > 0) widest = Math.Max(widest, this.MinWidth);
			if (this.MaxWidth > 0) widest = Math.Min(widest, this.MaxWidth);
			this.Width = widest;
		}

		internal void OnChanged()
		{
			this.Band?.OnChanged();
		}
	}

	/// <summary>
	/// The columns of a band.
	/// </summary>
	public class ColumnsCollection : IEnumerable<UltraGridColumn>
	{
		private readonly List<UltraGridColumn> columns = new List<UltraGridColumn>();

		private readonly UltraGridBand band;

		internal ColumnsCollection(UltraGridBand band)
		{
			this.band = band;
		}

		public int Count => this.columns.Count;

		public UltraGridColumn this[int index] => this.columns[index];

		public UltraGridColumn this[string key] => this.Find(key) ?? throw new ArgumentException($"No column has the key '{key}'.", nameof(key));

		/// <summary>
		/// Adds the designer's columns.
		/// </summary>
		public void AddRange(object[] columns)
		{
			foreach (var column in columns.Cast<UltraGridColumn>())
			{
				this.Add(column);
			}
		}

		internal UltraGridColumn Add(UltraGridColumn column)
		{
			column.Band = this.band;
			this.columns.Add(column);
			this.band.OnChanged();
			return column;
		}

		internal void Remove(UltraGridColumn column)
		{
			if (this.columns.Remove(column))
			{
				column.Band = null;
				this.band.OnChanged();
			}
		}

		internal int IndexOf(UltraGridColumn column)
		{
			return this.columns.IndexOf(column);
		}

		internal UltraGridColumn Find(string key)
		{
			return this.columns.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.Ordinal))
				?? this.columns.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
		}

		public IEnumerator<UltraGridColumn> GetEnumerator()
		{
			return this.columns.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// A group of columns under a shared header.
	/// </summary>
	public class UltraGridGroup
	{
		private bool hidden;

		private RowLayoutColumnInfo rowLayoutGroupInfo;

		public UltraGridGroup(string key, int position)
		{
			this.Key = key;
			this.Header = new GroupHeader(this);
		}

		public string Key { get; set; }

		public UltraGridBand Band { get; internal set; }

		public GroupHeader Header { get; }

		/// <summary>
		/// Hiding a group hides its columns and the groups inside it.
		/// </summary>
		public bool Hidden
		{
			get { return this.hidden; }
			set { this.hidden = value; this.Band?.OnChanged(); }
		}

		/// <summary>
		/// Where the group sits in the group layout, and its parent group.
		/// </summary>
		public RowLayoutColumnInfo RowLayoutGroupInfo
		{
			get
			{
				if (this.rowLayoutGroupInfo == null) this.rowLayoutGroupInfo = new RowLayoutColumnInfo(this.Band, RowLayoutColumnInfoContext.Group, this.Key);
				this.rowLayoutGroupInfo.Band = this.Band;
				return this.rowLayoutGroupInfo;
			}
		}
	}

	/// <summary>
	/// The groups of a band.
	/// </summary>
	public class GroupsCollection : IEnumerable<UltraGridGroup>
	{
		private readonly List<UltraGridGroup> groups = new List<UltraGridGroup>();

		private readonly UltraGridBand band;

		internal GroupsCollection(UltraGridBand band)
		{
			this.band = band;
		}

		public int Count => this.groups.Count;

		public UltraGridGroup this[int index] => this.groups[index];

		public UltraGridGroup this[string key] => this.Find(key) ?? throw new ArgumentException($"No group has the key '{key}'.", nameof(key));

		public void AddRange(UltraGridGroup[] groups)
		{
			foreach (var group in groups)
			{
				group.Band = this.band;
				this.groups.Add(group);
			}

			this.band.OnChanged();
		}

		/// <summary>
		/// Adds a group of the key with <paramref name="caption"/> as header text.
		/// </summary>
		public UltraGridGroup Add(string key, string caption)
		{
			var group = new UltraGridGroup(key, this.groups.Count);
			group.Header.Caption = caption;
			this.AddRange(new[] { group });
			return group;
		}

		public void Clear()
		{
			foreach (var column in this.band.Columns)
			{
				if (column.ParentGroupOrNull != null) column.RowLayoutColumnInfo.ParentGroup = null;
			}

			this.groups.Clear();
			this.band.OnChanged();
		}

		internal UltraGridGroup Find(string key)
		{
			return this.groups.FirstOrDefault(g => string.Equals(g.Key, key, StringComparison.Ordinal))
				?? this.groups.FirstOrDefault(g => string.Equals(g.Key, key, StringComparison.OrdinalIgnoreCase));
		}

		public IEnumerator<UltraGridGroup> GetEnumerator()
		{
			return this.groups.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}
}
