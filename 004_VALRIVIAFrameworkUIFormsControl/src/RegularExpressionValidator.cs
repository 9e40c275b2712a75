/*
 * Validator that requires the target's whole text to match ValidationExpression. Blank text
 * passes, and an invalid pattern is treated as passing.
 */
using System.Text.RegularExpressions;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 指定された 1 つのコントロールで、別のコントロールに表示されている値の正規表現と一致するエントリがあるかどうか検証するために使用するコントロールを定義します。 
    /// </summary>
    public class RegularExpressionValidator : BaseValidator
    {
        private string _validationExpression;

        /// <summary>
        /// 指定された値と比較する正規表現を取得または設定します。 
        /// </summary>
        /// <value>指定された値と比較する正規表現</value>
        public string ValidationExpression
        {
            get { return _validationExpression; }
            set { _validationExpression = value; }
        }

        /// <summary>
        /// <c>RegularExpressionValidator</c> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public RegularExpressionValidator()
        {
            _validationExpression = string.Empty;
        }

        /// <summary>
        /// 指定された 1 つのコントロールで、別のコントロールに表示されている値の正規表現と一致するエントリがあるかどうか検証するために使用するコントロールを定義します。 
        /// </summary>
        /// <returns>正しいとみなされた場合は <c>true</c>、それ以外の場合は <c>false</c></returns>
        protected override bool EvaluateIsValid()
        {
            string controlValue = GetControlValidationValue(ControlToValidate);
            // Blank text and a missing control both pass.
            if (controlValue == null || controlValue.Trim().Length == 0)
            {
                return true;
            }
            try
            {
                Match match = Regex.Match(controlValue, ValidationExpression);
                // The leftmost match must start at 0 and cover the whole text. For pattern \d+,
                // the text "123a" matches only "123", so it fails. The default empty pattern
                // matches zero characters and therefore fails any non-blank text.
                return (match.Success && match.Index == 0 && match.Length == controlValue.Length);
            }
            catch (System.Exception)
            {
                // if the regex is bad we treat it as valid 
                return true;
            }
        }
    }
}
