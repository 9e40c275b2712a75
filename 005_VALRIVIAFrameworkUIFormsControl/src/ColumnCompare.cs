/*
 * Orders cell values for sheet sorting. Null comes after every value. Same-typed primitives,
 * decimals and dates compare with their own CompareTo. Other same-typed values, and any pair of
 * different types, compare by string text, with optional case folding.
 */
using System;
using System.Collections;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// 汎用的な列比較用クラスです。
	/// </summary>
	public class ColumnCompare : IComparer
	{
		private bool _ignoreCase;

		/// <summary>
		/// <see cref="ColumnCompare" /> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <remarks>比較を行うための型で<c>System.String</c>を取る場合、大文字小文字を同一視しません。</remarks>
		public ColumnCompare()
			: this(false)
		{
		}

		/// <summary>
		/// <see cref="ColumnCompare" /> クラスの新しいインスタンスを初期化します。
		/// </summary>
		/// <param name="ignoreCase">
		/// 比較を行うための型で<c>System.String</c>を取る場合の指定する大文字小文字を
		/// 同一視を行うかどうかを示す値。
		/// 大文字小文字を同一視する場合は<c>true</c>。それ以外の場合は<c>false</c>。
		/// </param>
		public ColumnCompare(bool ignoreCase)
		{
			_ignoreCase = ignoreCase;
		}

		#region IComparer メンバ

		/// <summary>
		/// Example: Compare(null, 5) returns 1 and Compare(5, null) returns -1. Compare(10, "9")
		/// has mismatched types, so it compares "10" with "9" as strings and puts 10 first.
		/// </summary>
		public int Compare(object x, object y)
		{
			// オブジェクトxがnull場合はxの方が値が大きいと判断する
			if (x == null)
			{
				// Null is treated as greater, so nulls go to the end of an ascending sort; two
				// nulls compare equal.
				return y == null ? 0 : 1;
			}
			// オブジェクトyがnull場合はyの方が値が大きいと判断する
			if (y == null)
			{
				return -1;
			}
			// オブジェクトxとyの型が異なる場合、それを文字列とし比較して判断する
			int result = 0;
			// The types must match exactly. An Int32 compared with an Int64, for example, falls
			// through to string comparison.
			if (x.GetType() == y.GetType())
			{
				Type tc = x.GetType();
				if (tc == typeof(Boolean))
				{
					result = ((Boolean)x).CompareTo((Boolean)y);
				}
				else if (tc == typeof(Byte))
				{
					result = ((Byte)x).CompareTo((Byte)y);
				}
				else if (tc == typeof(Char))
				{
					result = ((Char)x).CompareTo((Char)y);
				}
				else if (tc == typeof(Int16))
				{
					result = ((Int16)x).CompareTo((Int16)y);
				}
				else if (tc == typeof(Int32))
				{
					result = ((Int32)x).CompareTo((Int32)y);
				}
				else if (tc == typeof(Int64))
				{
					result = ((Int64)x).CompareTo((Int64)y);
				}
				else if (tc == typeof(SByte))
				{
					result = ((SByte)x).CompareTo((SByte)y);
				}
				else if (tc == typeof(UInt16))
				{
					result = ((UInt16)x).CompareTo((UInt16)y);
				}
				else if (tc == typeof(UInt32))
				{
					result = ((UInt32)x).CompareTo((UInt32)y);
				}
				else if (tc == typeof(UInt64))
				{
					result = ((UInt64)x).CompareTo((UInt64)y);
				}
				else if (tc == typeof(Single))
				{
					// Single and Double CompareTo place NaN before every number.
					result = ((Single)x).CompareTo((Single)y);
				}
				else if (tc == typeof(Double))
				{
					result = ((Double)x).CompareTo((Double)y);
				}
				else if (tc == typeof(Decimal))
				{
					result = ((Decimal)x).CompareTo((Decimal)y);
				}
				else if (tc == typeof(DateTime))
				{
					result = ((DateTime)x).CompareTo((DateTime)y);
				}
				else if (tc == typeof(String))
				{
					// String.Compare here uses the current culture, and case is ignored only when
					// _ignoreCase is true.
					result = String.Compare(x.ToString(), y.ToString(), _ignoreCase);
				}
				else
				{
					// Unlisted types compare by ToString text.
					result = String.Compare(x.ToString(), y.ToString(), _ignoreCase);
				}
			}
			else
			{
				result = String.Compare(x.ToString(), y.ToString(), _ignoreCase);
			}
			return result;
		}

		#endregion
	}
}
