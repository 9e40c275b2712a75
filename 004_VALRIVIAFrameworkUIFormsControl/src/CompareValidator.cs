/*
 * Validator that compares the target control's value with another control's value or with a
 * constant, using Operator and Type through BaseCompareValidator.Compare. A non-empty
 * ControlToCompare takes precedence over ValueToCompare. Blank input passes. Date text not in the
 * standard format is converted by DateUtils before the comparison.
 */
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// コントロールの値を、固定値またはその他のコントロールの値を指す別の値と比較するために使用するコントロールを定義します。
    /// </summary>
    public class CompareValidator : BaseCompareValidator
    {
        private string _controlToCompare;
        private ValidationCompareOperator _operator;
        private string _valueToCompare;

        /// <summary>
        /// 比較に使用するコントロールの入力値を取得または設定します。 
        /// </summary>
        /// <value>比較に使用するコントロールの入力値</value>
        public string ControlToCompare
        {
            get { return _controlToCompare; }
            set { _controlToCompare = value; }
        }

        /// <summary>
        /// 入力コントロールの値および値が比較に使用される値と比較される方法を指定する比較演算子を取得または設定します。
        /// </summary>
        /// <value>比較演算子</value>
        public ValidationCompareOperator Operator
        {
            get { return _operator; }
            set { _operator = value; }
        }

        /// <summary>
        /// 比較が行われたときに、<see cref="ControlToValidate"/> プロパティで指定されているコントロールの値と比較する定数値を取得または設定します。 
        /// </summary>
        /// <value>比較で使用する定数値</value>
        public string ValueToCompare
        {
            get { return _valueToCompare; }
            set { _valueToCompare = value; }
        }

        /// <summary>
        /// <c>CompareValidator</c> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public CompareValidator()
        {
            _controlToCompare = string.Empty;
            _operator = ValidationCompareOperator.Equal;
            _valueToCompare = string.Empty;
        }

        /// <summary>
        /// コントロールの値を、もう 1 つのコントロールの値または値と比較することによって、ユーザーの入力を検証するコントロールを定義します。
        /// </summary>
        /// <returns>比較に成功した場合は <c>true</c>。それ以外の場合は <c>false</c></returns>
        /// <exception cref="System.Exception"/>
        protected override bool EvaluateIsValid()
        {
            string controlValue = GetControlValidationValue(ControlToValidate);
            // Blank or whitespace input passes, so pair this with RequiredFieldValidator when
            // input must be present. Validate has already confirmed that the target exists, so
            // controlValue is not null on that path.
            if (controlValue.Trim().Length == 0)
            {
                return true;
            }

            bool isDate = Type == ValidationDataType.Date;

            if (isDate && !DateUtils.IsInStandardDateFormat(controlValue))
            {
                controlValue = DateUtils.ToShortDateString(controlValue);
            }

            string valueToCompare = null;
            bool cultureInvariant = false;
            // The other control's value is always read in the current culture.
            if (ControlToCompare.Length > 0)
            {
                valueToCompare = GetControlValidationValue(ControlToCompare);
                if (isDate && !DateUtils.IsInStandardDateFormat(valueToCompare))
                {
                    valueToCompare = DateUtils.ToShortDateString(valueToCompare);
                }
            }
            else
            {
                valueToCompare = ValueToCompare;
                // Only a constant can be given in invariant form, as chosen by
                // CultureInvariantValues.
                cultureInvariant = CultureInvariantValues;
            }

            // Example: Type Integer, Operator GreaterThan, ValueToCompare "10". Input "12" gives
            // 12.CompareTo(10) = 1 and passes. Input "abc" fails to convert and fails. A
            // ValueToCompare of "x" would let any integer pass, because an unconvertible right
            // side passes.
            bool isValid = Compare(controlValue, false, valueToCompare, cultureInvariant, Operator, Type);
            return isValid;
        }
    }
}
