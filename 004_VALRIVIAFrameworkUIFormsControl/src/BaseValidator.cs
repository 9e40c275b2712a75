/*
 * Base control for validators that check another control on the same parent, found by name through
 * FormsUtils.FindControl. The target must carry a ValidationPropertyAttribute naming the property
 * whose value, as a string, subclasses test in EvaluateIsValid. Validate checks the configuration,
 * runs EvaluateIsValid, stores the outcome in IsValid and can focus the failing control. Each
 * validator adds itself to the Validators list of its top-level AbstractForm when it is created,
 * and moves between lists as its parent changes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    /// <summary>
    /// 他のコントロールの検証を行うすべてのコントロールの実装を提供します。
    /// </summary>
    public abstract class BaseValidator : System.Windows.Forms.Control, IValidator
    {
        private string _controlToValidate;
        private string _errorMessage;
        private bool _isValid;
        /// <summary>
        /// _propertiesChecked and _propertiesValid cache the ControlPropertiesValid result that
        /// PropertiesValid returns. Validate clears _propertiesChecked on each run.
        /// </summary>
        private bool _propertiesChecked;
        private bool _propertiesValid;
        private bool _setFocusOnError;
        private string _validationGroup;
        /// <summary>
        /// This field records which form's list holds the validator, so OnParentChanged can remove
        /// it even after TopLevelControl has changed.
        /// </summary>
        private AbstractForm _registeredForm;

        /// <summary>
        /// 検証を行うコントロールの名前を取得または設定します。
        /// </summary>
        /// <value>検証を行うコントロールの名前</value>
        public string ControlToValidate
        {
            get { return _controlToValidate; }
            set { _controlToValidate = value; }
        }

        /// <summary>
        /// 検証エラーが断定されたときに検証コントロールが表示するテキストを取得または設定します。 
        /// </summary>
        /// <value>検証コントロールが表示するテキスト</value>
        public string ErrorMessage
        {
            get { return _errorMessage; }
            set { _errorMessage = value; }
        }

        /// <summary>
        /// 指定されたコントロールにあるデータが妥当であるかどうかを示す値を取得または設定します。 
        /// </summary>
        /// <value><c>true</c> データが妥当である場合。それ以外の場合は <c>false</c>。</value>
        public bool IsValid
        {
            get { return _isValid; }
            set { _isValid = value; }
        }

        /// <summary>
        /// オブジェクトのプロパティが妥当であるかどうかを示す値を取得します。
        /// </summary>
        /// <value><c>true</c> プロパティが妥当である場合。それ以外の場合は <c>false</c>。</value>
        protected bool PropertiesValid
        {
            get
            {
                // ControlPropertiesValid runs at most once until _propertiesChecked is cleared.
                // That method throws instead of returning false, so a bad configuration surfaces
                // as an ApplicationException from this getter.
                if (!_propertiesChecked)
                {
                    _propertiesValid = ControlPropertiesValid();
                    _propertiesChecked = true;
                }
                return _propertiesValid;
            }
        }

        /// <summary>
        /// 検証に失敗したときに、検証を行うコントロールにフォーカスを設定するかどうかを示す値を取得または設定します。 
        /// </summary>
        /// <value>フォーカスを設定するかどうかを示す値</value>
        public bool SetFocusOnError
        {
            get { return _setFocusOnError; }
            set { _setFocusOnError = value; }
        }

        /// <summary>
        /// この検証が実施されているコントロールのグループの名前を取得または設定します。 
        /// </summary>
        /// <value>この検証が実施されているコントロールのグループの名前</value>
        public virtual string ValidationGroup
        {
            get { return _validationGroup; }
            set { _validationGroup = value; }
        }

        /// <summary>
        /// <c>BaseValidator</c> クラスの新しいインスタンスを初期化します。
        /// </summary>
        public BaseValidator()
        {
            // The validator starts valid and with empty names. An empty ControlToValidate is
            // rejected when Validate runs.
            _controlToValidate = string.Empty;
            _errorMessage = string.Empty;
            _validationGroup = string.Empty;
            _isValid = true;
            _propertiesChecked = false;
            _propertiesValid = true;
        }
        
        /// <summary>
        /// 名前付きのコントロールが存在するかどうか、また、指定したコントロールが検証に使用できるかどうかを判断します。
        /// </summary>
        /// <param name="name">関連付けられているコントロールの名前</param>
        /// <param name="propertyName">関連付けられているコントロールのプロパティ</param>
        protected void CheckControlValidationProperty(String name, String propertyName)
        {
            // The search starts from Parent, so the target must be reachable by name from the
            // validator's parent. ApplicationException is thrown when no control has that name, or
            // when the control found has no usable validation property.
            System.Windows.Forms.Control form = FormsUtils.FindControl(Parent, name);
            if (form == null)
            {
                throw new ApplicationException("指定したコントロールが見つかりません。");
            }

            if (GetValidationProperty(form) == null)
            {
                throw new ApplicationException("指定したコントロールには、関連付けられている ValidationPropertyAttribute 属性がないため、検証コントロールで検証できません。");
            }
        }
        
        /// <summary>
        /// 指定されたコントロールが存在するかどうか、また、指定したコントロールが検証に使用できるかどうかを判断します。
        /// </summary>
        /// <returns><c>true</c> コントロールが存在する場合。それ以外の場合は <c>false</c>。</returns>
        protected virtual bool ControlPropertiesValid()
        {
            string controlToValidate = ControlToValidate;
            // An empty name throws instead of returning false. Every call through PropertiesValid
            // therefore either returns true or throws.
            if (controlToValidate.Length == 0)
            {
                throw new ApplicationException("BaseValidator.ControlToValidate プロパティで値が指定されていません。");
            }

            CheckControlValidationProperty(controlToValidate, "ControlToValidate");
            return true;
        }

        /// <summary>
        /// 検証を行うコントロールの値が妥当かどうかを判断します。 
        /// </summary>
        /// <returns><c>true</c> 値が妥当である場合。それ以外の場合は <c>false</c>。</returns>
        protected abstract bool EvaluateIsValid();

        /// <summary>
        /// コントロールの作成時に、最上位のフォームの検証コントロールの一覧に自身を追加します。
        /// </summary>
        protected override void OnCreateControl()
        {
            base.OnCreateControl();

            // Only an AbstractForm at the top level is registered. On any other form the validator
            // joins no list, although Validate still works when called directly.
            AbstractForm form = TopLevelControl as AbstractForm;
            if (form != null)
            {
                form.Validators.Add(this);
                _registeredForm = form;
            }
        }

        /// <summary>
        /// 親が変更されたときに、以前のフォームの一覧から自身を削除し、新しい最上位のフォームに登録し直します。
        /// </summary>
        /// <param name="e">イベント データを格納している<c>EventArgs</c></param>
        protected override void OnParentChanged(EventArgs e)
        {
            // Removing the validator from the old list first keeps it out of two forms' lists
            // after a move.
            if (_registeredForm != null)
            {
                _registeredForm.Validators.Remove(this);
                _registeredForm = null;
            }
            AbstractForm form = TopLevelControl as AbstractForm;
            // Before the control is created, OnCreateControl does the registration. Re-adding here
            // only when Created avoids a duplicate entry.
            if (Created && form != null)
            {
                form.Validators.Add(this);
                _registeredForm = form;
            }
            base.OnParentChanged(e);
        }

        /// <summary>
        /// 最上位のフォームの検証コントロールの一覧から自身を削除します。
        /// </summary>
        /// <param name="e">イベント データを格納している<c>ControlEventArgs</c></param>
        protected override void OnControlRemoved(ControlEventArgs e)
        {
            // This runs when a child control is removed from this validator. It removes the
            // validator itself from the current top-level AbstractForm list.
            AbstractForm form = TopLevelControl as AbstractForm;
            if (form != null)
            {
                form.Validators.Remove(this);
            }
            base.OnControlRemoved(e);
        }

        /// <summary>
        /// 検証用に割り当てられているコントロールの値を取得します。
        /// </summary>
        /// <param name="name">検証するコントロールの名前</param>
        /// <returns>コントロールが入力として存在する場合は、ユーザーがコントロールに入力した値を含む文字列。それ以外の場合は <c>null</c></returns>
        protected string GetControlValidationValue(string name)
        {
            // This returns null when the control is missing or has no validation property, and an
            // empty string when the property value is null. For example, a subclass of
            // AbstractTextBox yields its Text.
            System.Windows.Forms.Control control = FormsUtils.FindControl(Parent, name);
            if (control == null)
            {
                return null;
            }
            PropertyDescriptor validateProp = GetValidationProperty(control);
            if (validateProp == null)
            {
                return null;
            }
            object value = validateProp.GetValue(control);
            if (value != null)
            {
                return value.ToString();
            }
            return string.Empty;
        }

        /// <summary>
        /// コントロールに割り当てられた検証コントロールを指すプロパティを決定します。 
        /// </summary>
        /// <param name="component">検証するコンポーネント</param>
        /// <returns>検証に使用するプロパティ。割り当てられていない場合は <c>null</c></returns>
        public static PropertyDescriptor GetValidationProperty(Object component)
        {
            // TypeDescriptor includes inherited attributes, so subclasses of a marked class also
            // qualify. A named property that does not exist yields null from the collection
            // indexer.
            ValidationPropertyAttribute attr = (ValidationPropertyAttribute)TypeDescriptor.GetAttributes(component)[typeof(ValidationPropertyAttribute)];
            if (attr != null && attr.Name != null)
            {
                return TypeDescriptor.GetProperties(component)[attr.Name];
            }
            return null;
        }

        /// <summary>
        /// 検証を実行し、結果を <see cref="IsValid"/> に設定します。 
        /// </summary>
        public void Validate()
        {
            // A hidden or disabled validator always reports valid.
            IsValid = true;
            if (Visible && Enabled)
            {
                // Clearing the cache re-runs the configuration check on every call, so a target
                // renamed or removed since the last run is detected.
                _propertiesChecked = false;
                if (PropertiesValid)
                {
                    IsValid = EvaluateIsValid();
                    System.Windows.Forms.Control control = FormsUtils.FindControl(Parent, ControlToValidate);
                    // On failure, focus goes to the target control only when SetFocusOnError is
                    // set and the control is found again by name.
                    if (!IsValid && control != null && SetFocusOnError)
                    {
                        control.Focus();
                    }
                }
            }
        }
    }
}
