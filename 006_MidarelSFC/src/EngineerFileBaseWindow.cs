/*
 * Base form whose static Project and FileManager are shared by every window of this type: the
 * first constructed window creates them, later windows reuse them, and after ClearProject the next
 * constructed window creates fresh ones. CurrentCountry reads the country once and caches it.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace Midarel.SFC
{
    /// <summary> SFCの基底ウィンドウ</summary>
    public partial class EngineerFileBaseWindow : UI.BaseWindow // Form
    {
        /// <summary>検討資料プロジェクト（全ウィンドウで共有）</summary>
        [Browsable(false)]
        public static Models.EngineerFileProjectModel Project { get; private set; }
        
        /// <summary>ファイル管理（全ウィンドウで共有）</summary>
        [Browsable(false)]
        public static Manager.EngineerFileManager FileManager { get; private set; }

        /// <summary>国</summary>
        [Browsable(false)]
        protected static CountryTypes CurrentCountry { get { return _currentCountry ?? (_currentCountry = new Manager.CorrespondenceModelManager().Read().CountryType).Value; } }
        /// <summary>
        /// Null until CurrentCountry is first read; after that the cached value is returned and
        /// Read is not called again.
        /// </summary>
        private static CountryTypes? _currentCountry;
        
        /// <summary> 初期化</summary>
        public EngineerFileBaseWindow()
        {
            InitializeComponent();

            // The null-coalescing keeps an existing shared instance, so opening another window
            // does not replace the project already in use.
            Project = Project ?? new Models.EngineerFileProjectModel();
            FileManager = FileManager ?? new Manager.EngineerFileManager();
        }

        /// <summary> 保持しているプロジェクトをクリアする</summary>
        protected void ClearProject()
        {
            // Being static, this clears the project for every open window, which sees null until
            // another window is constructed.
            Project = null;
            FileManager = null;
        }

        /// <summary> 例外をキャッチして処理</summary>
        /// <param name="action">アクション</param>
        protected void TryAction(Action action)
        {
            try
            {
                action();
            }
            catch (Exception e)
            {
                // The exception is not rethrown, so the caller carries on as if the action had
                // completed.
                ShowException(e);
            }
        }

        /// <summary> リソースをクリーンアップ</summary>
        /// <param name="disposing">マネージ リソースは破棄する場合は true、破棄しない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) { components.Dispose(); }
            base.Dispose(disposing);
        }
    }
}
