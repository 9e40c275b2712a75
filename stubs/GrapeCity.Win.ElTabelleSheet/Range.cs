// Stand-in for GrapeCity ElTabelleSheet: a block of cells, rows or columns.
using System;
using System.Globalization;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// A rectangular block, zero-based and inclusive at both ends. A <see cref="RangeStyle.Row"/>
	/// range made from text such as "3:5" leaves its columns open (-1) until a sheet uses it; a
	/// <see cref="RangeStyle.Column"/> range leaves its rows open the same way.
	/// </summary>
	[Serializable]
	public struct Range : IEquatable<Range>
	{
		private readonly int _left;
		private readonly int _top;
		private readonly int _right;
		private readonly int _bottom;
		private readonly RangeStyle _style;
		private readonly bool _set;

		/// <summary>
		/// Creates a block of cells from column <paramref name="left"/>, row <paramref name="top"/>
		/// to column <paramref name="right"/>, row <paramref name="bottom"/>.
		/// </summary>
		public Range(int left, int top, int right, int bottom)
			: this(left, top, right, bottom, RangeStyle.Cells)
		{
		}

		/// <summary>
		/// Creates a block with the given shape.
		/// </summary>
		public Range(int left, int top, int right, int bottom, RangeStyle style)
		{
			_left = Math.Min(left, right);
			_right = Math.Max(left, right);
			_top = Math.Min(top, bottom);
			_bottom = Math.Max(top, bottom);
			_style = style;
			_set = true;
		}

		/// <summary>
		/// Creates a block from A1-style text: "A1:C9" (cells), "B4" (one cell), "3:5" (rows 3 to 5,
		/// one-based) or "A:C" (columns A to C).
		/// </summary>
		public Range(string text)
		{
			string[] parts = text.Trim().Split(':');
			if (parts.Length > 2)
				throw new FormatException(text);
			int c1, r1, c2, r2;
			ParseReference(parts[0], out c1, out r1);
			if (parts.Length == 2)
				ParseReference(parts[1], out c2, out r2);
			else
			{
				c2 = c1;
				r2 = r1;
			}
			if ((c1 < 0) != (c2 < 0) || (r1 < 0) != (r2 < 0) || (c1 < 0 && r1 < 0))
				throw new FormatException(text);
			if (c1 < 0)
				this = new Range(-1, r1, -1, r2, RangeStyle.Row);
			else if (r1 < 0)
				this = new Range(c1, -1, c2, -1, RangeStyle.Column);
			else
				this = new Range(c1, r1, c2, r2, RangeStyle.Cells);
		}

		/// <summary>Parses "AB12" into column 27 and row 11; a missing part gives -1.</summary>
		private static void ParseReference(string text, out int column, out int row)
		{
			text = text.Trim().ToUpperInvariant();
			int i = 0;
			column = -1;
			if (i < text.Length && text[i] >= 'A' && text[i] <= 'Z')
			{
				column = 0;
				while (i < text.Length && text[i] >= 'A' && text[i] <= 'Z')
				{
					column = column * 26 + (text[i] - 'A' + 1);
					i++;
				}
				column--;
			}
			row = -1;
			if (i < text.Length)
				row = int.Parse(text.Substring(i), NumberStyles.None, CultureInfo.InvariantCulture) - 1;
			if (row < -1 || (column < 0 && row < 0))
				throw new FormatException(text);
		}

		/// <summary>First column.</summary>
		public int LeftColumn
		{
			get { return _left; }
		}

		/// <summary>First row.</summary>
		public int TopRow
		{
			get { return _top; }
		}

		/// <summary>Last column.</summary>
		public int RightColumn
		{
			get { return _right; }
		}

		/// <summary>Last row.</summary>
		public int BottomRow
		{
			get { return _bottom; }
		}

		/// <summary>Number of rows.</summary>
		public int RowCount
		{
			get { return _set ? _bottom - _top + 1 : 0; }
		}

		/// <summary>Number of columns.</summary>
		public int ColumnCount
		{
			get { return _set ? _right - _left + 1 : 0; }
		}

		/// <summary><c>true</c> for a range made without a constructor.</summary>
		public bool IsEmpty
		{
			get { return !_set; }
		}

		internal RangeStyle Style
		{
			get { return _style; }
		}

		internal bool Contains(int column, int row)
		{
			return _set && column >= _left && column <= _right && row >= _top && row <= _bottom;
		}

		internal bool Intersects(Range other)
		{
			return _set && other._set && other._left <= _right && other._right >= _left &&
				other._top <= _bottom && other._bottom >= _top;
		}

		public bool Equals(Range other)
		{
			return _set == other._set && _left == other._left && _top == other._top &&
				_right == other._right && _bottom == other._bottom && _style == other._style;
		}

		public override bool Equals(object obj)
		{
			return obj is Range && Equals((Range)obj);
		}

		public override int GetHashCode()
		{
			return ((_left * 397 ^ _top) * 397 ^ _right) * 397 ^ _bottom;
		}

		public override string ToString()
		{
			return string.Format("{{{0},{1} - {2},{3}}}", _left, _top, _right, _bottom);
		}
	}
}
