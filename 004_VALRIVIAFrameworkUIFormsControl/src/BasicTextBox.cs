/*
 * Concrete AbstractTextBox whose formatter is a CustomFormatter. CreateFormatter creates the
 * default one, and callers can replace it through the public CustomFormatter property to change
 * how assigned Text is formatted.
 */
#region Using Directives

using System.Windows.Forms;

using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.Globalization.Formatter;

#endregion

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 標準コントロール <see cref="TextBox"/> を補完するコントロールを表します。
    /// </summary>
    public class BasicTextBox : AbstractTextBox
    {
        #region Propertyis

        /// <summary>
        /// フォーマッタを取得または設定します。
        /// </summary>
        public CustomFormatter CustomFormatter
        {
            // The getter casts the stored Formatter back. Setting the property to null leaves the
            // Text setter with no formatter to call.
            get { return (CustomFormatter)Formatter; }
            set { Formatter = value; }
        }

        #endregion

        #region Overrides

        /// <summary>
        /// <see cref="BasicTextBox"/>に使用するフォーマッタを作成して返します。
        /// </summary>
        /// <returns><see cref="BasicTextBox"/>に使用するフォーマッタ</returns>
        protected override IFormatter CreateFormatter()
        {
            return new CustomFormatter();
        }

        #endregion
    }
}
