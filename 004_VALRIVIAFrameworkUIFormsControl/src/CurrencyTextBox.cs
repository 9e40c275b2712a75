/*
 * Text box that uses a CurrencyFormatter. CreateFormatter creates it, and the read-only
 * CurrencyFormatter property, hidden from the property grid, exposes it by casting Formatter back.
 */
#region Using Directives

using System.ComponentModel;
using System.Windows.Forms;

using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.Globalization.Formatter;

#endregion

namespace VALRIVIA.Framework.UI.Forms.Control
{
    public class CurrencyTextBox : AbstractTextBox
    {
        #region Propertyis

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
            get { return (CurrencyFormatter)Formatter; }
        }

        #endregion

        #region Overrides

        protected override IFormatter CreateFormatter()
        {
            return new CurrencyFormatter();
        }

        #endregion
    }
}
