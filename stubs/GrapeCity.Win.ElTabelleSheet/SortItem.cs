// Stand-in for GrapeCity ElTabelleSheet: one key of a row sort.
using System;
using System.Collections;
using System.Globalization;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// A sort key: the column whose values order the rows, the order, and the comparer.
	/// </summary>
	public class SortItem
	{
		private readonly int _key;
		private readonly SortOrder _order;
		private readonly IComparer _comparer;

		/// <summary>
		/// Sorts on column <paramref name="key"/> in <paramref name="order"/>, comparing the cell
		/// values with <paramref name="comparer"/> (the default comparison when <c>null</c>).
		/// </summary>
		public SortItem(int key, SortOrder order, IComparer comparer)
		{
			_key = key;
			_order = order;
			_comparer = comparer ?? new DefaultComparer(false);
		}

		/// <summary>
		/// Sorts on column <paramref name="key"/> in <paramref name="order"/> with the default
		/// comparison, which ignores letter case when <paramref name="ignoreCase"/> is <c>true</c>.
		/// </summary>
		public SortItem(int key, bool ignoreCase, SortOrder order)
			: this(key, order, new DefaultComparer(ignoreCase))
		{
		}

		/// <summary>Column whose values are compared.</summary>
		public int Key
		{
			get { return _key; }
		}

		/// <summary>Order of the key.</summary>
		public SortOrder Order
		{
			get { return _order; }
		}

		/// <summary>Comparer of the cell values.</summary>
		public IComparer Comparer
		{
			get { return _comparer; }
		}

		/// <summary>
		/// Empty cells last; two numbers by value; two dates by time; anything else by text.
		/// </summary>
		private sealed class DefaultComparer : IComparer
		{
			private readonly bool _ignoreCase;

			public DefaultComparer(bool ignoreCase)
			{
				_ignoreCase = ignoreCase;
			}

			public int Compare(object x, object y)
			{
				bool xEmpty = x == null || x is DBNull || (x is string && ((string)x).Length == 0);
				bool yEmpty = y == null || y is DBNull || (y is string && ((string)y).Length == 0);
				if (xEmpty || yEmpty)
					return xEmpty == yEmpty ? 0 : (xEmpty ? 1 : -1);
				if (IsNumber(x) && IsNumber(y))
					return Convert.ToDecimal(x, CultureInfo.InvariantCulture).CompareTo(Convert.ToDecimal(y, CultureInfo.InvariantCulture));
				if (x is DateTime && y is DateTime)
					return ((DateTime)x).CompareTo((DateTime)y);
				return string.Compare(x.ToString(), y.ToString(), _ignoreCase, CultureInfo.CurrentCulture);
			}

			private static bool IsNumber(object value)
			{
				switch (Type.GetTypeCode(value.GetType()))
				{
					case TypeCode.Byte:
					case TypeCode.SByte:
					case TypeCode.Int16:
					case TypeCode.UInt16:
					case TypeCode.Int32:
					case TypeCode.UInt32:
					case TypeCode.Int64:
					case TypeCode.UInt64:
					case TypeCode.Decimal:
						return true;
					case TypeCode.Single:
					case TypeCode.Double:
						double d = Convert.ToDouble(value, CultureInfo.InvariantCulture);
						return !double.IsNaN(d) && !double.IsInfinity(d) && Math.Abs(d) < 7.9e28;
					default:
						return false;
				}
			}
		}
	}
}
