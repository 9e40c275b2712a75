/*
 * Builds a new Font that keeps the source's family, style, unit and character-set settings but
 * takes another size. AddSize adds a delta, so 9 plus 1.5 gives 10.5.
 */
using System.Drawing;
namespace Midarel.SFC.Extensions {
	public static class FontExtensions {
		/// <summary>
		/// フォントのサイズ以外の情報を抽出して、Sizeの情報を新規につくる
		/// </summary>
		/// <param name="self">元になるフォントインスタンス</param>
		/// <param name="size">フォントサイズ</param>
		public static Font ChangeSise(this Font self, float size) {
			return new Font(self.FontFamily, size, self.Style, self.Unit, self.GdiCharSet, self.GdiVerticalFont);
		}
		/// <summary>
		/// フォントサイズの調整
		/// </summary>
		public static Font AddSize(this Font self, float size) {
			return self.ChangeSise(self.Size + size);
		}
	}
}
