/*
 * Provides a base form for the application's windows: it holds parameter and sheet-setting objects
 * that callers assign, runs the overridable Initialize hook once the load processing has finished,
 * and shows message boxes captioned with the window title. Message text comes from the inherited
 * MessageManager by ID and format arguments. Unexpected exceptions are traced, then shown with a
 * fixed message or, if that lookup is empty, the exception's own text. Debug builds can also save
 * child-control resources to an XML file named after the window.
 */
namespace Midarel.SFC.UI
{
    using System;
    using Entity = Midarel.SFC.Entity;
    using VALRIVIA.Framework.UI.Forms.Control;
    using System.Windows.Forms;
    using System.Diagnostics;
    using System.ComponentModel;
    using Extensions = Midarel.SFC.Extensions;
    using Midarel.SFC.Extensions;
    using VALRIVIA.Framework.Globalization.Localizer;
    using System.Drawing;
    using Entity;
    /// <summary>
    /// 窗口の基底クラスです。
    /// </summary>
    public class BaseWindow : BasicForm {
        /// <summary>
        /// パラメーターを取得、設定します。
        /// </summary>
        [Browsable(false)]
        public Entity.Parameter Parameter {
            // Nothing here assigns it, so it stays null unless set before the form loads; derived
            // Initialize code reading it depends on that order.
            get;
            set;
        }
        /// <summary>
        /// 様式の設定を取得、設定します。
        /// </summary>
        [Browsable(false)]
        public Entity.SheetSetting SheetSetting {
            get;
            set;
        }
        /// <summary>
        /// <see cref="Midarel.SFC.UI.BaseWindow"/> クラスのインスタンスを生成します。
        /// </summary>
        public BaseWindow() {
            this.InitializeComponent();
        }
        /// <summary>
        /// オーバライド。<see cref="Form.Load"/> イベントの処理を行います。
        /// </summary>
        /// <param name="e">イベント データを格納している <see cref="EventArgs"/>。</param>
        protected override void OnLoad(EventArgs e) {
            // The base call comes first so Load event subscribers and the framework's load
            // processing finish before derived initialization runs.
            base.OnLoad(e);

            this.Initialize();
        }
        /// <summary>
        /// 初期化を行います。必要に応じてオーバライドしてください。
        /// </summary>
        protected virtual void Initialize() {
        }
        /// <summary>
        /// メッセージを表示します。
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="icons">アイコン</param>
        /// <param name="args">書式指定</param>
        protected void ShowMessage(MessageID messageID, MessageBoxIcon icons, params object[] args) {
            // Only an OK button is offered, so the result is ignored; the title bar repeats the
            // window's Text.
            MessageBox.Show(this, base.MessageManager.GetMessage(messageID, args), this.Text,
                MessageBoxButtons.OK, icons);
        }
        /// <summary>
        /// 確認メッセージを表示します。
        /// </summary>
        /// <param name="messageID">メッセージID</param>
        /// <param name="icons">アイコン</param>
        /// <param name="args">書式指定</param>
        /// <returns>ダイアログ ボックスの戻り値。</returns>
        protected DialogResult ShowConfirmMessage(MessageID messageID, MessageBoxIcon icons, params object[] args) {
            // With OKCancel the caller gets OK or Cancel; closing the box without choosing also
            // yields Cancel.
            return MessageBox.Show(this, base.MessageManager.GetMessage(messageID, args), this.Text,
                MessageBoxButtons.OKCancel, icons);
        }
        /// <summary>
        /// アプリケーション層起因のエラーを表示します。
        /// </summary>
        /// <param name="ex">発生した例外。</param>
        protected void ShowApplicationException(Exception ex) {
            // アプリケーション層起因のエラーを表示します。
            MessageBox.Show(this, ex.Message, this.Text,
                MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        /// <summary>
        /// 例外をメッセージボックスで表示します。
        /// </summary>
        /// <param name="ex">発生した例外オブジェクト</param>
        protected void ShowException(Exception ex) {
            // Tracing happens before the text is chosen, so the full exception is recorded even
            // when the user sees only a generic message.
            Common.Trace.Write(ex);
            string message = base.MessageManager.GetMessage(MessageID.Common_Extensions__010__10__001);
            // A null or empty lookup result falls back to the exception message, so the box is
            // never blank.
            if (string.IsNullOrEmpty(message)) {
                message = ex.Message;
            }
            MessageBox.Show(this, message, this.Text,
                MessageBoxButtons.OK, MessageBoxIcon.Error);
        }
        /// <summary>
        /// コントロール保存。
        /// </summary>
        [Conditional("DEBUG")]
        public void SaveControlResource() {
            // The Conditional attribute removes calls to this method from builds where DEBUG is
            // not defined.
            CultureEntity entity = new CultureEntity();
            // For a Japanese current culture this yields "ja".
            entity.Name = System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName;
            VALRIVIA.Framework.UI.Forms.Control.ControlManager controlManager = new VALRIVIA.Framework.UI.Forms.Control.ControlManager(base.ChildControls);
            // Save must run after the resource target is set, because it fills the entity's
            // ControlResource, which is serialized next.
            controlManager.Resource = entity.ControlResource;
            // 保存
            controlManager.Save();

            VALRIVIA.Framework.Serialization.XmlFileSerializer<CultureEntity> serializer
                = new VALRIVIA.Framework.Serialization.XmlFileSerializer<CultureEntity>();
            // The relative name, e.g. "BaseWindow.xml", resolves against the current working
            // directory.
            serializer.Serialize(string.Format("{0}.xml", this.Name), entity);
        }
        /// <summary>
        /// オーバライド。アンマネージ リソースを解放します。
        /// </summary>
        /// <param name="disposing">マネージ リソースを解放するには true を、それ以外の場合は false</param>
        protected override void Dispose(bool disposing) {
            // When disposing is false, as from a finalizer, managed components are left alone, and
            // the null check covers a window with no components.
            if (disposing && (this.components != null)) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        #region コードの中で追加したフィールド
        private System.ComponentModel.IContainer components = default(System.ComponentModel.IContainer);
        #endregion
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BaseWindow));
            this.SuspendLayout();
            // 
            // BaseWindow
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.AutoSizingGrip = true;
            this.Icon = global::Midarel.SFC.Properties.Resources.sfc;
            this.ClientSize = new System.Drawing.Size(284, 262);
            this.Name = "BaseWindow";
            this.SavePosition = true;
            this.ResumeLayout(false);
        }
    }
}
