/*
 * Validator that fails when the target's text, after trimming, equals the trimmed InitialValue.
 */
namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 入力制御は、空でないかどうか（ユーザーによっては初期設定のままのデータが入力されていなかったかどうか）を判断することで、 ユーザーがデータを入力したかどうかを検証するために使用する検証コントロールを定義します。 
    /// </summary>
    public class RequiredFieldValidator : BaseValidator
    {
        private string _initialValue;

        /// <summary>
        /// 検証を行うコントロールの初期値を取得または設定します。 
        /// </summary>
        /// <value>検証を行うコントロールの初期値</value>
        public string InitialValue
        {
            get { return _initialValue; }
            set { _initialValue = value; }
        }

        /// <summary>
        /// <c>RequiredFieldValidator</c> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public RequiredFieldValidator()
        {
            _initialValue = string.Empty;
        }

        /// <summary>
        /// 検証を行うコントロールの値が初期値から変更されているかどうかを判断します。
        /// </summary>
        /// <returns>変更されている場合は <c>true</c>、それ以外の場合は <c>false</c></returns>
        protected override bool EvaluateIsValid()
        {
            string value = GetControlValidationValue(ControlToValidate);
            // Example: with InitialValue "", the text "   " trims to "" and fails, while " a "
            // passes. The comparison is ordinal and case-sensitive. A null value, meaning no
            // matching control, passes.
            return (value == null || !value.Trim().Equals(InitialValue.Trim()));
        }
    }
}
