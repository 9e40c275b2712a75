/*
 * Concrete numeric up-down that uses a CustomFormatter, steps by one per page key, right-aligns
 * its text and limits typing by a pattern.
 */
using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.Globalization.Formatter;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
	public class BasicNumericUpDown : AbstractNumericUpDown
	{
		#region プロパティ定義

		public CustomFormatter CustomFormatter
		{
			// Throws InvalidCastException if Formatter holds another IFormatter type.
			get { return (CustomFormatter)this.Formatter; }
			set { this.Formatter = value; }
		}

		#endregion

		/// <summary>
		///	数値アップダウンコントロールのインスタンスを
		/// 初期化します。
		/// </summary>
		public BasicNumericUpDown()
		{
			this.PageIncrement = 1;
			// The pattern is picked once, from Hexadecimal's value at construction; setting
			// Hexadecimal later leaves it as it is.
			this.PossiblePattern = this.Hexadecimal ? "[0-9A-Fa-f]" : @"[0-9\-]";
			this.TextAlign = HorizontalAlignment.Right;
		}

		/// <summary>
		/// フォーマッタを取得します。
		/// </summary>
		protected override IFormatter CreateFormatter()
		{
			return new CustomFormatter();
		}
	}
}
