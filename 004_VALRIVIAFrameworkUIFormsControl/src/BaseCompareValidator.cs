/*
 * Shared parsing and comparison for validators that check a control's text against another value.
 * Convert turns text into a string, int, double, DateTime or decimal according to
 * ValidationDataType, using either the current culture or an invariant form, and reports failure
 * instead of throwing. Compare converts both sides with Convert and applies a
 * ValidationCompareOperator to the CompareTo result. CompareValidator and RangeValidator call
 * Compare from their EvaluateIsValid. Type defaults to String and CultureInvariantValues to false.
 */
using System;
using System.Globalization;

using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    ///<summary>
    /// コントロールの値を、もう 1 つのコントロールの値または値と比較することによって、ユーザーの入力を検証するコントロールを定義します。
    ///</summary>
    ///<exception cref="System.Exception"/>
    public abstract class BaseCompareValidator : BaseValidator
    {
        private bool _cultureInvariantValues;
        private ValidationDataType _type;

        /// <summary>
        /// 文化固有の情報が、文化に依存しない（つまり、通貨記号および日付順序の設定を無視する）情報形式で渡されるかどうかを示す値を取得または設定します。
        /// </summary>
        /// <value><b>true</b> 文化固有の情報が、文化に依存しない情報形式で渡される場合、<b>false</b> 文化固有の情報が現在の RegionalSettings 情報で渡される場合</value>
        public bool CultureInvariantValues
        {
            get { return _cultureInvariantValues; }
            set { _cultureInvariantValues = value; }
        }

        /// <summary>
        /// 最近の世紀にマップするための多義情報を含む年を取得します。
        /// </summary>
        /// <value>多義情報を含む年</value>
        protected static int CutoffYear
        {
            get
            {
                // This is the calendar's TwoDigitYearMax: a two-digit year maps into the hundred
                // years that end at this value.
                return DateTimeFormatInfo.CurrentInfo.Calendar.TwoDigitYearMax;

            }
        }

        /// <summary>
        /// 比較する値のデータ型を取得または設定します。
        /// </summary>
        /// <value>比較する値のデータ型</value>
        public ValidationDataType Type
        {
            get { return _type; }
            set { _type = value; }
        }

        /// <summary>
        /// <c>BaseCompareValidator</c> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public BaseCompareValidator()
        {
            _cultureInvariantValues = false;
            _type = ValidationDataType.String;
        }

        /// <summary>
        /// 指定したデータ型に変換できるファイル名または文字列であるかどうかを決定します。
        /// </summary>
        /// <param name="text">任意のファイル名または文字列</param>
        /// <param name="type">変換する先のデータ型</param>
        /// <returns>文字列 <paramref name="text"/> を ValidationDataType で指定した値の型に変換できる場合は <b>true</b>。それ以外の場合は <b>false</b></returns>
        public static bool CanConvert(string text, ValidationDataType type)
        {
            // This overload reads the text in the current culture, with cultureInvariant set to
            // false.
            return CanConvert(text, type, false);
        }

        /// <summary>
        /// 文化固有の情報が、文化に依存しない（つまり、通貨記号および日付順序の設定を無視する）情報形式で渡されるかどうかを決定します。
        /// </summary>
        /// <param name="text">任意のファイル名または文字列</param>
        /// <param name="type">変換する先のデータ型</param>
        /// <param name="cultureInvariant">文化に依存しない情報形式</param>
        /// <returns>文字列 <paramref name="text"/> を ValidationDataType で指定した値の型に変換できる場合は <b>true</b>。それ以外の場合は <b>false</b></returns>
        public static bool CanConvert(string text, ValidationDataType type, bool cultureInvariant)
        {
            object value = null;
            // The parsed value is discarded, because only whether conversion succeeded matters
            // here.
            return Convert(text, type, cultureInvariant, ref value);
        }

        /// <summary>
        /// 2 つの指定した文字列を比較して、コントロールの値がもう 1 つの指定したコントロールの値と一致しているかどうかを決定します。 
        /// </summary>
        /// <param name="leftText">比較に使用する左の値</param>
        /// <param name="rightText">比較に使用する右の値</param>
        /// <param name="op">左の式と右の式の比較方法</param>
        /// <param name="type">使用する比較データ型</param>
        /// <returns>比較が成功した場合は <b>true</b>。それ以外の場合は <b>false</b></returns>
        protected static bool Compare(string leftText, string rightText, ValidationCompareOperator op, ValidationDataType type)
        {
            // Both sides are read in the current culture.
            return Compare(leftText, false, rightText, false, op, type);
        }

        /// <summary>
        /// 2 つの指定した文字列を比較して、コントロールの値がもう 1 つの指定したコントロールの値と一致しているかどうかを決定します。 
        /// </summary>
        /// <param name="leftText">比較に使用する左の値</param>
        /// <param name="cultureInvariantLeftText">文化固有の情報が、左の値に対して文化に依存しない（つまり、通貨記号および日付順序の設定を無視する）情報形式で渡されるどうかを決定する値</param>
        /// <param name="rightText">比較に使用する右の値</param>
        /// <param name="cultureInvariantRightText">文化固有の情報が、右の値に対して文化に依存しない（つまり、通貨記号および日付順序の設定を無視する）情報形式で渡されるどうかを決定する値</param>
        /// <param name="op">左の式と右の式の比較方法</param>
        /// <param name="type">使用する比較データ型</param>
        /// <returns>比較が成功した場合は <b>true</b>。それ以外の場合は <b>false</b></returns>
        protected static bool Compare(string leftText, bool cultureInvariantLeftText, string rightText, bool cultureInvariantRightText, ValidationCompareOperator op, ValidationDataType type)
        {
            object leftValue = null;
            // An unconvertible left value always fails, even for DataTypeCheck. For example, Type
            // Integer with left text "12a" returns false.
            if (!Convert(leftText, type, cultureInvariantLeftText, ref leftValue))
            {
                return false;
            }

            // DataTypeCheck only asks whether the left text converts, so the right side is never
            // read.
            if (op == ValidationCompareOperator.DataTypeCheck)
            {
                return true;
            }

            object rightValue = null;
            // An unconvertible right value counts as passing. An empty bound or compare value
            // therefore imposes no limit: for example, "" with Type Integer is rejected by
            // int.Parse, so the check returns true.
            if (!Convert(rightText, type, cultureInvariantRightText, ref rightValue))
            {
                return true;
            }

            // compareResult stays 0 for a type that is not listed below, so such a type behaves as
            // equal.
            int compareResult = 0;

            switch (type)
            {
                case ValidationDataType.String:
                    // String comparison is case-sensitive and follows the current culture.
                    compareResult = String.Compare(System.Convert.ToString(leftValue), System.Convert.ToString(rightValue),
                        false, CultureInfo.CurrentCulture);
                    break;
                case ValidationDataType.Integer:
                    // leftValue is converted to int and compared with the boxed right value.
                    // Convert produced that value as the same type, so CompareTo(object) accepts
                    // it. For example, 12 against 10 gives a positive result.
                    compareResult = (System.Convert.ToInt32(leftValue).CompareTo(rightValue));
                    break;
                case ValidationDataType.Double:
                    compareResult = (System.Convert.ToDouble(leftValue).CompareTo(rightValue));
                    break;
                case ValidationDataType.Date:
                    compareResult = (System.Convert.ToDateTime(leftValue).CompareTo(rightValue));
                    break;
                case ValidationDataType.Currency:
                    compareResult = (System.Convert.ToDecimal(leftValue).CompareTo(rightValue));
                    break;
            }

            // The sign of compareResult is mapped to the operator. Any other operator value
            // passes.
            switch (op)
            {
                case ValidationCompareOperator.Equal:
                    return (compareResult == 0);
                case ValidationCompareOperator.NotEqual:
                    return (compareResult != 0);
                case ValidationCompareOperator.GreaterThan:
                    return (compareResult > 0);
                case ValidationCompareOperator.GreaterThanEqual:
                    return (compareResult >= 0);
                case ValidationCompareOperator.LessThan:
                    return (compareResult < 0);
                case ValidationCompareOperator.LessThanEqual:
                    return (compareResult <= 0);
                default:
                    return true;
            }
        }

        /// <summary>
        /// 値を確認して、指定したデータ型に変換できるかどうかを決定します。
        /// </summary>
        /// <param name="text">変換する値が含まれている文字列</param>
        /// <param name="type">変換する先のデータ型</param>
        /// <param name="value">変換した値</param>
        /// <returns>文字列 <paramref name="text"/> を ValidationDataType で指定した値の型に変換できる場合は <b>true</b>。それ以外の場合は <b>false</b></returns>
        protected static bool Convert(string text, ValidationDataType type, ref object value)
        {
            // This overload uses the current culture.
            return Convert(text, type, false, ref value);
        }

        /// <summary>
        /// 値を確認して、指定したデータ型に変換できるかどうかを決定します。
        /// </summary>
        /// <param name="text">変換する値が含まれている文字列</param>
        /// <param name="type">変換する先のデータ型</param>
        /// <param name="cultureInvariant">文化固有の情報が、文化に依存しない（つまり、通貨記号および日付順序の設定を無視する）情報形式で渡されるかどうかを決定する値</param>
        /// <param name="value">変換した値</param>
        /// <returns>文字列 <paramref name="text"/> を ValidationDataType で指定した値の型に変換できる場合は <b>true</b>。それ以外の場合は <b>false</b></returns>
        protected static bool Convert(string text, ValidationDataType type, bool cultureInvariant, ref object value)
        {
            // value is reset first so that any failure ends with null and a false result.
            value = null;

            try
            {
                string newNumberString;
                switch (type)
                {
                    case ValidationDataType.String:
                        // A null text leaves value null, so even String conversion fails for null
                        // input.
                        value = text;
                        break;
                    case ValidationDataType.Integer:
                        // Integers always parse with the invariant culture, whatever
                        // cultureInvariant says. The default style allows surrounding whitespace
                        // and a leading sign but no group separators. So "1,000" throws
                        // FormatException and "2147483648" throws OverflowException, and the catch
                        // below turns both into false.
                        value = int.Parse(text, CultureInfo.InvariantCulture);
                        break;
                    case ValidationDataType.Double:
                        newNumberString = null;
                        if (!cultureInvariant)
                        {
                            newNumberString = NumberUtils.ToDoubleString(text, NumberFormatInfo.CurrentInfo);
                        }
                        else
                        {
                            newNumberString = NumberUtils.ToDoubleString(text, CultureInfo.InvariantCulture.NumberFormat);
                        }
                        if (newNumberString != null)
                        {
                            value = double.Parse(newNumberString, CultureInfo.InvariantCulture);
                        }
                        break;
                    case ValidationDataType.Date:
                        if (!cultureInvariant)
                        {
                            // Calendars other than GregorianCalendar are parsed with
                            // DateTime.Parse in the current culture. The Gregorian path passes the
                            // order string from DateUtils.GetDateElementOrder to
                            // DateUtils.ToDateTime.
                            if ((DateTimeFormatInfo.CurrentInfo != null) &&
                                (DateTimeFormatInfo.CurrentInfo.Calendar.GetType() != typeof(GregorianCalendar)))
                            {
                                value = DateTime.Parse(text, CultureInfo.CurrentCulture);
                            }
                            else
                            {
                                string dateFormat = DateUtils.GetDateElementOrder();
                                value = DateUtils.ToDateTime(text, dateFormat);
                            }
                        }
                        else
                        {
                            // Invariant dates are read with the fixed order string "ymd".
                            value = DateUtils.ToDateTime(text, "ymd");
                        }
                        break;
                    case ValidationDataType.Currency:
                        newNumberString = null;
                        if (!cultureInvariant)
                        {
                            // Currency text is normalized by CurrencyUtils.ToCurrencyString and
                            // then parsed as a decimal with the invariant culture. A null result
                            // leaves conversion failed.
                            newNumberString = CurrencyUtils.ToCurrencyString(text, NumberFormatInfo.CurrentInfo);
                        }
                        else
                        {
                            newNumberString = CurrencyUtils.ToCurrencyString(text, CultureInfo.InvariantCulture.NumberFormat);
                        }
                        if (newNumberString != null)
                        {
                            value = decimal.Parse(newNumberString, CultureInfo.InvariantCulture);
                        }
                        break;
                }
            }
            catch (Exception)
            {
                // Any parse exception, such as FormatException or OverflowException, becomes a
                // false result instead of propagating.
                value = null;
            }

            return (value != null);
        }

        /// <summary>
        /// The value is reparsed from invariant form and rendered in the current culture. Dates use
        /// the short date pattern and other types use Convert.ToString. An unconvertible value
        /// yields an empty string, because Convert.ToString returns String.Empty for null.
        /// </summary>
        internal string ConvertCultureInvariantToCurrentCultureFormat(string valueInString, ValidationDataType type)
        {
            object value = null;
            Convert(valueInString, type, true, ref value);
            if (value is DateTime)
            {
                return System.Convert.ToDateTime(value).ToShortDateString();
            }
            return System.Convert.ToString(value, CultureInfo.CurrentCulture);
        }
    }
}
