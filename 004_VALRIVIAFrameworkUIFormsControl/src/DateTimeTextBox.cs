/*
 * Text box that uses a DateTimeFormatter and can link to one other DateTimeTextBox as either its
 * begin or its final date control, never both. Setting either link to a non-null box clears the
 * other. Linking a box to itself throws ArgumentException.
 */
#region Using Directives

using System;
using System.ComponentModel;
using System.Windows.Forms;

using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Globalization;
using VALRIVIA.Framework.Globalization.Formatter;

#endregion

namespace VALRIVIA.Framework.UI.Forms.Control
{
    public class DateTimeTextBox : AbstractTextBox
    {
        #region Fields

        /// <summary>
        /// 自身の前にある表示限界
        /// </summary>
        private DateTimeTextBox _beginDateControl;

        /// <summary>
        /// 自身の後にある表示限界
        /// </summary>
        private DateTimeTextBox _finalDateControl;

        #endregion
        
        #region Propertyis

        /// <summary>
        /// フォーマッタを取得します。
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Browsable(true)
        ]
        public DateTimeFormatter DateTimeFormatter
        {
            get { return (DateTimeFormatter)Formatter; }
        }

        public DateTimeTextBox BeginDateControl
        {
            get { return _beginDateControl; }
            set
            {
                // Self-assignment throws. Assigning null is allowed and leaves FinalDateControl
                // unchanged.
                if (this.Equals(value))
                {
                    throw new ArgumentException();
                }
                _beginDateControl = value;
                // A non-null begin link clears the final link, so at most one link is set.
                if (value != null)
                {
                    _finalDateControl = null;
                }
            }
        }

        public DateTimeTextBox FinalDateControl
        {
            get { return _finalDateControl; }
            set
            {
                // Self-assignment throws. A non-null final link clears BeginDateControl, which
                // mirrors the begin setter.
                if (this.Equals(value))
                {
                    throw new ArgumentException();
                }
                _finalDateControl = value;
                if (value != null)
                {
                    _beginDateControl = null;
                }
            }
        }

        #endregion

        #region Overrides

        protected override IFormatter CreateFormatter()
        {
            return new DateTimeFormatter();
        }

        #endregion
    }
}
