// Stand-in for GrapeCity ElTabelleSheet: a cell position.
using System;

namespace GrapeCity.Win.ElTabelleSheet
{
	/// <summary>
	/// Column and row of a cell, both zero-based.
	/// </summary>
	[Serializable]
	public struct Position : IEquatable<Position>
	{
		private readonly int _column;
		private readonly int _row;
		private readonly bool _set;

		/// <summary>
		/// Creates the position of column <paramref name="column"/>, row <paramref name="row"/>.
		/// </summary>
		public Position(int column, int row)
		{
			_column = column;
			_row = row;
			_set = true;
		}

		/// <summary>Zero-based column.</summary>
		public int Column
		{
			get { return _column; }
		}

		/// <summary>Zero-based row.</summary>
		public int Row
		{
			get { return _row; }
		}

		/// <summary><c>true</c> for a position made without the constructor.</summary>
		public bool IsEmpty
		{
			get { return !_set; }
		}

		public bool Equals(Position other)
		{
			return _set == other._set && _column == other._column && _row == other._row;
		}

		public override bool Equals(object obj)
		{
			return obj is Position && Equals((Position)obj);
		}

		public override int GetHashCode()
		{
			return (_column * 397) ^ _row;
		}

		public static bool operator ==(Position left, Position right)
		{
			return left.Equals(right);
		}

		public static bool operator !=(Position left, Position right)
		{
			return !left.Equals(right);
		}

		public override string ToString()
		{
			return string.Format("{{Column={0}, Row={1}}}", _column, _row);
		}
	}
}
