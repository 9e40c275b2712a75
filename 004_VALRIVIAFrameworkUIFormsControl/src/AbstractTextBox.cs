/*
 * Base for text boxes whose assigned text goes through a formatter that each subclass supplies by
 * overriding CreateFormatter, which the constructor calls once. Setting Text at run time stores
 * the formatter's string output, while Clear restores DefaultValue without formatting. When
 * HighlightText is set, focus handlers select all text on entry and on the first mouse press. A
 * text-change handler can move focus onward once the text fills MaxLength. With Compatible false,
 * the control paints its own background and text, and uses the disabled colours while Enabled is
 * false.
 */
#region Using Directives

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

using VALRIVIA.Framework.Globalization;

#endregion

namespace VALRIVIA.Framework.UI.Forms.Control
{
    #region Class - AbstractTextBox

    /// <summary>
    /// ValidationPropertyAttribute names Text as the property that
    /// BaseValidator.GetValidationProperty reads. The attribute declares no AttributeUsage, so it
    /// is inherited and every subclass is validated through its Text.
    /// </summary>
    [ToolboxBitmap(typeof(TextBox)), ValidationProperty("Text")]
    public abstract class AbstractTextBox : TextBox, IControl
    {
        #region Fields

        /// <summary>
        /// 入力可能なスペースの種類
        /// </summary>
        private AllowSpace _allowSpace;

        /// <summary>
        /// 標準コントロールと同様の動作をするかどうか
        /// </summary>
        private bool _compatible = true;

        /// <summary>
        /// 入力可能な行数を設定するときに、自動的に折り返した改行を含めるかどうか
        /// </summary>
        private bool _countWrappedLine;

        /// <summary>
        /// 初期値
        /// </summary>
        private string _defaultValue;

        /// <summary>
        /// 無効の場合の背景色
        /// </summary>
        private Color _disabledBackColor = SystemColors.Control;

        /// <summary>
        /// 無効の場合の文字色
        /// </summary>
        private Color _disabledForeColor = SystemColors.ControlText;

        /// <summary>
        /// 編集モード
        /// </summary>
        private EditMode _editMode;

        /// <summary>
        /// 自動的にフォーカスを移動するかどうか
        /// </summary>
        private bool _exitOnLastChar;

        /// <summary>
        /// 書式設定を行うインターフェイス
        /// </summary>
        private IFormatter _formatter;

        /// <summary>
        /// テキスト選択を行うかどうか
        /// </summary>
        private bool _highlightText;

        /// <summary>
        /// 文字数のカウント方法
        /// </summary>
        private LengthUnit _maxLengthUnit;

        /// <summary>
        /// 現在の編集モードが上書きに設定されているかどうか
        /// </summary>
        private bool _overWrite;

        /// <summary>
        /// テキスト選択を行うかったら、WM_MOUSEDOWNを来たんかども
        /// </summary>
        private bool _onMouseDown;

        #endregion

        #region Propertyis

        /// <summary>
        /// The default true keeps native TextBox painting. False turns on UserPaint, so the OnPaint
        /// and OnPaintBackground overrides below draw everything. The setter calls Refresh so the
        /// switch shows at once instead of waiting for the next invalidation.
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("標準コントロールと同様の動作をするかどうかを示す値を取得または設定します。"),
        DefaultValue(true)
        ]
        public bool Compatible
        {
            get { return _compatible; }
            set
            {
                _compatible = value;
                if (_compatible)
                {
                    SetStyle(ControlStyles.UserPaint, false);
                }
                else
                {
                    SetStyle(ControlStyles.UserPaint, true);
                }
                Refresh();
            }
        }

        [
        Category("フレームワーク拡張"),
        Description("入力可能なスペースの種類を取得または設定します。"),
        DefaultValue(typeof(AllowSpace), "None")
        ]
        public AllowSpace AllowSpace
        {
            get { return _allowSpace; }
            set { _allowSpace = value; }
        }

        [
        Category("フレームワーク拡張"),
        Description("入力可能な行数を設定するときに、自動的に折り返した改行を含めるかどうかを示す値を取得または設定します。 "),
        DefaultValue(false)
        ]
        public bool CountWrappedLine
        {
            get { return _countWrappedLine; }
            set { _countWrappedLine = value; }
        }

        /// <summary>
        /// Clear writes this value straight into base.Text and skips the formatter. It is null by
        /// default, so Clear then leaves the box empty.
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("コントロールの初期値を取得または設定します。"),
        DefaultValue(null)
        ]
        public virtual string DefaultValue
        {
            get { return _defaultValue; }
            set { _defaultValue = value; }
        }

        /// <summary>
        /// Only the Compatible false painting branches read DisabledBackColor and
        /// DisabledForeColor. With native painting these colours have no effect.
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("コントロールが無効の場合の背景色を取得または設定します。"),
        DefaultValue(typeof(Color), "Control"),
        ]
        public virtual Color DisabledBackColor
        {
            get { return _disabledBackColor; }
            set { _disabledBackColor = value; }
        }

        [
        Category("フレームワーク拡張"),
        Description("コントロールが無効の場合の文字色を取得または設定します。"),
        DefaultValue(typeof(Color), "ControlText"),
        ]
        public virtual Color DisabledForeColor
        {
            get { return _disabledForeColor; }
            set { _disabledForeColor = value; }
        }

        [
        Category("フレームワーク拡張"),
        Description("コントロールの編集モードを取得または設定します。"),
        DefaultValue(typeof(EditMode), "Insert")
        ]
        public EditMode EditMode
        {
            get { return _editMode; }
            set { _editMode = value; }
        }

        /// <summary>
        /// OnTextChanged acts on this flag. It only moves focus while the box is focused and the
        /// text length equals a positive MaxLength.
        /// </summary>
        [
        Category("フレームワーク拡張"),
        Description("コントロールに設定された最大文字数分の入力が終了したときに、自動的に次のコントロールへフォーカスを移動するかどうかを取得または設定します。"),
        DefaultValue(false)
        ]
        public bool ExitOnLastChar
        {
            get { return _exitOnLastChar; }
            set { _exitOnLastChar = value; }
        }

        /// <summary>
        /// The constructor fills this through CreateFormatter, and subclasses may replace it, as
        /// BasicTextBox does. Outside design mode the Text setter needs it to be non-null.
        /// </summary>
        protected IFormatter Formatter
        {
            get { return _formatter; }
            set { _formatter = value; }
        }

        [
        Category("フレームワーク拡張"),
        Description("コントロールの文字数のカウント方法を取得または設定します。"),
        DefaultValue(typeof(LengthUnit), "Char")
        ]
        public LengthUnit MaxLengthUnit
        {
            get { return _maxLengthUnit; }
            set { _maxLengthUnit = value; }
        }

        [
        Category("フレームワーク拡張"),
        Description("コントロールがフォーカスを受け取ったときに、テキストを選択するかどうかを取得または設定します。"),
        DefaultValue(false)
        ]
        public bool HighlightText
        {
            get { return _highlightText; }
            set { _highlightText = value; }
        }

        [
        Category("フレームワーク拡張"),
        Description("現在の編集モードが上書きに設定されているかどうかを取得します。"),
        DefaultValue(false)
        ]
        public bool OverWrite
        {
            get { return _overWrite; }
        }

        /// <summary>
        /// <see cref="Formatter"/>に設定されているフォーマッタを使用して<see cref="Text"/>を設定します。
        /// </summary>
        public override string Text
        {
            get { return base.Text; }
            set
            {
                // In the designer the raw value is stored, so design-time text never passes
                // through the formatter.
                if (this.DesignMode)
                {
                    base.Text = value;
                    return;
                }
                // The result of Format is cast with as, so a formatter that returns a non-string
                // object sets the text to null, which the TextBox shows as empty. A null formatter
                // throws NullReferenceException here.
                base.Text = _formatter.Format(value) as string;
            }
        }

        #endregion

        #region Constructer

        public AbstractTextBox()
        {
            // CreateFormatter runs from this base constructor, before any derived constructor
            // body. An override can therefore only rely on state that field initializers have
            // already set.
            _formatter = this.CreateFormatter();
        }

        #endregion

        #region Methods

        /// <summary>
        /// <see cref="AbstractTextBox"/>に使用するフォーマッタを作成して返します。
        /// </summary>
        /// <returns><see cref="AbstractTextBox"/>に使用するフォーマッタ</returns>
        protected abstract IFormatter CreateFormatter();

        #endregion

        #region Overrides

        protected override void OnEnter(EventArgs e)
        {
            base.OnEnter(e);

            // This selects all text on keyboard or programmatic entry. Mouse entry is handled
            // again in OnMouseDown.
            if (HighlightText)
            {
                SelectAll();
            }
        }

        protected override void OnLostFocus(EventArgs e)
        {
            base.OnLostFocus(e);
            // Clearing the flag lets the first mouse press after focus returns select all text
            // again.
            _onMouseDown = false;
        }

        protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
        {
            base.OnMouseDown(e);
            // Only the first press after gaining focus selects everything. The flag stays set
            // until focus is lost, so later presses leave the caret where the user clicks.
            if (HighlightText && !_onMouseDown)
            {
                SelectAll();
                _onMouseDown = true;
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (_compatible)
            {
                base.OnPaint(e);
            }
            else
            {
                // TextAlign is mapped to TextRenderer flags. Left adds nothing because Default
                // already draws left-aligned.
                TextFormatFlags flags = TextFormatFlags.Default;
                switch (this.TextAlign)
                {
                    case HorizontalAlignment.Center:
                        flags |= TextFormatFlags.HorizontalCenter;
                        break;
                    case HorizontalAlignment.Left:
                        flags |= TextFormatFlags.Default;
                        break;
                    case HorizontalAlignment.Right:
                        flags |= TextFormatFlags.Right;
                        break;
                }
                // Disabled text uses DisabledForeColor instead of ForeColor. The text is drawn in
                // a rectangle that starts at (-1, 1) and is one pixel narrower than the control.
                Color color = (Enabled) ? ForeColor : this.DisabledForeColor;
                TextRenderer.DrawText(e.Graphics, Text, this.Font,
                    new Rectangle(-1, 1, this.Width - 1, this.Height),
                    color, flags);
            }
        }

        protected override void OnPaintBackground(PaintEventArgs pevent)
        {
            if (_compatible)
            {
                base.OnPaintBackground(pevent);
            }
            else
            {
                // The background is filled with BackColor, or with DisabledBackColor while Enabled
                // is false, from (0, 0) at Width - 1 by Height - 1.
                Color color = Enabled ? this.BackColor : this.DisabledBackColor;
                pevent.Graphics.FillRectangle(new SolidBrush(color), 0, 0, this.Width - 1, this.Height - 1);
            }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);

            // Example: with MaxLength 4, the fourth typed character makes Text.Length 4 and focus
            // moves on. The Focused test stops programmatic changes to an unfocused box from
            // moving focus. MaxLength > 0 rules out zero. Length counts characters whatever
            // MaxLengthUnit says.
            if (ExitOnLastChar && Focused &&
                Text != null && Text.Length > 0 && MaxLength > 0 &&
                Text.Length == MaxLength)
            {
                Form form = this.FindForm();
                if (form != null)
                {
                    // SelectNextControl moves forward from the form's active control, stops only
                    // on tab stops, enters nested containers, and wraps from the last control to
                    // the first.
                    form.SelectNextControl(form.ActiveControl, true, true, true, true);
                }
            }
        }

        # endregion

        #region IControl メンバ

        public void Clear()
        {
            // Writing base.Text directly makes DefaultValue bypass the formatter, unlike the Text
            // setter.
            base.Text = _defaultValue;
        }

        #endregion
    }

    #endregion
}
