// Stand-in for the Infragistics grid (Infragistics.Win.UltraWinMaskedEdit), written from the callers in part 006.
namespace Infragistics.Win.UltraWinMaskedEdit
{
	/// <summary>
	/// How a masked text is taken: without the mask's literal characters, with them, or with literals and prompts.
	/// </summary>
	public enum MaskMode
	{
		Raw,
		IncludeLiterals,
		IncludeBoth,
	}
}
