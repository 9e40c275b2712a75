/*
 * Label for a DateTime shown through a DateTimeFormatter. Setting Value or FormatPattern stores
 * the input and writes the formatted value into Text, so the display follows the latest value and
 * pattern.
 */
using System;
using System.ComponentModel;
using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.Globalization.Formatter;


namespace VALRIVIA.Framework.UI.Forms.Control
{
	/// <summary>
	/// AbstractLabel に Formatterを用いた入力フォーマットの実装と
	/// Textboxコントロールで採用されているValueプロパティを実装
	/// </summary>
	public class DateTimeLabel : AbstractLabel
	{
	    /// <summary>
	    /// The starting value is DateTime.MinValue, so setting only FormatPattern formats that
	    /// minimum value.
	    /// </summary>
	    private DateTime _value = DateTime.MinValue;


        public DateTimeLabel() {}

	    protected override IFormatter CreateFormatter()
	    {
	        return new DateTimeFormatter();
	    }

        /// <summary>
        /// フォーマッタを取得します。
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Browsable(false)
        ]
        public DateTimeFormatter DateTimeFormatter
        {
            // Casts the shared Formatter, and throws InvalidCastException if it has been replaced
            // by a different formatter type.
            get { return (DateTimeFormatter)this.Formatter; }
        }

        /// <summary>
        /// 値の形式パターンを取得または設定します。
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("値の形式パターンを取得または設定します。"),
		TypeConverter(typeof(DateTimePatternConvertor))
        ]
        public string FormatPattern
        {
            get { return Formatter.FormatPattern; }
            set
            {
                Formatter.FormatPattern = value;
                // Reformats the current value, so a pattern change shows without setting Value
                // again.
                this.Text = Formatter.Format(_value);
            }
        }

		/// <summary>
		/// 値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("値を取得または設定します。")
        ]
        public DateTime Value
	    {
            get { return _value; }
            set
            {
                _value = value;
                // Text is assigned after _value, so the stored value and the displayed value
                // match.
                Text = Formatter.Format(_value);
            }
        }
	}
}
