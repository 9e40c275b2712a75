/*
 * Base form for the application's windows. On load it first keeps the window on a visible screen,
 * then calls the overridable Initialize hook that subclasses fill in. Culture data is read from a
 * localized culture XML file into the base class before the base resource loading runs. Derived
 * windows look up message text by MessageID through MessageManager, and TryAction sends
 * ApplicationException to a warning box and any other exception to an error box with a localized
 * text. The caller-set Parameter drives the mode flags, and DEBUG-only helpers dump control
 * resources and write timestamped log lines.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Common;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;

namespace Midarel.SFC
{
    /// <summary>
    /// 基本ウィンドウ
    /// </summary>
    public class BaseWindow :
        BasicForm
    {
        #region プロパティ    
        /// <summary>
        /// パラメータ
        /// </summary>
        [Browsable(false)]
        public Parameter Parameter { get; set; }

        /// <summary>
        /// モード有効設定情報
        /// </summary>
        [Browsable(false)]
        public SheetSetting BaseSheetSetting
        {
            get
            {
                // Yields null while Parameter is unset, so callers must handle a missing sheet
                // setting.
                return Parameter?.BaseSheetSetting;
            }
        }

        /// <summary>
        /// モード種
        /// </summary>
        [Browsable(false)]
        public bool IsSecretMode
        {
            get
            {
                // An unset Parameter or a null SecretMode counts as not secret.
                return (Parameter?.SecretMode ?? false);
            }
        }

        /// <summary>
        /// 通常モードか
        /// </summary>
        [Browsable(false)]
        public bool IsNormalMode
        {
            get
            {
                // Plain negation, so a window with no Parameter reports normal mode.
                return !IsSecretMode;
            }
        }
        #endregion
        #region コンストラクタ
        /// <summary>
        /// デフォルトのコンストラクタです。
        /// </summary>
        public BaseWindow()
        {
            this.InitializeComponent();
        }

        #endregion

        #region メソッド

        /// <summary>
        /// ロード時の処理
        /// </summary>
        /// <param name="e"></param>
        protected override void OnLoad( EventArgs e )
        {
            // The base load runs first, so the position check below sees the location the base
            // class leaves.
            base.OnLoad( e );

            // Placing the window before Initialize means subclass setup runs with the final
            // location already set.
            this.FixWindowPosition();

            // Hook for subclasses. For example, UnitCopyDialog reads its unit counts here, so
            // those properties must be set before the form is shown.
            this.Initialize();
        }

        /// <summary>
        /// コントロールのリソースをファイルへ保存
        /// </summary>
        [System.Diagnostics.Conditional( "DEBUG" )]
        public void SaveControlResource()
        {
            // The culture entity is named after the current two-letter language code of the UI
            // thread's culture.
            var cultureEntity = new VALRIVIA.Framework.Globalization.Localizer.CultureEntity()
            {
                Name = System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName,
            };

            var controlManager = new VALRIVIA.Framework.UI.Forms.Control.ControlManager(this.ChildControls)
            {
                Resource = cultureEntity.ControlResource
            };
            // ControlManager fills the entity's ControlResource from the child controls before the
            // entity is serialized.
            controlManager.Save();

            var serializer =
                new GenericXmlSerializer<VALRIVIA.Framework.Globalization.Localizer.CultureEntity>();
            // The output file is named after the form's Name plus ".xml", so each form writes its
            // own file.
            serializer.WriteObject(this.Name + ".xml", cultureEntity);
        }

        /// <summary>
        /// リソースのロード
        /// </summary>
        protected override void LoadResource()
        {
            // "culture.xml" を探してロードする
            string cultureXml = AppUtility.GetLocalizedPath("culture");

            // Whatever the serializer returns becomes the base CultureEntity, with no existence or
            // null check here.
            GenericXmlSerializer<VALRIVIA.Framework.Globalization.Localizer.CultureEntity> serializer =
                new GenericXmlSerializer<VALRIVIA.Framework.Globalization.Localizer.CultureEntity>();
            // Set before base.LoadResource so that the base call works on this culture data.
            base.CultureEntity = serializer.ReadObject(cultureXml);

            base.LoadResource();
        }

        /// <summary>
        /// ウィンドウの位置修正
        /// </summary>
        protected void FixWindowPosition()
        {
            //最大化の場合は修正不要
            if (base.WindowState == FormWindowState.Maximized)
            {
                // A maximized window fills a screen, so its location needs no check.
                return;
            }

            var window = this;
            // Probe strip one pixel wide at the horizontal center, from the top edge down half the
            // height. A window at (100, 50) sized 400x300 gives X 300, Y 50, height 150.
            var checkArea = new Rectangle(
                window.Location.X + (window.Width / 2),
                window.Location.Y,
                1,
                window.Height / 2);

            // Contains needs the whole strip inside a single screen's working area. A window whose
            // top center is off every screen, or straddles two, gets moved.
            if (Screen.AllScreens.Any(s => s.WorkingArea.Contains(checkArea)))
            {
                return;
            }

            // プライマリスクリーンの中央へ移動
            var workingArea = Screen.PrimaryScreen.WorkingArea;
            // Centering on the primary working area: an area at (0,0) sized 1920x1040 and a
            // 400x300 window give X = 0 + 960 - 200 = 760.
            var locationX = workingArea.X + (workingArea.Width / 2) - (window.Width / 2);
            // Same example: Y = 0 + 520 - 150 = 370.
            var locationY = workingArea.Y + (workingArea.Height / 2) - (window.Height / 2);

            this.Location = new Point(locationX, locationY);
        }

        /// <summary>
        /// メソッドの実行
        /// </summary>
        /// <param name="action"></param>
        protected void TryAction( Action action )
        {
            try
            {
                action();
            }
            catch( ApplicationException ex )
            {
                // This catch must stay before the general one, because ApplicationException is
                // itself an Exception. Its own message is shown as a warning.
                this.ShowApplicationException( ex );
            }
            catch( Exception ex )
            {
                // Any other exception is traced and shown with the localized generic text.
                this.ShowException( ex );
            }
        }

        /// <summary>
        ///  メッセージ表示を行います。CultureEntityにてアプリケーション毎にリソースファイルを指定することで、メッセージ表示を切り替えることが可能です。
        /// </summary>
        /// <param name="messageID"></param>
        /// <param name="icons"></param>
        protected void ShowMessage( MessageID messageID , MessageBoxIcon icons , params object[] args )
        {
            // OK-only box titled with the window's Text. The args fill the message's placeholders.
            MessageBox.Show( this , this.GetMessage(messageID , args) , this.Text , MessageBoxButtons.OK , icons );
        }

        /// <summary>
        /// 確認ダイアログを表示します
        /// </summary>
        /// <param name="messageID"></param>
        /// <param name="icons"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        protected DialogResult ShowConfirmMessage( MessageID messageID , MessageBoxIcon icons , params object[] args )
        {
            // Callers compare the result with DialogResult.OK to learn whether the user confirmed.
            return MessageBox.Show( this , this.GetMessage( messageID , args ) , this.Text , MessageBoxButtons.OKCancel , icons );
        }

        /// <summary>
        /// 確認ダイアログを表示します
        /// </summary>
        /// <param name="messageID"></param>
        /// <param name="icons"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        protected DialogResult ShowConfirmMessage(MessageID messageID, MessageBoxButtons buttons, MessageBoxIcon icons, params object[] args)
        {
            // Overload letting the caller choose the buttons, such as Yes/No.
            return MessageBox.Show(this, this.GetMessage(messageID, args), this.Text, buttons, icons);
        }

        /// <summary>
        /// ApplicationExceptionを表示する
        /// </summary>
        /// <param name="ex"></param>
        protected void ShowApplicationException( Exception ex )
        {
            MessageBox.Show( this , ex.Message , this.Text , MessageBoxButtons.OK , MessageBoxIcon.Warning );
        }

        /// <summary>
        /// ExceptionをあらかじめMessageResourceに設定したメッセージとともに表示する
        /// </summary>
        /// <param name="ex"></param>
        protected void ShowException( Exception ex )
        {
            // The exception is traced before anything is shown, so it is recorded even if the
            // message box fails.
            Trace.Write( ex , true );

            string message = this.GetMessage( MessageID.EXCEPTION_MESSAGE );
            // When the resource has no EXCEPTION_MESSAGE text, the raw exception message is shown.
            if(string.IsNullOrEmpty( message ))
            {
                message = ex.Message;
            }
            MessageBox.Show( this , message , this.Text , MessageBoxButtons.OK , MessageBoxIcon.Error );
        }

        /// <summary>
        /// "MessageResource" 内の "MessageID" に対応する文字列を返す
        /// </summary>
        /// <param name="messageID"></param>
        /// <returns></returns>
        protected string GetMessage( MessageID messageID )
        {
            // Both overloads delegate to MessageManager, which must have its resource loaded for
            // lookups to return text.
            return this.MessageManager.GetMessage( messageID );
        }

        /// <summary>
        /// "MessageResource" 内の "MessageID" に対応する文字列を返す
        /// </summary>
        /// <param name="messageID"></param>
        /// <returns></returns>
        protected string GetMessage( MessageID messageID , params object[] args )
        {
            return this.MessageManager.GetMessage( messageID , args );
        }

        /// <summary>
        /// デバッグ用メッセージをファイルに吐き出す
        /// </summary>
        /// <param name="message"></param>
        [System.Diagnostics.Conditional("DEBUG")]
        protected void DebugWrite(string message)
        {
            var builder = new StringBuilder();
            // Each entry looks like "[<current time>] message" followed by a newline.
            builder.AppendFormat("[{0}] ", DateTime.Now);
            builder.AppendFormat("{0}\n", message);

            var writer = new VALRIVIA.Framework.Trace.LogWriter();
            // Every window writes to the same log name.
            writer.Name = "SFC2_Debug";
            writer.Write(builder.ToString());
        }

        /// <summary>
        /// 初期化
        /// </summary>
        protected virtual void Initialize()
        {
        }

        #endregion

        #region 後処理                
        /// <summary>
        /// リソースを破棄する
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose( bool disposing )
        {
            // Standard designer disposal of the component container before the base form is
            // disposed.
            if(disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #endregion

#pragma warning disable 1591 
        #region Windows フォーム デザイナで生成されたコード 
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Protected internal so derived windows can use the status bar. It is hidden by default.
        /// </summary>
        protected internal VALRIVIA.Framework.UI.Forms.Control.BasicStatusBar BasicStatusBar1;
        protected internal System.Windows.Forms.ToolStripStatusLabel ToolStripStatusLabel1;
        // NOTE: 以下のプロシージャは Windows フォーム デザイナで必要です。
        // Windows フォーム デザイナを使って変更できます。
        // コード エディタを使って変更しないでください。
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseWindow));
            this.BasicStatusBar1 = new VALRIVIA.Framework.UI.Forms.Control.BasicStatusBar();
            this.ToolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.BasicStatusBar1.SuspendLayout();
            this.SuspendLayout();
            // 
            // BasicStatusBar1
            // 
            this.BasicStatusBar1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ToolStripStatusLabel1});
            this.BasicStatusBar1.Location = new System.Drawing.Point(0, 251);
            this.BasicStatusBar1.Name = "BasicStatusBar1";
            this.BasicStatusBar1.Size = new System.Drawing.Size(292, 22);
            this.BasicStatusBar1.TabIndex = 0;
            this.BasicStatusBar1.Text = "BasicStatusBar1";
            this.BasicStatusBar1.Visible = false;
            // 
            // ToolStripStatusLabel1
            // 
            this.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1";
            this.ToolStripStatusLabel1.Size = new System.Drawing.Size(0, 17);
            // 
            // BaseWindow
            // 
            this.AutoSizingGrip = true;
            this.ClientSize = new System.Drawing.Size(292, 273);
            this.Controls.Add(this.BasicStatusBar1);
            this.Icon = global::Midarel.SFC.Properties.Resources.sfc;
            this.Name = "BaseWindow";
            this.SavePosition = true;
            this.BasicStatusBar1.ResumeLayout(false);
            this.BasicStatusBar1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
#pragma warning restore 1591     
    }
}
