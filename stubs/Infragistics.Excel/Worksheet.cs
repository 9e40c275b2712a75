// Stand-in for the Infragistics Excel library (namespace Infragistics.Excel), which no registry serves: it hands on to NPOI.
using NPOI.SS.UserModel;

namespace Infragistics.Excel
{
	/// <summary>
	/// A worksheet of a <see cref="Workbook"/>.
	/// </summary>
	public class Worksheet
	{
		private readonly IWorkbook _workbook;

		internal Worksheet(IWorkbook workbook, ISheet sheet)
		{
			_workbook = workbook;
			Sheet = sheet;
		}

		internal ISheet Sheet { get; }

		/// <summary>
		/// The worksheet's name.
		/// </summary>
		public string Name
		{
			get { return Sheet.SheetName; }
		}

		/// <summary>
		/// How the worksheet is shown.
		/// </summary>
		public WorksheetDisplayOptions DisplayOptions
		{
			get { return new WorksheetDisplayOptions(_workbook, Sheet); }
		}

		/// <summary>
		/// The rows, by zero-based index.
		/// </summary>
		public WorksheetRowCollection Rows
		{
			get { return new WorksheetRowCollection(Sheet); }
		}
	}

	/// <summary>
	/// How a worksheet is shown.
	/// </summary>
	public class WorksheetDisplayOptions
	{
		private readonly IWorkbook _workbook;
		private readonly ISheet _sheet;

		internal WorksheetDisplayOptions(IWorkbook workbook, ISheet sheet)
		{
			_workbook = workbook;
			_sheet = sheet;
		}

		/// <summary>
		/// Whether the worksheet's tab is shown.
		/// </summary>
		public WorksheetVisibility Visibility
		{
			get
			{
				int index = _workbook.GetSheetIndex(_sheet);
				return _workbook.IsSheetHidden(index) || _workbook.IsSheetVeryHidden(index) ? WorksheetVisibility.Hidden : WorksheetVisibility.Visible;
			}
			set
			{
				_workbook.SetSheetHidden(_workbook.GetSheetIndex(_sheet), value == WorksheetVisibility.Hidden ? SheetState.Hidden : SheetState.Visible);
			}
		}
	}

	/// <summary>
	/// Whether a worksheet's tab is shown.
	/// </summary>
	public enum WorksheetVisibility
	{
		/// <summary>The tab is shown.</summary>
		Visible,
		/// <summary>The tab is hidden; the user can show it again.</summary>
		Hidden
	}
}
