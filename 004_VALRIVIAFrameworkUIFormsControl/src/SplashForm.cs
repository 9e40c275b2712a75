/*
 * Defines a borderless, centred splash form that can either be shown directly or run on a
 * background thread of its own. ShowSplash starts an STA thread that builds an instance of the
 * given type by reflection, turns its IsAbout off, creates its handle, signals a ManualResetEvent
 * and runs a message loop on it. CloseSplash waits for that signal, then closes the window on its
 * own thread and clears the thread field so ShowSplash can start again. When IsAbout is on, a
 * click closes the form, first opening RollDialog if CanRollChange is set and the click falls
 * inside ClickableRange.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Threading;
using System.Windows.Forms;
using VALRIVIA.Framework.Util;

namespace VALRIVIA.Framework.UI.Forms.Control
{
    #region SplashForm クラス
    /// <summary>
    /// スプラッシュ形式のフォームを表すコンポーネントです。
    /// </summary>
    public class SplashForm : AbstractForm
    {
        #region プロパティ(Public)
        #region BorderStyle
        /// <summary>
        /// Only decides whether OnPaint draws the black frame; any value other than None draws it,
        /// since the constructor removes the window border.
        /// </summary>
        private BorderStyle _borderStyle = BorderStyle.FixedSingle;
        [
        Category("フレームワーク拡張"),
        Description("コントロールの境界線スタイルを取得します。")
        ]
        public BorderStyle BorderStyle
        {
            get { return _borderStyle; }
            set { _borderStyle = value; }
        }
        #endregion

        #region Title
        [
        Category("フレームワーク拡張"),
        Description("アセンブリのタイトル情報を取得します。")
        ]
        protected String Title
        {
            get
            {
                return AppUtils.GetAssemblyTitleAttribute().Title;
            }
        }
        #endregion

        #region Copyright
        [
        Category("フレームワーク拡張"),
        Description("アセンブリの著作権情報を取得します。")
        ]
        protected String Copyright
        {
            get
            {
                return AppUtils.GetAssemblyCopyrightAttribute().Copyright;
            }
        }
        #endregion

        #region Version
        [
        Category("フレームワーク拡張"),
        Description("アセンブリのメジャー番号、マイナ番号、ビルド番号、リビジョン番号を取得します。")
        ]
        protected String Version
        {
            get
            {
                // Reads the entry assembly's version, not that of the assembly declaring this
                // form.
                System.Version version = AppUtils.GetEntryAssembly().GetName().Version;
                if (String.IsNullOrEmpty(_versionFormat))
                    return version.ToString();
                string versionStr = _versionFormat;
                for (int i = 0; i <= 3; i++)
                {
                    int tmp = 0;
                    switch (i)
                    {
                        case 0:
                            tmp = version.Major;
                            break;
                        case 1:
                            tmp = version.Minor;
                            break;
                        case 2:
                            tmp = version.Build;
                            break;
                        case 3:
                            tmp = version.Revision;
                            break;
                    }
                    versionStr = versionStr.Replace("{" + i + "}", Math.Max(0, tmp).ToString());
                }
                return versionStr;
            }
        }
        #endregion

        #region VersionFormat
        private string _versionFormat = "{0}.{1}.{2}.{3}";
        [
        Category("フレームワーク拡張"),
        Description("バージョン表示時に使用される書式文字列を取得または設定します。"),
        DefaultValue("{0}.{1}.{2}.{3}")
        ]
        public String VersionFormat
        {
            get { return _versionFormat; }
            set { _versionFormat = value; }
        }
        #endregion

        #region IsAbout
        /// <summary>
        /// ServiceWorkerMethod turns this off on the threaded window, so a click there neither
        /// closes it nor opens the roll dialog.
        /// </summary>
        private bool _isAbout = true;
        [
        Category("フレームワーク拡張"),
        Description("バージョン表示を行うかどうかを示す値を取得または設定します。"),
        DefaultValue(true)
        ]
        public bool IsAbout
        {
            get { return _isAbout; }
            set { _isAbout = value; }
        }
        #endregion

        #region CanRollChange
        private bool _canRollChange;
        [
        Category("フレームワーク拡張"),
        Description("ロール変更を行うかどうかを示す値を取得または設定します。"),
        DefaultValue(false)
        ]
        public bool CanRollChange
        {
            get { return _canRollChange; }
            set { _canRollChange = value; }
        }
        #endregion

        #region RollDialog
        private Form _rollDialog = null;
        [
        Category("フレームワーク拡張"),
        Description("ロール変更時に呼び出されるフォームを取得または設定します。")
        ]
        public Form RollDialog
        {
            get { return _rollDialog; }
            set { _rollDialog = value; }
        }
        #endregion

        #region ClickableRange
        /// <summary>
        /// Compared with the click location in client coordinates; a zero-size range never matches
        /// a click.
        /// </summary>
        private Rectangle _clickableRange;
        [
        Category("フレームワーク拡張"),
        Description("ロール変更時に呼び出されるフォームを起動するための判定領域を取得または設定します。")
        ]
        public Rectangle ClickableRange
        {
            get { return _clickableRange; }
            set { _clickableRange = value; }
        }
        #endregion
        #endregion

        #region コンストラクタ(Public)
        /// <summary>
        /// 新しいインスタンスを初期化します。
        /// </summary>
        public SplashForm()
        {
            Size = new Size(480, 360);
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            FormBorderStyle = FormBorderStyle.None;
        }
        #endregion

        #region メソッド(Protected)
        /// <summary>
        /// フォームがクリックされるたびに発生します。
        /// </summary>
        /// <param name="e"></param>
        protected override void OnClick(EventArgs e)
        {
            // Runs Click handlers before the form may close below.
            base.OnClick(e);
            if (this.IsAbout)
            {
                // Only mouse clicks carry a location, so a click raised another way skips the
                // dialog and just closes.
                if (this._canRollChange
                   && this._rollDialog != null
                   && e is MouseEventArgs)
                {
                    Point mousePosition = ((MouseEventArgs)e).Location;
                    if (this._clickableRange.IntersectsWith(new Rectangle(mousePosition.X, mousePosition.Y, 1, 1)))
                    {
                        // The roll dialog's result becomes this form's result, which its caller
                        // can read after it closes.
                        this.DialogResult = this._rollDialog.ShowDialog(this);
                    }
                }
                // Closes whether or not the dialog was shown.
                this.Close();
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            // Width - 1 and Height - 1 keep the right and bottom edges inside the drawable area.
            if (this._borderStyle != BorderStyle.None)
                e.Graphics.DrawRectangle(Pens.Black, new Rectangle(0, 0, this.Width - 1, this.Height - 1));
            if (this.DesignMode)
            {
                // Outlines the clickable range in the designer only, as it is invisible at run
                // time.
                e.Graphics.DrawRectangle(Pens.Black, this._clickableRange.X, this._clickableRange.Y, this._clickableRange.Width, this._clickableRange.Height);
            }
        }
        #endregion

        #region メソッド(Public)
        /// <summary>
        /// The type must derive from SplashForm and have a parameterless constructor. Calls made
        /// while a thread is already recorded are ignored until CloseSplash clears it.
        /// </summary>
        public void ShowSplash(Type type)
        {
            if (this._thread == null)
            {
                this._type = type;
                this._ready = new ManualResetEvent(false);
                this._thread = new Thread(new ThreadStart(this.ServiceWorkerMethod));
                // A background thread does not keep the process alive, and Windows Forms needs a
                // single-threaded apartment.
                this._thread.IsBackground = true;
                this._thread.SetApartmentState(ApartmentState.STA);
                this._thread.Start();
            }
        }

        public void CloseSplash()
        {
            if (this._thread != null)
            {
                // Blocks until the worker has created its window or given up, so closing cannot
                // run ahead of creation.
                this._ready.WaitOne();
                if (this._window != null)
                {
                    // The window belongs to the worker thread, so Close is marshalled there;
                    // closing ends Application.Run and lets the thread finish.
                    if (this._window.InvokeRequired)
                    {
                        this._window.Invoke(new MethodInvoker(this._window.Close));
                    }
                    else
                    {
                        this._window.Close();
                    }
                    this._window = null;
                }
                this._thread = null;
            }
        }

        protected void ServiceWorkerMethod()
        {
            // CreateInstance with no arguments calls the type's parameterless constructor, public
            // or not.
            object obj2 = this._type.InvokeMember(null,
                                                  (System.Reflection.BindingFlags.CreateInstance |
                                                  System.Reflection.BindingFlags.DeclaredOnly |
                                                  System.Reflection.BindingFlags.Instance |
                                                  System.Reflection.BindingFlags.NonPublic |
                                                  System.Reflection.BindingFlags.Public),
                                                  null,
                                                  null,
                                                  null);
            if (obj2 != null)
            {
                // The cast throws if the type does not derive from SplashForm.
                this._window = (SplashForm)obj2;
                this._window.IsAbout = false;
                // Reading Handle creates the window handle on this thread before signalling, so
                // InvokeRequired and Invoke in CloseSplash refer to this thread.
                IntPtr handle = this._window.Handle;
                // A local copy keeps Application.Run on this window even if CloseSplash clears the
                // field.
                SplashForm window = this._window;
                this._ready.Set();
                Application.Run(window);
            }
            else
            {
                // Signals even without a window so CloseSplash does not wait forever.
                this._ready.Set();
            }
        }

        /// <summary>
        /// Used only on the instance that calls ShowSplash; the window shown is a different
        /// instance.
        /// </summary>
        private Type _type;
        private SplashForm _window;
        private Thread _thread;
        private ManualResetEvent _ready;
        #endregion
    }
    #endregion
}
