/*
 * Asks the user for a unit count through a single NumericUpDown and exposes the accepted number as
 * CopyCount. Initialize copies MinCopyCount and MaxCopyCount (1 and 999 unless changed) into the
 * control's bounds, using their values at the time it runs. Typed text is clamped into those
 * bounds as it changes, and Enter presses OK. The OK click stores the control's value, and the
 * button's OK DialogResult then ends the dialog. Cancel leaves CopyCount as it was.
 */
namespace Midarel.SFC {
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using Midarel.SFC.UI;

    /// <summary>
    /// 台数ダイアログ
    /// </summary>
    public class UnitCountDialog : BaseWindow {

        private IContainer components;

        internal Button CancelActionButton;
        internal Button OKActionButton;
        internal NumericUpDown UnitCountNumericUpDown;
        internal Label InputCountLabel;

        /// <summary>
        /// 台数コピー数 取得
        /// </summary>
        [Browsable(false)]
        public int CopyCount { get; private set; }

        /// <summary>
        /// 最大台数 取得/設定
        /// </summary>
        [Browsable(false)]
        public int MaxCopyCount { get; set; } = 999;

        /// <summary>
        /// 最小台数 取得/設定
        /// </summary>
        [Browsable(false)]
        public int MinCopyCount { get; set; } = 1;

        /// <summary>
        /// Initializes a new instance of the <see cref="UnitCountDialog" /> class.
        /// </summary>
        public UnitCountDialog() {
            this.InitializeComponent();

            this.UnitCountNumericUpDown.KeyDown += this.UnitCountNumericUpDown_KeyDown;
            this.UnitCountNumericUpDown.TextChanged += this.UnitCountNumericUpDown_TextChanged;
            this.OKActionButton.Click += this.OKActionButton_Click;
        }

        /// <summary>
        /// 「台数」数値テキストボックスキー押下時
        /// </summary>
        /// <param name="sender">コントロール</param>
        /// <param name="e">イベント引数</param>
        private void UnitCountNumericUpDown_KeyDown(object sender, KeyEventArgs e) {
            try {
                // Enter focuses OK and simulates its click, which sets CopyCount and, through the
                // button's OK DialogResult, closes the dialog.
                if (e.KeyCode == Keys.Enter) {
                    this.OKActionButton.Focus();
                    this.OKActionButton.PerformClick();
                }
            } catch (Exception ex) {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// 「台数」数値テキストボックス文字入力時
        /// </summary>
        /// <param name="sender">コントロール</param>
        /// <param name="e">イベント引数</param>
        private void UnitCountNumericUpDown_TextChanged(object sender, EventArgs e) {
            try {
                int value = 0;
                // With bounds 1 to 999, typing 1200 sets the text to 999. That assignment raises
                // TextChanged again, and the second pass finds 999 in range and changes nothing.
                // Empty or non-numeric text fails the parse, and Value is reset to the minimum.
                if (int.TryParse(this.UnitCountNumericUpDown.Text, out value)) {
                    // 最大値以上の入力時は最大値を設定
                    if (value > this.UnitCountNumericUpDown.Maximum) {
                        this.UnitCountNumericUpDown.Text = this.UnitCountNumericUpDown.Maximum.ToString();
                    }

                    // 最小値以下の入力時は最小値を設定
                    if (value < this.UnitCountNumericUpDown.Minimum) {
                        this.UnitCountNumericUpDown.Text = this.UnitCountNumericUpDown.Minimum.ToString();
                    }
                } else {
                    this.UnitCountNumericUpDown.Value = this.UnitCountNumericUpDown.Minimum;
                }
            } catch (Exception ex) {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// OKボタン押下時
        /// </summary>
        /// <param name="sender">コントロール</param>
        /// <param name="e">イベント引数</param>
        private void OKActionButton_Click(object sender, EventArgs e) {
            try {
                // Value is a decimal held within Minimum and Maximum, which come from int
                // properties, so the conversion fits.
                this.CopyCount = Convert.ToInt32(this.UnitCountNumericUpDown.Value);
            } catch (Exception ex) {
                this.ShowException(ex);
            }
        }

        #region オーバーライド
        /// <summary> 
        /// 初期化
        /// </summary>
        protected override void Initialize() {
            // The base initialization runs first; the bounds are then taken from the current
            // MaxCopyCount and MinCopyCount values.
            base.Initialize();

            // 入力可能最大準数/最小入力数を設定
            this.UnitCountNumericUpDown.Maximum = this.MaxCopyCount;
            this.UnitCountNumericUpDown.Minimum = this.MinCopyCount;
        }

        /// <summary> 
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing) {
            // Only the designer container is disposed here; the child controls are disposed by
            // base.Dispose.
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        /// <summary>
        /// デザイナー サポートに必要なメソッドです。
        /// </summary>
        private void InitializeComponent() {
            this.CancelActionButton = new Button();
            this.OKActionButton = new Button();
            this.UnitCountNumericUpDown = new NumericUpDown();
            this.InputCountLabel = new Label();
            ((ISupportInitialize)this.UnitCountNumericUpDown).BeginInit();
            this.SuspendLayout();
            // 
            // CancelActionButton
            // 
            this.CancelActionButton.DialogResult = DialogResult.Cancel;
            this.CancelActionButton.Location = new Point(150, 96);
            this.CancelActionButton.Name = "CancelActionButton";
            this.CancelActionButton.Size = new Size(85, 35);
            this.CancelActionButton.TabIndex = 7;
            this.CancelActionButton.Text = "キャンセル";
            this.CancelActionButton.UseVisualStyleBackColor = true;
            // 
            // OKActionButton
            // 
            this.OKActionButton.DialogResult = DialogResult.OK;
            this.OKActionButton.Location = new Point(29, 96);
            this.OKActionButton.Name = "OKActionButton";
            this.OKActionButton.Size = new Size(85, 35);
            this.OKActionButton.TabIndex = 6;
            this.OKActionButton.Text = "OK";
            this.OKActionButton.UseVisualStyleBackColor = true;
            // 
            // UnitCountNumericUpDown
            // 
            this.UnitCountNumericUpDown.Font = new Font("メイリオ", 14.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(128)));
            this.UnitCountNumericUpDown.Location = new Point(72, 41);
            this.UnitCountNumericUpDown.Name = "UnitCountNumericUpDown";
            this.UnitCountNumericUpDown.Size = new Size(120, 36);
            this.UnitCountNumericUpDown.TabIndex = 5;
            this.UnitCountNumericUpDown.TextAlign = HorizontalAlignment.Right;
            // 
            // InputCountLabel
            // 
            this.InputCountLabel.AutoSize = true;
            this.InputCountLabel.Location = new Point(19, 16);
            this.InputCountLabel.Name = "InputCountLabel";
            this.InputCountLabel.Size = new Size(33, 12);
            this.InputCountLabel.TabIndex = 4;
            this.InputCountLabel.Text = "count";
            // 
            // UnitCountDialog
            // 
            this.AcceptButton = this.OKActionButton;
            this.AutoScaleMode = AutoScaleMode.Inherit;
            this.CancelButton = this.CancelActionButton;
            this.ClientSize = new Size(264, 143);
            this.Controls.Add(this.CancelActionButton);
            this.Controls.Add(this.OKActionButton);
            this.Controls.Add(this.UnitCountNumericUpDown);
            this.Controls.Add(this.InputCountLabel);
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UnitCountDialog";
            this.SavePosition = false;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "UnitCountDialog";
            ((ISupportInitialize)this.UnitCountNumericUpDown).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
