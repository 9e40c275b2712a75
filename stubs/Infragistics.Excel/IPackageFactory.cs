// Stand-in for the Infragistics Excel library (namespace Infragistics.Excel), which no registry serves: it hands on to NPOI.
namespace Infragistics.Excel
{
	/// <summary>
	/// Makes the package an Excel 2007 (Open XML) workbook is written into. NPOI packs that format itself, so the
	/// stand-in declares no members and calls none.
	/// </summary>
	public interface IPackageFactory
	{
	}
}
