/*
 * Label for a double shown through a CurrencyFormatter. Setting Value or FormatPattern stores the
 * input and writes the formatted value into Text, so the display follows the latest value and
 * pattern.
 */
using System.ComponentModel;
using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.Globalization.Formatter;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// AbstractLabel に Formatterを用いた入力フォーマットの実装と
	/// Textboxコントロールで採用されているValueプロパティを実装
	/// </summary>
	public class CurrencyLabel : AbstractLabel
	{
	    /// <summary>
	    /// Starts at 0, and that 0 is what FormatPattern formats if the pattern is set before any
	    /// Value.
	    /// </summary>
	    private double _value;


        public CurrencyLabel() {}

	    protected override IFormatter CreateFormatter()
	    {
	        return new CurrencyFormatter();
	    }

        /// <summary>
        /// フォーマッタを取得します。
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("フォーマッタを取得します。"),
        Browsable(false)
        ]
	    public CurrencyFormatter CurrencyFormatter
	    {
            // Casts the shared Formatter, and throws InvalidCastException if it has been replaced
            // by a different formatter type.
            get { return (CurrencyFormatter)this.Formatter; }
	    }

        /// <summary>
        /// 値の形式パターンを取得または設定します。
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("値の形式パターンを取得または設定します。"),
        TypeConverter(typeof(StringConverter))
        ]
        public string FormatPattern
        {
            get { return Formatter.FormatPattern; }
            set
            {
                Formatter.FormatPattern = value;
                // Reformats the current value, so a pattern change shows without setting Value
                // again.
                this.Text = this.Formatter.Format(_value);
            }
        }

		/// <summary>
		/// 値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("値を取得または設定します。")
        ]
        public double Value
	    {
            get { return _value; }
            set
            {
                this._value = value;
                // Text is assigned after _value, so the stored value and the displayed value
                // match.
                Text = Formatter.Format(_value);
            }
        }
	}
}
