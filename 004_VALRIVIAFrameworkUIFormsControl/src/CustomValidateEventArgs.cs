/*
 * Event data for CustomValidator.CustomValidate. Handlers read the target's text from the
 * read-only Value and set IsValid, which starts at the constructor's value; CustomValidator passes
 * true. All handlers share one instance, so the last handler to write IsValid decides.
 */
using System;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 指定されたコントロールに対する検証イベントを管理するデータを提供します。 
    /// </summary>
    public class CustomValidateEventArgs : EventArgs
    {
        private bool _isValid;
        private string _value;

        /// <summary>
        /// データが検証イベントによって妥当と判断されたかどうかを示す値を取得または設定します。
        /// </summary>
        /// <value>データが妥当な場合は <c>true</c></value>
        public bool IsValid
        {
            get { return _isValid; }
            set { _isValid = value; }
        }

        /// <summary>
        /// 検証中のコントロールの値を取得します。
        /// </summary>
        /// <value>検証中のコントロールの値</value>
        public string Value
        {
            get { return _value; }
        }

        /// <summary>
        /// <c>CustomValidateEventArgs</c> クラスの新しいインスタンスを初期化します。
        /// </summary>
        /// <param name="value">検証中のコントロールの値</param>
        /// <param name="isValid">検証するかどうか</param>
        public CustomValidateEventArgs(string value, bool isValid)
        {
            _isValid = isValid;
            _value = value;
        }
    }
}
