// Stand-in for the Infragistics Excel library (namespace Infragistics.Excel), which no registry serves: it hands on to NPOI.
using System.IO;
using NPOI.SS.UserModel;
using NPOI.XSSF.UserModel;

namespace Infragistics.Excel
{
	/// <summary>
	/// An Excel workbook. A loaded workbook keeps the format of its file (.xls or .xlsx); a new one has the Excel 2007
	/// (Open XML) format.
	/// </summary>
	public class Workbook
	{
		private readonly IWorkbook _workbook;

		/// <summary>
		/// Makes an empty workbook without worksheets.
		/// </summary>
		public Workbook() : this(new XSSFWorkbook())
		{
		}

		private Workbook(IWorkbook workbook)
		{
			_workbook = workbook;
			Worksheets = new WorksheetCollection(workbook);
		}

		/// <summary>
		/// The worksheets, in their order in the workbook.
		/// </summary>
		public WorksheetCollection Worksheets { get; }

		/// <summary>
		/// Reads a workbook file of either format; the file is not kept open.
		/// </summary>
		public static Workbook Load(string fileName)
		{
			using (MemoryStream stream = new MemoryStream(File.ReadAllBytes(fileName)))
			{
				return new Workbook(WorkbookFactory.Create(stream));
			}
		}

		/// <summary>
		/// Writes the workbook to a file in its format, replacing the file.
		/// </summary>
		public void Save(string fileName)
		{
			using (FileStream stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
			{
				_workbook.Write(stream);
			}
		}

		/// <summary>
		/// Writes the workbook like <see cref="Save(string)"/>: NPOI makes the Open XML package itself, so
		/// <paramref name="packageFactory"/> is not called.
		/// </summary>
		public void Save(string fileName, IPackageFactory packageFactory)
		{
			Save(fileName);
		}
	}
}
