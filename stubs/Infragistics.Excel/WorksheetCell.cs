// Stand-in for the Infragistics Excel library (namespace Infragistics.Excel), which no registry serves: it hands on to NPOI.
using System;
using NPOI.SS.UserModel;

namespace Infragistics.Excel
{
	/// <summary>
	/// A cell of a worksheet.
	/// </summary>
	public class WorksheetCell
	{
		private readonly ISheet _sheet;
		private readonly int _row;
		private readonly int _column;

		internal WorksheetCell(ISheet sheet, int row, int column)
		{
			_sheet = sheet;
			_row = row;
			_column = column;
		}

		/// <summary>
		/// The cell's value: a <see cref="string"/>, a <see cref="double"/>, a <see cref="DateTime"/> for a number shown
		/// as a date, a <see cref="bool"/>, the error text (e.g. "#N/A"), or <c>null</c> for an empty cell. A formula
		/// gives its last calculated result. Setting a value replaces any formula; setting <c>null</c> empties the cell.
		/// </summary>
		public object Value
		{
			get
			{
				IRow row = _sheet.GetRow(_row);
				ICell cell = row == null ? null : row.GetCell(_column);
				if (cell == null)
				{
					return null;
				}
				CellType type = cell.CellType == CellType.Formula ? cell.CachedFormulaResultType : cell.CellType;
				switch (type)
				{
					case CellType.Numeric:
						return DateUtil.IsCellDateFormatted(cell) ? (object)cell.DateCellValue : cell.NumericCellValue;
					case CellType.String:
						return cell.StringCellValue;
					case CellType.Boolean:
						return cell.BooleanCellValue;
					case CellType.Error:
						return FormulaError.ForInt(cell.ErrorCellValue).String;
					default:
						return null;
				}
			}
			set
			{
				IRow row = _sheet.GetRow(_row);
				if (value == null)
				{
					ICell empty = row == null ? null : row.GetCell(_column);
					if (empty != null)
					{
						row.RemoveCell(empty);
					}
					return;
				}
				if (row == null)
				{
					row = _sheet.CreateRow(_row);
				}
				ICell cell = row.GetCell(_column) ?? row.CreateCell(_column);
				if (cell.CellType == CellType.Formula)
				{
					cell.SetCellType(CellType.Blank);
				}
				if (value is string)
				{
					cell.SetCellValue((string)value);
				}
				else if (value is bool)
				{
					cell.SetCellValue((bool)value);
				}
				else if (value is DateTime)
				{
					cell.SetCellValue((DateTime)value);
				}
				else if (value is byte || value is sbyte || value is short || value is ushort || value is int || value is uint
					|| value is long || value is ulong || value is float || value is double || value is decimal)
				{
					cell.SetCellValue(Convert.ToDouble(value));
				}
				else
				{
					cell.SetCellValue(value.ToString());
				}
			}
		}
	}
}
