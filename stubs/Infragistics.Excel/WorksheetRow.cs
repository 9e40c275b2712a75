// Stand-in for the Infragistics Excel library (namespace Infragistics.Excel), which no registry serves: it hands on to NPOI.
using NPOI.SS.UserModel;

namespace Infragistics.Excel
{
	/// <summary>
	/// The rows of a worksheet. Reading a row that holds nothing does not add it to the file.
	/// </summary>
	public class WorksheetRowCollection
	{
		private readonly ISheet _sheet;

		internal WorksheetRowCollection(ISheet sheet)
		{
			_sheet = sheet;
		}

		/// <summary>
		/// The row at a zero-based index.
		/// </summary>
		public WorksheetRow this[int index]
		{
			get { return new WorksheetRow(_sheet, index); }
		}
	}

	/// <summary>
	/// A row of a worksheet.
	/// </summary>
	public class WorksheetRow
	{
		internal WorksheetRow(ISheet sheet, int index)
		{
			Cells = new WorksheetCellCollection(sheet, index);
		}

		/// <summary>
		/// The row's cells, by zero-based column index.
		/// </summary>
		public WorksheetCellCollection Cells { get; }
	}

	/// <summary>
	/// The cells of a row.
	/// </summary>
	public class WorksheetCellCollection
	{
		private readonly ISheet _sheet;
		private readonly int _row;

		internal WorksheetCellCollection(ISheet sheet, int row)
		{
			_sheet = sheet;
			_row = row;
		}

		/// <summary>
		/// The cell at a zero-based column index.
		/// </summary>
		public WorksheetCell this[int index]
		{
			get { return new WorksheetCell(_sheet, _row, index); }
		}
	}
}
