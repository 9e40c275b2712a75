/*
 * Validator that passes when the target's value lies between MinimumValue and MaximumValue
 * inclusive, compared through BaseCompareValidator.Compare under Type. Blank input passes. Date
 * text outside the standard format is converted by DateUtils first. The bounds may be given in
 * invariant form by setting CultureInvariantValues.
 */
using System;

using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 指定された1つのコントロールで値が2つの値の範囲にあるかどうかを検証するために使用する検証コントロールを定義します。 
    /// </summary>
    /// <exception cref="ApplicationException"/>
    public class RangeValidator : BaseCompareValidator
    {
        private string _maximumValue;
        private string _minimumValue;

        /// <summary>
        /// 検証に許可する値の範囲の最大値を取得または設定します。
        /// </summary>
        /// <value>検証に許可する値の範囲の最大値</value>
        public string MaximumValue
        {
            get { return _maximumValue; }
            set { _maximumValue = value; }
        }

        /// <summary>
        /// 検証に許可する値の範囲の最低値を取得または設定します。
        /// </summary>
        /// <value>検証に許可する値の範囲の最低値</value>
        public string MinimumValue
        {
            get { return _minimumValue; }
            set { _minimumValue = value; }
        }

        /// <summary>
        /// <c>RangeValidator</c> クラスの新しいインスタンスを初期化します。 
        /// </summary>
        public RangeValidator()
        {
            _maximumValue = string.Empty;
            _minimumValue = string.Empty;
        }

        /// <summary>
        /// 指定された1つのコントロールで値が2つの値の範囲にあるかどうかを検証するために使用する検証コントロールを定義します。 
        /// </summary>
        /// <returns>検証に成功した場合は <c>true</c>、それ以外の場合は <c>false</c></returns>
        /// <exception cref="System.Exception"/>
        protected override bool EvaluateIsValid()
        {
            string value = GetControlValidationValue(ControlToValidate);
            // Blank input passes, so presence must be checked by another validator.
            if (value.Trim().Length == 0)
            {
                return true;
            }

            if (Type == ValidationDataType.Date && !DateUtils.IsInStandardDateFormat(value))
            {
                value = DateUtils.ToShortDateString(value);
            }

            // Example: Type Integer, MinimumValue "1", MaximumValue "10". Input "11" gives
            // 11.CompareTo(10) = 1, so isLTEMax is false. Input "abc" fails both checks. An empty
            // bound cannot convert, so it does not restrict that side.
            bool isGTEMin = Compare(value, false, MinimumValue, CultureInvariantValues, ValidationCompareOperator.GreaterThanEqual, Type);
            bool isLTEMax = Compare(value, false, MaximumValue, CultureInvariantValues, ValidationCompareOperator.LessThanEqual, Type);
            return (isGTEMin && isLTEMax);
        }
    }
}
