/*
 * Label that keeps a raw string Value and shows its formatted form. Setting Value or Text stores
 * the raw string and puts Formatter.Format of it into the base Text, except in design mode, where
 * the raw string is shown. Reading Text returns the displayed form.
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
	public class BasicLabel : AbstractLabel
	{
	    private string _value = string.Empty;


        public BasicLabel() {}

        public CustomFormatter CustomFormatter
        {
            get { return (CustomFormatter)this.Formatter; }
            set
            {
                Formatter = value;
                // Replacing the formatter reformats the stored value at once, so the display
                // follows the new formatter.
                base.Text = Formatter.Format(_value);
            }
        }

		/// <summary>
		/// 値を取得または設定します。
		/// </summary>
        [
        Category("フレームワーク拡張"),
        Description("値を取得または設定します。")
        ]
        public string Value
	    {
            get { return _value; }
            set
            {
                // In design mode the raw string is shown unformatted, so text entered in the
                // designer appears as typed.
                if (DesignMode)
                {
                    base.Text = value;
                }
                else
                {
                    base.Text = Formatter.Format(value);
                }
                _value = value;
            }
        }

	    public override string Text
	    {
	        get { return base.Text; }
	        // Routing Text through Value means assignments to Text are stored and formatted as
	        // well.
	        set { Value = value; }
	    }

	    protected override IFormatter CreateFormatter()
	    {
	        return new CustomFormatter();
	    }
	}
}
