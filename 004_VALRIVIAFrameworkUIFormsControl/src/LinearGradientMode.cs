namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="RoundedPanel"/> の塗りつぶし方法を表します。
	/// </summary>
	/// <remarks>
	/// The gradient directions of System.Drawing.Drawing2D.LinearGradientMode, plus none for a
	/// plain fill.
	/// </remarks>
	public enum LinearGradientMode
	{
		/// <summary>グラデーションなし (FillColor で塗りつぶす)</summary>
		none,
		/// <summary>左から右へのグラデーション</summary>
		Horizontal,
		/// <summary>上から下へのグラデーション</summary>
		Vertical,
		/// <summary>左上から右下へのグラデーション</summary>
		ForwardDiagonal,
		/// <summary>右上から左下へのグラデーション</summary>
		BackwardDiagonal
	}
}
