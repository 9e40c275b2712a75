// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinGrid), written from the callers in part 006.
// Layout objects: the grid's layout, its overrides and bands. Properties that only the designers set
// (look, scrolling, card view) are stored and otherwise left alone.
namespace Infragistics.Win.UltraWinGrid
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Drawing;
	using System.Linq;
	using Infragistics.Win.Layout;

	/// <summary>
	/// Behaviour and look settings of the whole grid or of one band; a band's own setting wins over the grid's.
	/// </summary>
	public class UltraGridOverride
	{
		public CellClickAction CellClickAction { get; set; }

		public DefaultableBoolean AllowDelete { get; set; }

		/// <summary>
		/// Whether typing in an active cell enters edit mode.
		/// </summary>
		public DefaultableBoolean AutoEditMode { get; set; }

		public SelectType SelectTypeRow { get; set; }

		public SelectType SelectTypeCol { get; set; }

		public SelectType SelectTypeCell { get; set; }

		/// <summary>
		/// Most cells the user may select at once; 0 is no limit.
		/// </summary>
		public int MaxSelectedCells { get; set; }

		/// <summary>
		/// Most rows the user may select at once; 0 is no limit.
		/// </summary>
		public int MaxSelectedRows { get; set; }

		public int MinRowHeight { get; set; }

		public RowSizing RowSizing { get; set; }

		public RowSizingArea RowSizingArea { get; set; }

		public DefaultableBoolean RowSelectors { get; set; }

		public int RowSelectorWidth { get; set; }

		public RowSelectorNumberStyle RowSelectorNumberStyle { get; set; }

		public RowSelectorHeaderStyle RowSelectorHeaderStyle { get; set; }

		public AllowColSizing AllowColSizing { get; set; }

		public AllowColMoving AllowColMoving { get; set; }

		public AllowColSwapping AllowColSwapping { get; set; }

		public AllowMultiCellOperation AllowMultiCellOperations { get; set; }

		public DefaultableBoolean AllowRowFiltering { get; set; }

		public FilterUIType FilterUIType { get; set; }

		public DefaultableBoolean CellMultiLine { get; set; }

		public CellDisplayStyle CellDisplayStyle { get; set; }

		public HeaderStyle HeaderStyle { get; set; }

		public TipStyle TipStyleScroll { get; set; }

		public FixedHeaderIndicator FixedHeaderIndicator { get; set; }

		public int ActiveCellBorderThickness { get; set; }

		public RowLayoutSizing AllowRowLayoutLabelSizing { get; set; }

		public GridBagLayoutAllowSpanSizing AllowRowLayoutLabelSpanSizing { get; set; }

		public int CardSpacing { get; set; }

		public ColumnAutoSizeMode ColumnAutoSizeMode { get; set; }

		public AppearanceBase CellAppearance { get; set; }

		public AppearanceBase ActiveCellAppearance { get; set; }

		public AppearanceBase EditCellAppearance { get; set; }

		public AppearanceBase HeaderAppearance { get; set; }

		public AppearanceBase RowSelectorAppearance { get; set; }

		public AppearanceBase RowAlternateAppearance { get; set; }

		public AppearanceBase CardAreaAppearance { get; set; }
	}

	/// <summary>
	/// Images of the row selectors; stored only.
	/// </summary>
	public class RowSelectorImagesInfo
	{
		public Image ActiveRowImage { get; set; }

		public Image DataChangedImage { get; set; }

		public Image ActiveAndDataChangedImage { get; set; }
	}

	/// <summary>
	/// The layout of a grid: its bands and the settings that all bands share.
	/// </summary>
	public class UltraGridLayout
	{
		internal UltraGridLayout(UltraGridBase grid)
		{
			this.Grid = grid;
			this.Bands = new BandsCollection(this);
			this.BandsSerializer = new BandsSerializerCollection(this);
			this.Bands.Add(new UltraGridBand(string.Empty, -1) { IsPlaceholder = true });
		}

		internal UltraGridBase Grid { get; }

		/// <summary>
		/// The bands; band 0 holds the rows of the bound list.
		/// </summary>
		public BandsCollection Bands { get; }

		/// <summary>
		/// Takes the bands that the designer lays out, before any data is bound.
		/// </summary>
		public BandsSerializerCollection BandsSerializer { get; }

		public UltraGridOverride Override { get; } = new UltraGridOverride();

		public AppearanceBase Appearance { get; set; }

		public DefaultableBoolean CaptionVisible { get; set; }

		public int MaxColScrollRegions { get; set; }

		public int MaxRowScrollRegions { get; set; }

		public ScrollBounds ScrollBounds { get; set; }

		public ScrollStyle ScrollStyle { get; set; }

		public ViewStyle ViewStyle { get; set; }

		public bool UseFixedHeaders { get; set; }

		public Color DefaultSelectedBackColor { get; set; }

		public Color DefaultSelectedForeColor { get; set; }

		public RowSelectorImagesInfo RowSelectorImages { get; } = new RowSelectorImagesInfo();

		public AutoFitStyle AutoFitStyle { get; set; }

		public int SelectionOverlayBorderThickness { get; set; }

		internal void OnChanged()
		{
			this.Grid?.OnLayoutChanged();
		}
	}

	/// <summary>
	/// The bands of a layout.
	/// </summary>
	public class BandsCollection : IEnumerable<UltraGridBand>
	{
		private readonly List<UltraGridBand> bands = new List<UltraGridBand>();

		private readonly UltraGridLayout layout;

		internal BandsCollection(UltraGridLayout layout)
		{
			this.layout = layout;
		}

		public UltraGridBand this[int index] => this.bands[index];

		public UltraGridBand this[string key] => this.bands.FirstOrDefault(b => string.Equals(b.Key, key, StringComparison.OrdinalIgnoreCase))
			?? throw new ArgumentException($"No band has the key '{key}'.", nameof(key));

		internal void Add(UltraGridBand band)
		{
			band.Layout = this.layout;
			this.bands.Add(band);
		}

		internal void Replace(int index, UltraGridBand band)
		{
			band.Layout = this.layout;
			this.bands[index] = band;
		}

		public IEnumerator<UltraGridBand> GetEnumerator()
		{
			return this.bands.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// Takes the designer's bands into the layout: the first band without a parent becomes band 0.
	/// </summary>
	public class BandsSerializerCollection
	{
		private readonly UltraGridLayout layout;

		internal BandsSerializerCollection(UltraGridLayout layout)
		{
			this.layout = layout;
		}

		public void Add(UltraGridBand band)
		{
			if (this.layout.Bands[0].IsPlaceholder && band.ParentIndex < 0)
			{
				this.layout.Bands.Replace(0, band);
			}
			else
			{
				this.layout.Bands.Add(band);
			}

			this.layout.OnChanged();
		}
	}

	/// <summary>
	/// Card view settings; stored only.
	/// </summary>
	public class UltraGridCardSettings
	{
		public bool AllowLabelSizing { get; set; }

		public bool AllowSizing { get; set; }

		public bool AutoFit { get; set; }

		public CardScrollbars CardScrollbars { get; set; }

		public int MaxCardAreaCols { get; set; }

		public int MaxCardAreaRows { get; set; }

		public bool ShowCaption { get; set; }

		public CardStyle Style { get; set; }
	}

	/// <summary>
	/// A band: the columns and groups of one level of rows.
	/// </summary>
	public class UltraGridBand
	{
		private bool hidden;

		private int colHeaderLines = 1;

		public UltraGridBand(string key, int parentIndex)
		{
			this.Key = key;
			this.ParentIndex = parentIndex;
			this.Columns = new ColumnsCollection(this);
			this.Groups = new GroupsCollection(this);
		}

		public string Key { get; set; }

		/// <summary>
		/// Index of the parent band; -1 for the top band.
		/// </summary>
		public int ParentIndex { get; }

		/// <summary>
		/// Position of the band in the layout.
		/// </summary>
		public int Index => this.Layout == null ? -1 : this.Layout.Bands.ToList().IndexOf(this);

		internal UltraGridLayout Layout { get; set; }

		/// <summary>
		/// True for the empty band a grid has before the designer hands it one.
		/// </summary>
		internal bool IsPlaceholder { get; set; }

		public ColumnsCollection Columns { get; }

		public GroupsCollection Groups { get; }

		public UltraGridOverride Override { get; } = new UltraGridOverride();

		public RowLayoutStyle RowLayoutStyle { get; set; }

		public RowLayoutsCollection RowLayouts { get; } = new RowLayoutsCollection();

		public UltraGridCardSettings CardSettings { get; } = new UltraGridCardSettings();

		public bool CardView { get; set; }

		public bool Hidden
		{
			get { return this.hidden; }
			set { this.hidden = value; this.OnChanged(); }
		}

		/// <summary>
		/// Number of text lines of the column headers.
		/// </summary>
		public int ColHeaderLines
		{
			get { return this.colHeaderLines; }
			set { this.colHeaderLines = Math.Max(1, value); this.OnChanged(); }
		}

		/// <summary>
		/// Height in pixels of the header area: the column header lines plus one line per level of groups.
		/// </summary>
		public int TotalHeaderHeight
		{
			get
			{
				var lineHeight = (this.Layout?.Grid?.Font ?? System.Windows.Forms.Control.DefaultFont).Height;
				var groupLevels = this.RowLayoutStyle == RowLayoutStyle.GroupLayout || this.Groups.Count > 0
					? this.Columns.Where(c => !c.HiddenResolved).Select(c => c.GroupDepth).DefaultIfEmpty(0).Max()
					: 0;
				return (lineHeight * this.ColHeaderLines + 8) + groupLevels * (lineHeight + 8);
			}
		}

		/// <summary>
		/// Width in pixels of the row selectors; 0 when they are off.
		/// </summary>
		public int RowSelectorWidthResolved
		{
			get
			{
				if (this.ResolveOverride(o => o.RowSelectors, DefaultableBoolean.Default) == DefaultableBoolean.False) return 0;
				var width = this.ResolveOverride(o => o.RowSelectorWidth, 0);
				return width > 0 ? width : 20;
			}
		}

		/// <summary>
		/// Sets every column's width to its content (<see cref="UltraGridColumn.PerformAutoResize(PerformAutoSizeType)"/>).
		/// </summary>
		public void PerformAutoResizeColumns(bool sizeHiddenColumns, PerformAutoSizeType autoSizeType, bool includeHeader)
		{
			foreach (var column in this.Columns.Where(c => sizeHiddenColumns || !c.HiddenResolved).ToArray())
			{
				column.AutoResize(autoSizeType, includeHeader);
			}
		}

		/// <summary>
		/// The band's own override value, else the layout's, else <paramref name="fallback"/>.
		/// </summary>
		internal T ResolveOverride<T>(Func<UltraGridOverride, T> read, T fallback)
		{
			var unset = default(T);
			var value = read(this.Override);
			if (!Equals(value, unset)) return value;
			if (this.Layout != null)
			{
				value = read(this.Layout.Override);
				if (!Equals(value, unset)) return value;
			}

			return fallback;
		}

		internal void OnChanged()
		{
			this.Layout?.OnChanged();
		}
	}

	/// <summary>
	/// Row layouts of a band; stored only.
	/// </summary>
	public class RowLayoutsCollection : IEnumerable<RowLayout>
	{
		private readonly List<RowLayout> layouts = new List<RowLayout>();

		public void AddRange(RowLayout[] layouts)
		{
			this.layouts.AddRange(layouts);
		}

		public IEnumerator<RowLayout> GetEnumerator()
		{
			return this.layouts.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// A named arrangement of column infos; stored only.
	/// </summary>
	public class RowLayout
	{
		public RowLayout(string key)
		{
		}

		public RowLayoutColumnInfosCollection ColumnInfos { get; } = new RowLayoutColumnInfosCollection();

		public RowLayoutStyle RowLayoutStyle { get; set; }

		public bool CardView { get; set; }

		public CardStyle CardViewStyle { get; set; }
	}

	public class RowLayoutColumnInfosCollection : IEnumerable<RowLayoutColumnInfo>
	{
		private readonly List<RowLayoutColumnInfo> infos = new List<RowLayoutColumnInfo>();

		public void AddRange(RowLayoutColumnInfo[] infos)
		{
			this.infos.AddRange(infos);
		}

		public IEnumerator<RowLayoutColumnInfo> GetEnumerator()
		{
			return this.infos.GetEnumerator();
		}

		IEnumerator IEnumerable.GetEnumerator()
		{
			return this.GetEnumerator();
		}
	}

	/// <summary>
	/// Where a column or group sits in a group layout: its origin and span in layout cells, and its parent group.
	/// Only the parent group affects the grid here (hidden groups hide their columns; group captions head them).
	/// </summary>
	public class RowLayoutColumnInfo
	{
		private UltraGridGroup parentGroup;

		public RowLayoutColumnInfo(RowLayoutColumnInfoContext context, string key)
		{
		}

		public RowLayoutColumnInfo(RowLayoutColumnInfoContext context, string key, int parentGroupIndex, DefaultableBoolean allowCellSizing)
			: this(context, key)
		{
			this.ParentGroupIndex = parentGroupIndex;
		}

		internal RowLayoutColumnInfo(UltraGridBand band, RowLayoutColumnInfoContext context, string key)
			: this(context, key)
		{
			this.Band = band;
		}

		internal UltraGridBand Band { get; set; }

		public int OriginX { get; set; }

		public int OriginY { get; set; }

		public int SpanX { get; set; }

		public int SpanY { get; set; }

		public Size PreferredLabelSize { get; set; }

		public Size PreferredCellSize { get; set; }

		public LabelPosition LabelPosition { get; set; }

		public int LabelSpan { get; set; }

		public RowLayoutSizing AllowLabelSizing { get; set; }

		public RowLayoutSizing AllowCellSizing { get; set; }

		public int ParentGroupIndex { get; set; } = -1;

		public string ParentGroupKey { get; set; }

		/// <summary>
		/// The group the column or group sits in: the one set, else the one named by key or index.
		/// </summary>
		public UltraGridGroup ParentGroup
		{
			get
			{
				if (this.parentGroup != null) return this.parentGroup;
				var groups = this.Band?.Groups;
				if (groups == null) return null;
				if (!string.IsNullOrEmpty(this.ParentGroupKey)) return groups.Find(this.ParentGroupKey);
				return this.ParentGroupIndex >= 0 && this.ParentGroupIndex < groups.Count ? groups[this.ParentGroupIndex] : null;
			}

			set
			{
				this.parentGroup = value;
				this.ParentGroupKey = value?.Key;
				this.ParentGroupIndex = -1;
				this.Band?.OnChanged();
			}
		}
	}
}
