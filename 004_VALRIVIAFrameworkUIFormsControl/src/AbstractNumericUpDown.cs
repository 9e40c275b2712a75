/*
 * Numeric up-down base that selects all its text when it gets focus or a mouse press. Page Up and
 * Page Down move the value by PageIncrement, clamped to Minimum and Maximum. Typed characters pass
 * the culture's decimal-separator rule and then the optional PossiblePattern regex. The
 * constructor gets the formatter from the subclass through CreateFormatter and keeps it in the
 * Formatter property.
 */
using VALRIVIA.Framework.Globalization;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// {概要: 書類フレームワークで定義している数値アップダウンコントロールの基底クラスです。}
    /// </summary>
	[ToolboxBitmap(typeof(NumericUpDown))]
	[ValidationProperty("Value")]
	public abstract class AbstractNumericUpDown : NumericUpDown, IControl
	{
		/// <summary>
		/// Step for Page Up and Page Down; it is 0 until set, and at 0 those keys leave the value
		/// unchanged.
		/// </summary>
		private decimal _pageIncrement;
		private IFormatter _formatter;

		/// <summary>
		/// ページ増減値の取得または設定
		/// </summary>
		[Category("フレームワーク拡張")]
		public decimal PageIncrement
		{
			get { return this._pageIncrement; }
			set { this._pageIncrement = value; }
		}

		/// <summary>
		/// 入力可能パターンの取得または設定
		/// </summary>
		[Category("フレームワーク拡張")]
		public string PossiblePattern
		{
			get { return this._possiblePattern; }
			set { this._possiblePattern = value; }
		}

		/// <summary>
		/// 管理クラスの取得または設定
		/// </summary>
		protected IFormatter Formatter
		{
			get { return this._formatter; }
			set { this._formatter = value; }
		}

		private string _possiblePattern = string.Empty;

		/// <summary>
		/// 数値アップダウンコントロールのインスタンスを初期化します。
		/// </summary>
		public AbstractNumericUpDown()
		{
			// This call runs the subclass override before the subclass constructor body, so
			// CreateFormatter must not depend on fields that body sets.
			this._formatter = this.CreateFormatter();
		}

		/// <summary>
		/// フォーカスを受け取る直前の処理
		/// </summary>
		protected override void OnEnter(System.EventArgs e)
		{
			base.OnEnter(e);

			this.SelectAll();
		}

		/// <summary>
		/// キーが押下された際に発生する処理
		/// </summary>
		protected override void OnKeyDown(System.Windows.Forms.KeyEventArgs e)
		{
			base.OnKeyDown(e);

			switch (e.KeyCode)
			{
                case Keys.Prior:	// PageFlipUp
					// Adds the step only if the result cannot pass Maximum, otherwise snaps to
					// Maximum; e.g. with Maximum 100 and step 10, 80 becomes 90 and 95 becomes
					// 100.
					if (this.Maximum - this._pageIncrement >= this.Value)
						this.Value = this.Value + this._pageIncrement;
					else
						this.Value = this.Maximum;
					break;
                case Keys.Next:	// PageFlipDown
					// Mirror of Page Up: a full step that would go below Minimum snaps to Minimum
					// instead.
					if (this.Minimum + this._pageIncrement <= this.Value)
						this.Value = this.Value - this._pageIncrement;
					else
						this.Value = this.Minimum;
					break;
			}
		}

		/// <summary>
		/// キー情報変更後の判定
		/// 数値の場合のみ入力を許可し、小数点は小数点書式が認められていて
		/// テキストボックス内にピリオドがなかった場合のみ入力を許可する。
		/// </summary>
		protected override void OnKeyPress(System.Windows.Forms.KeyPressEventArgs e)
		{
			base.OnKeyPress(e);

			switch (e.KeyChar)
			{
				// Backspace and Tab always pass through, whatever PossiblePattern allows.
				case (char)Keys.Back:
				case (char)Keys.Tab:
					return;
			}

			NumberFormatInfo info = CultureInfo.CurrentCulture.NumberFormat;

			// A separator is refused when DecimalPlaces is 0 or the text already holds one. Other
			// characters meet the pattern test only when a pattern is set; with none, all are let
			// through.
			if (info.NumberDecimalSeparator == e.KeyChar.ToString())
			{
				// 小数点の入力
				if (this.DecimalPlaces == 0 || this.Text.IndexOf(info.NumberDecimalSeparator) > -1)
					e.Handled = true;
			}
			else if (!string.IsNullOrEmpty(this.PossiblePattern))
			{
				// PossiblePatternでそれ以外の編集コントロールを考慮する
				System.Text.RegularExpressions.Regex regex = new System.Text.RegularExpressions.Regex(this.PossiblePattern);

				if (!regex.IsMatch(e.KeyChar.ToString()))
					e.Handled = true;
			}
		}

		/// <summary>
		/// マウスボタンが押下したときに発生する処理
		/// </summary>
		protected override void OnMouseDown(MouseEventArgs e)
		{
			base.OnMouseDown(e);

			this.SelectAll();
		}

		/// <summary>
		/// データ入力部分を完全選択状態にする
		/// </summary>
		public void SelectAll()
		{
			this.Select(0, this.Text.Length);
		}

		/// <summary>
		/// フォーマッタを取得します。
		/// </summary>
		protected abstract IFormatter CreateFormatter();
	}
}
