namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// スタイルの適用対象を表します。
	/// </summary>
	public enum ApplicableTarget
	{
		/// <summary>
		/// フォームだけに適用します。
		/// </summary>
		Forms,

		/// <summary>
		/// フォームとフォーム上のコントロールに適用します。
		/// </summary>
		FormsAndComponents
	}
}
