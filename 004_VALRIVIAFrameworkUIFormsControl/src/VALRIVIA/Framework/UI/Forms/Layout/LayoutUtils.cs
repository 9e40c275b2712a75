/*
 * Shrinks a rectangle by a Padding. For example, rect (10,10,100,50) with padding 5 on every side
 * gives (15,15,90,40), because Horizontal and Vertical add the two opposite sides.
 */
using System.Drawing;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Layout
{
	/// <summary>
	/// WindowsFormsのレイアウト制御・描画に関する有用関数群を提供します。
	/// </summary>
	public static class LayoutUtils
	{
		#region 配置管理

		/// <summary>
		/// 指定された四角形の周りに配置された余白を削除します。
		/// </summary>
		/// <param name="rect">指定する四角形の領域</param>
		/// <param name="padding">削除する余白</param>
		/// <returns>削除された結果</returns>
		public static Rectangle DeflateRect(Rectangle rect, Padding padding)
		{
			rect.X += padding.Left;
			rect.Y += padding.Top;
			rect.Width -= padding.Horizontal;
			rect.Height -= padding.Vertical;
			return rect;
		}

		#endregion
	}
}
