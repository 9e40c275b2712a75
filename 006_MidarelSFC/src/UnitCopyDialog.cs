/*
 * Modal dialog that asks how many units to copy and returns the number in CopyUnitCount when the
 * user confirms. The caller sets NowUnitCount, and optionally MaxUnitCount, before showing it.
 * Initialize, run from the base OnLoad, then caps the up-down at the remaining room. Typed values
 * above that cap are clamped as they are entered, and Enter in the field acts like the OK button.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Common;

namespace Midarel.SFC
{
    /// <summary>
    /// ユニットコピーダイアログ
    /// </summary>
    public class UnitCopyDialog :
        BaseWindow
    {
        #region プロパティ
        /// <summary>
        /// 編集対象の現在のユニット数
        /// </summary>
        public int NowUnitCount { get; set; }

        /// <summary>
        /// コピー選択データのセット件数
        /// </summary>
        public int CopyUnitCount { get; private set; }

        /// <summary>
        /// ユニットの上限数
        /// </summary>
        public int MaxUnitCount { get; set; } = 64;

        #endregion
        #region コンストラクタ
        /// <summary>
        /// デフォルトのコンストラクタです。
        /// </summary>
        public UnitCopyDialog()
        {
            this.InitializeComponent();
        }
        #endregion
        #region コントロールイベント
        /// <summary>
        /// モデル数変更テキスト KeyDown
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void nudUnitCount_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter in the field confirms the dialog, the same as clicking OK.
            if(e.KeyCode == Keys.Return)
            {
                // Moving focus off the up-down first lets it commit the typed text to Value before
                // OK reads it.
                this.btnOK.Focus();
                this.btnOK.PerformClick();
            }
        }

        /// <summary>
        /// モデル数変更テキスト TextChanged
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void nudUnitCount_TextChanged(object sender, EventArgs e)
        {
            int nudValue;
            // Only numeric text above the cap is corrected. With a maximum of 4, typing "9" is
            // replaced by "4". Empty or non-numeric text is left alone.
            if(int.TryParse(this.nudUnitCount.Text, out nudValue) && nudValue > this.nudUnitCount.Maximum)
            {
                this.nudUnitCount.Text = this.nudUnitCount.Maximum.ToString();
            }
        }

        /// <summary>
        /// OKボタン Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnOK_Click(object sender, EventArgs e)
        {
            try
            {
                // CopyUnitCount is set only here, so it stays 0 if the dialog is cancelled.
                this.CopyUnitCount = Convert.ToInt32( this.nudUnitCount.Value );

                // Setting DialogResult closes a dialog shown with ShowDialog and returns OK to the
                // caller.
                this.DialogResult = DialogResult.OK;
            }
            catch(Exception ex)
            {
                this.ShowException( ex );
            }
        }

        /// <summary>
        /// キャンセルボタン Click
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void btnCancel_Click(object sender, EventArgs e)
        {
            // The button's DialogResult is Cancel, so ShowDialog returns Cancel.
            this.Close();
        }
        #endregion
        #region メソッド
        /// <summary>
        /// 初期化
        /// </summary>
        protected override void Initialize()
        {
            base.Initialize();

            // Remaining capacity, for example 64 - 60 = 4. NowUnitCount must be set before the
            // form loads, or the cap is the full MaxUnitCount.
            this.nudUnitCount.Maximum = this.MaxUnitCount - this.NowUnitCount;
        }
        #endregion

        #region 後処理
        /// <summary>
        /// リソースを破棄する
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if(disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        #region Windows フォーム デザイナで生成されたコード       
        private System.ComponentModel.IContainer components;

        internal BasicLabel lblCopyCount;
        /// <summary>
        /// The up-down whose Maximum Initialize sets and whose Value OK reads.
        /// </summary>
        internal BasicNumericUpDown nudUnitCount;
        internal BasicButton btnCancel;
        internal BasicButton btnOK;



        #region Windows フォーム デザイナで生成されたコード

        // NOTE: 以下のプロシージャは Windows フォーム デザイナで必要です。
        // Windows フォーム デザイナを使って変更できます。
        // コード エディタを使って変更しないでください。
        private void InitializeComponent()
        {
            var customFormatter1 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            var customFormatter2 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            this.lblCopyCount = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.nudUnitCount = new VALRIVIA.Framework.UI.Forms.Control.BasicNumericUpDown();
            this.btnCancel = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            this.btnOK = new VALRIVIA.Framework.UI.Forms.Control.BasicButton();
            ((System.ComponentModel.ISupportInitialize)(this.nudUnitCount)).BeginInit();
            this.SuspendLayout();
            // 
            // lblCopyCount
            // 
            this.lblCopyCount.AutoSize = true;
            customFormatter1.FormatPattern = "";
            this.lblCopyCount.CustomFormatter = customFormatter1;
            this.lblCopyCount.Location = new System.Drawing.Point(12, 9);
            this.lblCopyCount.Name = "lblCopyCount";
            this.lblCopyCount.Size = new System.Drawing.Size(56, 12);
            this.lblCopyCount.TabIndex = 1;
            this.lblCopyCount.Text = "コピー行数";
            this.lblCopyCount.Value = "コピー行数";
            // 
            // nudUnitCount
            // 
            customFormatter2.FormatPattern = "";
            this.nudUnitCount.CustomFormatter = customFormatter2;
            this.nudUnitCount.Font = new System.Drawing.Font("MS UI Gothic", 14.25F);
            this.nudUnitCount.Location = new System.Drawing.Point(88, 35);
            this.nudUnitCount.Name = "nudUnitCount";
            this.nudUnitCount.PageIncrement = new decimal(new int[] {
            1,
            0,
            0,
            0});
            this.nudUnitCount.PossiblePattern = "[0-9]";
            this.nudUnitCount.Size = new System.Drawing.Size(134, 26);
            this.nudUnitCount.TabIndex = 1;
            this.nudUnitCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right;
            this.nudUnitCount.TextChanged += new System.EventHandler(this.nudUnitCount_TextChanged);
            this.nudUnitCount.KeyDown += new System.Windows.Forms.KeyEventHandler(this.nudUnitCount_KeyDown);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(175, 79);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(85, 34);
            this.btnCancel.TabIndex = 3;
            this.btnCancel.Text = "キャンセル";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // btnOK
            // 
            this.btnOK.Location = new System.Drawing.Point(51, 79);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(85, 34);
            this.btnOK.TabIndex = 2;
            this.btnOK.Text = "OK";
            this.btnOK.UseVisualStyleBackColor = true;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // UnitCopyDialog
            // 
            this.AutoSizingGrip = false;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(307, 132);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.nudUnitCount);
            this.Controls.Add(this.lblCopyCount);
            this.Font = new System.Drawing.Font("MS UI Gothic", 9F);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "UnitCopyDialog";
            this.SavePosition = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "コピー";
            this.Controls.SetChildIndex(this.lblCopyCount, 0);
            this.Controls.SetChildIndex(this.nudUnitCount, 0);
            this.Controls.SetChildIndex(this.btnOK, 0);
            this.Controls.SetChildIndex(this.btnCancel, 0);
            ((System.ComponentModel.ISupportInitialize)(this.nudUnitCount)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #endregion
    }
}
