using Xunit;

namespace VALRIVIA.Tests.Controls
{
	/// <summary>
	/// Runs the tests that make windows one after another, since they share the X display and the
	/// files in the application folder.
	/// </summary>
	[CollectionDefinition("WinForms", DisableParallelization = true)]
	public class WinFormsCollection
	{
	}
}
