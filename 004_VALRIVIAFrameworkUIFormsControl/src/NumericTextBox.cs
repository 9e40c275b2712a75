/*
 * Text box that uses a NumericFormatter. CreateFormatter creates it, and the read-only
 * NumericFormatter property, hidden from the property grid, exposes it by casting Formatter back.
 */
#region Using Directives

using System.ComponentModel;
using System.Windows.Forms;

using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.Globalization.Formatter;

#endregion

namespace VALRIVIA.Framework.UI.Forms.Control
{
    public class NumericTextBox : AbstractTextBox
    {
        #region Propertyis

        /// <summary>
        /// フォーマッタを取得します。
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Browsable(false)
        ]
        public NumericFormatter NumericFormatter
        {
            get { return (NumericFormatter)Formatter; }
        }
        #endregion

        #region Overrides

        protected override IFormatter CreateFormatter()
        {
            return new NumericFormatter();
        }

        #endregion
    }
}
