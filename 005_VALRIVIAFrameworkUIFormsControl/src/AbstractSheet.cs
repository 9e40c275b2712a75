/*
 * Extends the ElTabelle sheet with three features: sorting when a column header is clicked, an
 * optional block on cell drop-down windows, and dragging the selected rows from one sheet onto
 * another. A header click updates the sort key and direction. It then unmerges the header merge
 * blocks, sorts by one SortItem built from the key, direction and comparer, and merges the blocks
 * again. Dragging goes through three steps: a left press inside a configured start area records a
 * point, moving outside both the drag rectangle and the sheet starts DoDragDrop with the selected
 * row blocks, and a drop on a different sheet raises DragDropRange. The public helpers wrap base
 * cell access, clearing and copying, either over the current selection or at one column and row.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Runtime.Remoting;  
using System.Xml.Serialization;
using GrapeCity.Win.ElTabelleSheet;
using GrapeCity.Win.ElTabelleSheet.Editors;
using System.Windows.Forms;
using System.Diagnostics;
using SortOrder = GrapeCity.Win.ElTabelleSheet.SortOrder;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// ElTabelleのシート用の抽象クラスです。
	/// </summary>
	[ToolboxBitmap(typeof(Sheet))]
	public abstract class AbstractSheet : Sheet
	{
		private bool _sortEnabled = true;
		/// <summary>
		/// -1 means no column has been chosen yet, so the first header click always starts an
		/// ascending sort.
		/// </summary>
		private int _sortKey = -1;
		private SortOrder _sortKeyOrder;
		/// <summary>
		/// The default comparer is case-sensitive, because ColumnCompare's parameterless
		/// constructor passes false.
		/// </summary>
		private IComparer _sortKeyCompare = new ColumnCompare();
		private bool _allowDropDown = true;
		private bool _allowDragDropRange;
		/// <summary>
		/// This list starts empty, so no press can arm a drag until areas are added here, even when
		/// AllowDragDropRange is true.
		/// </summary>
		private List<SheetArea> _dragDropStartArea = new List<SheetArea>();
		private DragDropRangeEventHandler _dragDropRange;
		/// <summary>
		/// Point.Empty means no drag is armed. OnMouseDown sets this point and OnMouseMove reads
		/// it.
		/// </summary>
		private Point _mouseDownPoint = Point.Empty;
		/// <summary>
		/// Makes sure Initialize runs only the first time OnCreateControl reaches this override.
		/// </summary>
		private bool _isInitialize;

		/// <summary>
		/// <see cref="AbstractSheet"/> クラスの新しいインスタンスを初期化します。
		/// </summary>
		public AbstractSheet()
		{
			// Every derived sheet sorts on header click. SortEnabled decides whether anything
			// happens.
			ColumnHeaders.HeaderClick += ColumnHeaderClick;
		}

		/// <summary>
		/// 並び替えを行うかどうかを示す値を取得または設定します。
		/// </summary>
		/// <value>
		/// <c>true</c> の場合、並び替えを行います。 <c>false</c> の場合、並び替えを行いません。
		/// </value>
		[Category("フレームワーク拡張")]
		[Description("並び替えを行うかどうかを示す値を取得または設定します。")]
		public bool SortEnabled
		{
			get { return _sortEnabled; }
			set { _sortEnabled = value; }
		}

		/// <summary>
		/// 並び替えの基準となる列の列番号を取得または設定します。
		/// </summary>
		/// <remarks>
		/// 負の値を設定した場合、列のバインド情報を基準とします。
		/// </remarks>
		/// <value>
		/// 並び替えの基準となる<see cref="System.Int32"/>型の列番号。
		/// </value>
		[Category("フレームワーク拡張")]
		[Description("並び替えの基準となる列の列番号を取得または設定します。")]
		public int SortKey
		{
			get { return _sortKey; }
			set { _sortKey = value; }
		}

		/// <summary>
		/// 並び替えの方向を取得または設定します。
		/// </summary>
		/// <value>
		/// 並び替えの方向を表す <see cref="SortOrder"/> 列挙体の値のいずれか。
		/// </value>
		[Category("フレームワーク拡張")]
		[Description("並び替えの方向を取得または設定します。")]
		public SortOrder SortKeyOrder
		{
			get { return _sortKeyOrder; }
			set { _sortKeyOrder = value; }
		}

		/// <summary>
		/// <see cref="IComparer">データ比較用のIComparer</see>を取得または設定します。
		/// </summary>
		[Category("フレームワーク拡張")]
		[Browsable(false)]
		public IComparer SortKeyCompare
		{
			get { return _sortKeyCompare; }
			set { _sortKeyCompare = value; }
		}

		/// <summary>
		/// ドロップダウンウィンドウの表示を行うかどうかを示す値を取得または設定します。
		/// </summary>
		/// <value>
		/// <c>true</c> の場合、ドロップダウンウィンドウの表示を行います。 <c>false</c> の場合、ドロップダウンウィンドウの表示を行いません。
		/// </value>
		[Category("フレームワーク拡張")]
		[Description("ドロップダウンウィンドウの表示を行うかどうかを示す値を取得または設定します。")]
		public bool AllowDropDown
		{
			get { return _allowDropDown; }
			set { _allowDropDown = value; }
		}

		/// <summary>
		/// DragDropRange イベントを処理するかどうかを示す値を取得または設定します。
		/// </summary>
		/// <value>
		/// <c>true</c> の場合、DragDropRange を処理します。 <c>false</c> の場合、DragDropRange を処理しません。
		/// </value>
		[Category("フレームワーク拡張")]
		[Description("")]
		public bool AllowDragDropRange
		{
			get { return _allowDragDropRange; }
			set { _allowDragDropRange = value; }
		}

		/// <summary>
		/// The list is read-only. The designer serializes its items (Content) instead of assigning
		/// a new list.
		/// </summary>
		[Category("フレームワーク拡張")]
		[Description("")]
		[XmlArrayItem(typeof(SheetArea))]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public List<SheetArea> DragDropStartArea
		{
			get { return _dragDropStartArea; }
		}

		/// <summary>
		/// 別のシートから範囲がドロップされたときに発生します。
		/// </summary>
		public event DragDropRangeEventHandler DragDropRange
		{
			// Handlers go into a private delegate so that OnDragDrop can check it for null and
			// invoke it directly.
			add { _dragDropRange += value; }
			remove { _dragDropRange -= value; }
		}

		#region event method

		/// <summary>
		/// Example: the key is 5 and column 2 is clicked, so the key becomes 2 and the direction
		/// Asc. Clicking 2 again gives Desc, and a third click gives Asc again.
		/// </summary>
		protected void ColumnHeaderClick(object sender, ClickEventArgs e)
		{
			if (!_sortEnabled)
				return;
			if (_sortKey == -1 || _sortKey != e.Column)
			{
				_sortKey = e.Column;
				_sortKeyOrder = SortOrder.Asc;
			}
			else if (_sortKeyOrder == SortOrder.Asc)
			{
				_sortKeyOrder = SortOrder.Desc;
			}
			else
			{
				_sortKeyOrder = SortOrder.Asc;
			}
			// The merge blocks are read before unmerging so that the finally block can restore the
			// same blocks, even if Sort throws.
			GrapeCity.Win.ElTabelleSheet.Range[] mergeBlocks = ColumnHeaders.GetMergeBlocks();
			try
			{
				BeginUpdate();
				foreach (GrapeCity.Win.ElTabelleSheet.Range block in mergeBlocks)
				{
					ColumnHeaders.UnMerge(block);
				}
				Sort();
			}
			catch (Exception ex)
			{
				// Sort errors are only traced. The click handler never passes them to the caller.
				System.Diagnostics.Trace.TraceError(ex.ToString());
			}
			finally
			{
				foreach (GrapeCity.Win.ElTabelleSheet.Range block in mergeBlocks)
				{
					ColumnHeaders.Merge(block);
				}
				// EndUpdate comes after re-merging, so the unmerged state is painted together with
				// the sort result.
				EndUpdate();
			}
		}

		#endregion

		#region event override method

		protected override void OnCreateControl()
		{
			base.OnCreateControl();
			// Initialize runs after the base call, so the control has already been created when
			// derived code runs.
			if (!_isInitialize)
			{
				_isInitialize = true;
				Initialize();
			}
		}

		protected override void OnCellNotify(CellNotifyEventArgs e)
		{
			switch (e.Name)
			{
				case CellNotifyEvents.DropOpen:
					// When drop-downs are disallowed, only text, number and date editors whose
					// ShowDropDown is Never get cancelled. Combo editors and all other editors
					// keep their drop-down.
					if (!_allowDropDown)
					{
						DropOpenEventArgs openArgs = (DropOpenEventArgs)e.CellEvent;
						if (!(ActiveCell.Editor is ComboBoxEditor) &&
							!(ActiveCell.Editor is SuperiorComboEditor))
						{
							if (ActiveCell.Editor is TextEditor)
							{
								if (((TextEditor)ActiveCell.Editor).ShowDropDown ==
									Visibility.Never)
									openArgs.Cancel = true;
							}
							else if (ActiveCell.Editor is NumberEditor)
							{
								if (((NumberEditor)ActiveCell.Editor).ShowDropDown ==
									Visibility.Never)
									openArgs.Cancel = true;
							}
							else if (ActiveCell.Editor is DateEditor)
							{
								if (((DateEditor)ActiveCell.Editor).ShowDropDown ==
									Visibility.Never)
									openArgs.Cancel = true;
							}
						}
					}
					break;
			}
			// The base handler runs after Cancel may have been set on the event args.
			base.OnCellNotify(e);
		}

		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);
			if (_allowDragDropRange)
			{
				Range range = new Range();
				SheetArea area = this.HitTest(e.Location, out range);
				// Only a left press inside one of the DragDropStartArea areas arms a drag. Any
				// other press clears it.
				if (e.Button == MouseButtons.Left && _dragDropStartArea.Contains(area))
					_mouseDownPoint = new Point(e.X, e.Y);
				else
					_mouseDownPoint = Point.Empty;
			}
		}

		protected override void OnMouseUp(MouseEventArgs e)
		{
			base.OnMouseUp(e);
			if (_allowDragDropRange)
			{
				// Releasing the button disarms the drag, so later moves do nothing.
				_mouseDownPoint = Point.Empty;
			}
		}

		protected override void OnMouseMove(MouseEventArgs e)
		{
			base.OnMouseMove(e);
			if (_allowDragDropRange)
			{
				if (_mouseDownPoint.IsEmpty)
					return;
				// Example: DragSize is 4×4 and the press was at (100,50), which gives a rectangle
				// at (98,48) of size 4×4. The drag also needs the pointer to be outside
				// ClientRectangle, so it begins only after leaving the sheet.
				int x = Convert.ToInt32(_mouseDownPoint.X - SystemInformation.DragSize.Width / 2.0);
				int y = Convert.ToInt32(_mouseDownPoint.Y - SystemInformation.DragSize.Height / 2.0);
				Rectangle dragRect = new Rectangle(x, y, SystemInformation.DragSize.Width, SystemInformation.DragSize.Height);
				if (dragRect.Contains(e.X, e.Y) || this.ClientRectangle.Contains(e.X, e.Y))
					return;
				if (e.Button == MouseButtons.Left)
				{
					// The payload carries this sheet as the source plus its selected row blocks,
					// and it offers only Copy.
					DragDropRangeItem ddri = new DragDropRangeItem(this, GetSelectedRows());
					this.DoDragDrop(ddri, DragDropEffects.Copy);
					// DoDragDrop returns only when the drag has ended, so the drag is disarmed
					// once it finishes.
					_mouseDownPoint = Point.Empty;
				}
			}
		}

		protected override void OnDragEnter(DragEventArgs drgevent)
		{
			base.OnDragEnter(drgevent);
			// Copy is offered only for DragDropRangeItem data. For other data the effect stays as
			// the base left it.
			if (_allowDragDropRange && drgevent.Data.GetDataPresent(typeof(DragDropRangeItem)))
				drgevent.Effect = DragDropEffects.Copy;
		}

		protected override void OnDragDrop(DragEventArgs drgevent)
		{
			base.OnDragDrop(drgevent);
			// The drop is ignored unless dragging is enabled, a handler is attached and the data
			// is a DragDropRangeItem.
			if (_allowDragDropRange && _dragDropRange != null && drgevent.Data.GetDataPresent(typeof(DragDropRangeItem)))
			{
				DragDropRangeItem item = (DragDropRangeItem)drgevent.Data.GetData(typeof(DragDropRangeItem));
				// Drops that come from this same sheet, or that have no source sheet, raise
				// nothing.
				if (item.Sheet != null && !this.Equals(item.Sheet))
					_dragDropRange(this, new DragDropRangeEventArgs(item));
			}
		}

		#endregion

		#region delegate method

		/// <summary>
		/// 初期化時に呼ばれます。
		/// </summary>
		protected virtual void Initialize()
		{
		}

		#endregion
		#region public method

		/// <summary>
		/// 選択範囲のすべてのセルの値と書式設定をクリアします。
		/// </summary>
		public void Clear()
		{
			Clear(DataTransferMode.Normal);
		}

		/// <summary>
		/// 選択範囲のすべてのセルの値と書式設定をクリアします。
		/// </summary>
		/// <param name="dataTransMode">
		/// シートデータ のクリア方法。
		/// </param>
		public void Clear(DataTransferMode dataTransMode)
		{
			// Each selected block is cleared separately, in the given mode.
			foreach (GrapeCity.Win.ElTabelleSheet.Range range in GetSelection())
				base.Clear(range, dataTransMode);
		}

		/// <summary>
		/// 選択範囲のコピーを行います。
		/// </summary>
		public void Copy()
		{
			Copy(DataTransferMode.Normal);
		}

		/// <summary>
		/// 選択範囲のコピーを行います。
		/// </summary>
		/// <param name="dataTransMode">
		/// シートデータ のコピー方法。
		/// </param>
		public void Copy(DataTransferMode dataTransMode)
		{
			// The sheet's own clipboard settings are saved, forced for the copy, and restored in
			// finally even if UICopy throws.
			bool allowClipboard = AllowClipboard;
			DataTransferMode clipMode = ClipMode;
			try
			{
				AllowClipboard = true;
				ClipMode = dataTransMode;
				UICopy();
			}
			finally
			{
				ClipMode = clipMode;
				AllowClipboard = allowClipboard;
			}
		}

		/// <summary>
		/// 選択範囲の中にあるブロックの配列を取得します。
		/// </summary>
		public GrapeCity.Win.ElTabelleSheet.Range[] GetSelectedColumns()
		{
			return GetBlocks(BlocksType.Column);
		}

		/// <summary>
		/// 選択範囲の中にあるブロックの配列を取得します。
		/// </summary>
		public GrapeCity.Win.ElTabelleSheet.Range[] GetSelectedRows()
		{
			return GetBlocks(BlocksType.Row);
		}

		/// <summary>
		/// シートで選択されているすべてのブロックの配列を返します。
		/// </summary>
		public GrapeCity.Win.ElTabelleSheet.Range[] GetSelection()
		{
			return GetBlocks(BlocksType.Selection);
		}

		/// <summary>
		/// 指定した行で指定したセルの値を取得します。
		/// </summary>
		/// <param name="columnIndex">セルの位置の列数。</param>
		/// <param name="rowIndex">セルの位置の行数。</param>
		/// <returns>値。</returns>
		public object GetValue(int columnIndex, int rowIndex)
		{
			return GetValue(new Position(columnIndex, rowIndex));
		}

		public object GetValue(Position position)
		{
			return GetCellInfo(position, CellInfo.Value);
		}

		/// <summary>
		/// 指定した行で指定したセルの値を設定します。
		/// </summary>
		/// <param name="columnIndex">セルの位置の列数。</param>
		/// <param name="rowIndex">セルの位置の行数。</param>
		/// <param name="value">値。</param>
		public void SetValue(int columnIndex, int rowIndex, object value)
		{
			SetValue(new Position(columnIndex, rowIndex), value);
		}

		public void SetValue(Position position, object value)
		{
			// The BaseType test picks out enum values. In a SuperiorComboEditor cell, such a value
			// is stored as its integer (an enum member equal to 3 is stored as 3). All other
			// values are stored as given.
			if (value != null && value.GetType().BaseType == typeof(System.Enum) &&
				GetCellInfo(position, CellInfo.EditorObject) is SuperiorComboEditor)
				SetCellInfo(position, CellInfo.Value, (int)value);
			else
				SetCellInfo(position, CellInfo.Value, value);
		}

		/// <summary>
		/// 指定した行で指定したセルのテキストを取得します。
		/// </summary>
		/// <param name="columnIndex">セルの位置の列数。</param>
		/// <param name="rowIndex">セルの位置の行数。</param>
		/// <returns>テキスト。</returns>
		public string GetText(int columnIndex, int rowIndex)
		{
			return GetText(new Position(columnIndex, rowIndex));
		}

		public string GetText(Position position)
		{
			// The text cell info is turned into a string with ToString.
			return GetCellInfo(position, CellInfo.Text).ToString();
		}

		/// <summary>
		/// 指定した行で指定したセルのテキストを設定します。
		/// </summary>
		/// <param name="columnIndex">セルの位置の列数。</param>
		/// <param name="rowIndex">セルの位置の行数。</param>
		public void SetText(int columnIndex, int rowIndex, string value)
		{
			SetText(new Position(columnIndex, rowIndex), value);
		}

		public void SetText(Position position, string value)
		{
			SetCellInfo(position, CellInfo.Text, value);
		}

		/// <summary>
		/// 値の条件を指定してシートの行を並べ替えます。
		/// </summary>
		public void Sort()
		{
			// Sorts by a single key, the current SortKey, SortKeyOrder and SortKeyCompare. The
			// header click sets these fields before calling this method.
			List<SortItem> sortItems = new List<SortItem>();
			sortItems.Add(new SortItem(_sortKey, _sortKeyOrder, _sortKeyCompare));
			Sort(sortItems.ToArray());
		}

		#endregion
	}

	/// <summary>
	/// ElTabelleのブック用の抽象クラスです。
	/// </summary>
	[ToolboxBitmap(typeof(WorkBook))]
	public abstract class AbstractWorkBook : WorkBook
	{
	}
}
