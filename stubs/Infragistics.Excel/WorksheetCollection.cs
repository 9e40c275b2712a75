// Stand-in for the Infragistics Excel library (namespace Infragistics.Excel), which no registry serves: it hands on to NPOI.
using System;
using System.Collections.Generic;
using NPOI.SS.UserModel;

namespace Infragistics.Excel
{
	/// <summary>
	/// The worksheets of a <see cref="Workbook"/>. Sheet names are compared without regard to case, as Excel does.
	/// </summary>
	public class WorksheetCollection
	{
		private readonly IWorkbook _workbook;

		internal WorksheetCollection(IWorkbook workbook)
		{
			_workbook = workbook;
		}

		/// <summary>
		/// The number of worksheets.
		/// </summary>
		public int Count
		{
			get { return _workbook.NumberOfSheets; }
		}

		/// <summary>
		/// The worksheet of that name.
		/// </summary>
		public Worksheet this[string name]
		{
			get
			{
				ISheet sheet = _workbook.GetSheet(name);
				if (sheet == null)
				{
					throw new KeyNotFoundException(string.Format("The workbook has no worksheet {0}.", name));
				}
				return new Worksheet(_workbook, sheet);
			}
		}

		/// <summary>
		/// The worksheet at a zero-based position.
		/// </summary>
		public Worksheet this[int index]
		{
			get
			{
				if (index < 0 || index >= Count)
				{
					throw new ArgumentOutOfRangeException("index", index, "The workbook has no worksheet at that position.");
				}
				return new Worksheet(_workbook, _workbook.GetSheetAt(index));
			}
		}

		/// <summary>
		/// Adds a worksheet at the end and returns it.
		/// </summary>
		public Worksheet Add(string name)
		{
			return new Worksheet(_workbook, _workbook.CreateSheet(name));
		}

		/// <summary>
		/// Removes a worksheet of this workbook.
		/// </summary>
		public void Remove(Worksheet worksheet)
		{
			_workbook.RemoveSheetAt(_workbook.GetSheetIndex(worksheet.Sheet));
		}

		/// <summary>
		/// Whether a worksheet of that name exists.
		/// </summary>
		public bool Exists(string name)
		{
			return _workbook.GetSheetIndex(name) >= 0;
		}
	}
}
