/*
 * Validator that leaves the decision to handlers of its CustomValidate event. EvaluateIsValid
 * fetches the target's text and lets blank text pass unless ValidateEmptyText is set. Otherwise it
 * raises the event through OnCustomValidate, and the result becomes IsValid.
 */
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// ユーザー定義の検証を行うために使用するコントロールを定義します。
    /// </summary>
    public class CustomValidator : BaseValidator
    {
        private bool _validateEmptyText;
        /// <summary>
        /// This is the backing delegate for the custom event accessors. It is null while no handler
        /// is attached.
        /// </summary>
        private CustomValidateEventHandler _onCustomValidate;

        /// <summary>
        /// 入力が <c>null</c> または空の単ページへの検証を実行できるかどうかを示す値を表します。
        /// </summary>
        /// <value>検証を実行する場合は <c>true</c>、それ以外の場合は <c>false</c></value>
        public bool ValidateEmptyText
        {
            get { return _validateEmptyText; }
            set { _validateEmptyText = value; }
        }

        /// <summary>
        /// 検証を行うコントロールが<see cref="VALRIVIA.Framework.UI.Forms.Control.BaseValidator.ControlToValidate"/> プロパティによって指定されたときに発生します。
        /// </summary>
        public event CustomValidateEventHandler CustomValidate
        {
            add { _onCustomValidate += value; }
            remove { _onCustomValidate -= value; }
        }

        /// <summary>
        /// <c>CustomValidator</c> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public CustomValidator()
        {
            _validateEmptyText = false;
        }

        /// <summary>
        /// <see cref="CustomValidator"/> で検証を実行します。
        /// </summary>
        /// <param name="value">検証するコントロールの値</param>
        /// <returns>正しい場合は <c>true</c>、正しくない場合は <c>false</c></returns>
        protected virtual bool OnCustomValidate(string value)
        {
            CustomValidateEventArgs e = new CustomValidateEventArgs(value, true);
            // With no handler attached, the value passes. e starts valid, so a handler only needs
            // to set IsValid to false. Several handlers share e, and the last assignment wins.
            if (_onCustomValidate != null)
            {
                _onCustomValidate(this, e);
                return e.IsValid;
            }
            return true;
        }

        /// <summary>
        /// 検証を行うコントロールの値が妥当かどうかを判断します。
        /// </summary>
        /// <returns>正しい場合は <c>true</c>、正しくない場合は <c>false</c></returns>
        protected override bool EvaluateIsValid()
        {
            string value = string.Empty;
            string controlToValidate = ControlToValidate;
            // With an empty ControlToValidate the handler receives an empty string. Validate
            // itself rejects that configuration before this point.
            if (controlToValidate.Length > 0)
            {
                value = GetControlValidationValue(controlToValidate);
                // A missing control or whitespace-only text counts as blank. With
                // ValidateEmptyText set, blank input still reaches the handler, possibly as null.
                if (value == null || value.Trim().Length == 0)
                {
                    if (!ValidateEmptyText)
                    {
                        return true;
                    }
                }
            }
            return OnCustomValidate(value);
        }
    }
}
