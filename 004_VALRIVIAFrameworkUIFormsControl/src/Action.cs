using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// <see cref="NetworkBox"/> 内のカーソルの移動種別を表します（BitFlag）。
	/// </summary>
	/// <remarks>
	/// Internal, so it stands for System.Action only inside this assembly, where nothing else uses
	/// that delegate.
	/// </remarks>
	[Flags]
	internal enum Action
	{
		/// <summary>移動しない</summary>
		None = 0,
		/// <summary>隣のフィールドへ移動する</summary>
		Next = 1,
		/// <summary>先頭または末尾のフィールドへ移動する</summary>
		Edge = 2
	}
}
