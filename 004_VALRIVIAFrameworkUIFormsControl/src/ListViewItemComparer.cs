/*
 * Orders ListViewItems by the text of one sub-item column. Type chooses whether the text is parsed
 * as a date or an integer or compared as a string. Order then reverses or neutralises the result.
 * Assigning the current ColumnIndex again flips the order, while a new index switches the column
 * and keeps the order.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

using VALRIVIA.Framework.Util;


namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
	/// ListView のカラム機能用クラス（IComparer のクラス実装）
	/// </summary>
	public class ListViewItemComparer : IComparer, IComparer<ListViewItem>
	{
        /// <summary>
        /// Per-column settings indexed by column number, which callers fill through Items.
        /// </summary>
        private List<CompareTypes> _items = new List<CompareTypes>();

		private int _columnIndex;
		private SortOrder _order;
		private CompareTypes _type;


        /// <summary>
        /// クラスを初期化する時に指定された Index、SortOrder による並べ替えを行う
        /// プロパティ および 各メソッドは、文字列の比較を行う。
        /// </summary>
        public ListViewItemComparer() : this(0, SortOrder.Ascending, CompareTypes.String)
		{
		}

		public ListViewItemComparer(int columnIndex, SortOrder order, CompareTypes type)
		{
			_columnIndex = columnIndex;
			_order       = order;
			_type        = type;
		}

		/// <summary>
		///  リストに表示を行うカラム ID を取得または設定します。
		/// </summary>
		public int ColumnIndex
		{
			get { return _columnIndex; }
			set
			{
				// Example: with column 2 ascending, assigning 2 gives descending, while assigning
				// 3 gives column 3, still ascending.
				if (_columnIndex == value)
				{
					_order = (_order == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
				}
				else
				{
					_columnIndex = value;
				}
			}
		}

		/// <summary>
		/// 昇順 (System.Windows.Forms.SortOrder.Ascending) 又は
		/// 降順 (System.Windows.Forms.SortOrder.Descending) のイネーブル列挙値を取得または設定します。
		/// </summary>
		public SortOrder Order
		{
			get { return _order; }
			set { _order = value; }
		}

		/// <summary>
		/// 比較の種類を取得または設定します。
		/// </summary>
		public CompareTypes Type
		{
			get { return _type; }
			set { _type = value; }
		}

		/// <summary>
		/// ListViewItem を比較する
		/// </summary>
		/// <remarks>
		/// 文字列、Int 型、DateTime 型に対応
		/// </remarks>
		public int Compare(object x, object y)
		{
			// A null argument also fails the type test, so a null raises ArgumentException here
			// rather than ArgumentNullException.
			if (!(x is ListViewItem))
			{
				throw new ArgumentException("x");
			}

			if (!(y is ListViewItem))
			{
				throw new ArgumentException("y");
			}

		    return Compare((ListViewItem) x, (ListViewItem) y);
		}

		public int Compare(ListViewItem x, ListViewItem y)
		{
			int result = 0;

			// A None entry for the column makes every pair compare as equal; a column without an
			// entry is sorted.
			if(_columnIndex < _items.Count && _items[_columnIndex] == CompareTypes.None)
			{
				// Returns 0 at once, before the null checks and parsing, so such a column never
				// throws.
				return result;
			}
			else
			{
				if (x == null) throw new ArgumentNullException("x");
				if (y == null) throw new ArgumentNullException("y");
			}

			// Any other Type, including None, leaves result at 0, so those items compare as equal.
			switch (_type)
			{
			  case CompareTypes.DateTime:
				  // Text that DateTime.Parse cannot read throws FormatException out of the sort.
				  result = DateTime.Compare(DateTime.Parse(x.SubItems[_columnIndex].Text), DateTime.Parse(y.SubItems[_columnIndex].Text));
				  break;
			  case CompareTypes.Integer:
                  // Hex parsing is used only when NumberUtils accepts both texts as hex. Otherwise
                  // both go through int.Parse, which throws on text it cannot read.
                  if (NumberUtils.IsHexString(x.SubItems[_columnIndex].Text) && NumberUtils.IsHexString(y.SubItems[_columnIndex].Text))
                  {
                      result = NumberUtils.HexStringToInteger(x.SubItems[_columnIndex].Text).CompareTo(NumberUtils.HexStringToInteger(y.SubItems[_columnIndex].Text));
                  }
                  else
                  {
                      result = int.Parse(x.SubItems[_columnIndex].Text).CompareTo(int.Parse(y.SubItems[_columnIndex].Text));
                  }
				  break;
              case CompareTypes.String:
                  // string.Compare without options compares using the current culture.
                  result = string.Compare(x.SubItems[_columnIndex].Text, y.SubItems[_columnIndex].Text);
                  break;
            }

			// Descending negates the result, so 1 becomes -1. SortOrder.None forces 0 whatever the
			// column type.
			if (_order == SortOrder.Descending)
			{
				result = -result;
			}
			else if (_order == SortOrder.None)
			{
				result = 0;
			}
			return result;
		}

        public List<CompareTypes> Items
        {
            // Returns the live list, so callers edit the per-column settings in place.
            get { return _items; }
        }
    }
}
