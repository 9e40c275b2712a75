/*
 * Code-behind for the main window. Initialize ties each menu item to its toolbar button, chooses
 * which result sheets and tabs to show based on the country, and wires the event handlers. The
 * new, open, import and settings actions update the shared Project and then call
 * ExecuteCreateOutput. That method runs FileManager.CreateData on a background worker while the
 * form is disabled and a timer animates dots in the status bar. When the worker finishes, the
 * completion handler pushes FileManager.Results into the sheets and restores the UI. Unsaved state
 * lives only in the Save menu item's Enabled flag, which the close handler checks before clearing
 * the project.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;
using Midarel.SFC.Sheets;
using Midarel.SFC.UI.Forms.Control;

namespace Midarel.SFC
{
    public partial class EngineerFileMainWindow : EngineerFileBaseWindow
    {
        /// <summary>
        /// Built in InitializeLayout from the sheets chosen for the country. It receives
        /// FileManager.Results after background work, or an empty array when CSV output is not
        /// possible.
        /// </summary>
        private EngineerResultSheets _resultSheets;
        /// <summary>
        /// Created in Initialize. ExecuteCreateOutput starts it when background work begins, and
        /// the completion handler stops it.
        /// </summary>
        private Timer _pointTimer;

        /// <summary>
        /// Captured from Text in Initialize before any project name is appended, so UpdateTitle can
        /// rebuild the title without stacking suffixes.
        /// </summary>
        [Browsable(false)]
        public string FormTitle { get; private set; }

        /// <summary>
        /// Has no backing field: the state is the inverse of the Save menu item's Enabled flag.
        /// Setting true disables Save, and setting false enables it.
        /// </summary>
        [Browsable(false)]
        public bool IsSaved { get { return !this.FileSaveToolStripMenuItem.Enabled; } set { this.FileSaveToolStripMenuItem.Enabled = !value; } }

        /// <summary>
        /// All five sheets load the same design resource here, even though InitializeLayout later
        /// shows only some of them.
        /// </summary>
        public EngineerFileMainWindow()
            : base()
        {
            this.InitializeComponent();
            this.IeiejFileSheet.LoadDesign(Resources.EngineerFileResultSheet);
            this.ObjTypeFileSheet.LoadDesign(Resources.EngineerFileResultSheet);
            this.UnitsFileSheet.LoadDesign(Resources.EngineerFileResultSheet);
            this.StateFileSheet.LoadDesign(Resources.EngineerFileResultSheet);
            this.EdeFileSheet.LoadDesign(Resources.EngineerFileResultSheet);
        }

        /// <summary>
        /// Order matters: FormTitle must be read before UpdateTitle changes Text, and
        /// InitializeLayout must create _resultSheets before any handler can call
        /// ExecuteCreateOutput.
        /// </summary>
        protected override void Initialize()
        {
            base.Initialize();

            this.FormTitle = this.Text;

            this.InitializeMenu();
            this.InitializeLayout();
            this.UpdateMenus();

            // 関連付け
            this.FormClosing += this.EngineerFileMainWindow_FormClosing;
            this.FileNewToolStripMenuItem.Click += this.FileNewToolStripMenuItem_Click;
            this.FileOpenToolStripMenuItem.Click += this.FileOpenToolStripMenuItem_Click;
            this.FileSaveToolStripMenuItem.Click += this.FileSaveToolStripMenuItem_Click;
            this.FileSaveAsToolStripMenuItem.Click += this.FileSaveAsToolStripMenuItem_Click;
            this.FileImportToolStripMenuItem.Click += this.FileImportToolStripMenuItem_Click;
            this.FileOutputToolStripMenuItem.Click += this.FileOutputToolStripMenuItem_Click;
            // Exit only closes the form; the unsaved-changes confirmation happens in the
            // FormClosing handler.
            this.FileExitToolStripMenuItem.Click += (_, __) => this.Close();
            this.ProjectImportSettingToolStripMenuItem.Click += this.ProjectImportSettingToolStripMenuItem_Click;

            this.ManagerBackgroundWorker.DoWork += this.ManagerBackgroundWorker_DoWork;
            this.ManagerBackgroundWorker.RunWorkerCompleted += this.ManagerBackgroundWorker_RunWorkerCompleted;
            // Each 350 ms tick advances the dot animation in the status bar.
            this._pointTimer = new Timer { Interval = 350 };
            this._pointTimer.Tick += this._pointTimer_Tick;
        }

        private void InitializeMenu()
        {
            // ファイルメニューの連接
            this.FileNewToolStripMenuItem.LinkageTool(this.FileNewToolStripButton);
            this.FileOpenToolStripMenuItem.LinkageTool(this.FileOpenToolStripButton);
            this.FileImportToolStripMenuItem.LinkageTool(this.ImportToolStripButton);
            this.FileOutputToolStripMenuItem.LinkageTool(this.OutputCsvToolStripButton);
            this.ProjectImportSettingToolStripMenuItem.LinkageTool(this.ImportSettingToolStripButton);
            this.FileImportToolStripMenuItem.DataBindings.Add("Enabled", this.ProjectImportSettingToolStripMenuItem, DataSourceUpdateMode.OnPropertyChanged);

            // Starts in the saved state, so Save stays disabled until an action marks the project
            // unsaved.
            this.IsSaved = true;
        }

        /// <summary>
        /// Japan shows only the Ieiej sheet; every other country shows the other four. Tabs are
        /// rebuilt from the chosen sheets' parent pages, so pages of unused sheets are removed and
        /// end up with no Parent, which RefreshSheets relies on.
        /// </summary>
        private void InitializeLayout()
        {
            // シートの取得
            var sheets = CurrentCountry.IsJapan() ? new ModelSheet[] { this.IeiejFileSheet } : new ModelSheet[] { this.ObjTypeFileSheet, this.UnitsFileSheet, this.StateFileSheet, this.EdeFileSheet };
            this._resultSheets = new EngineerResultSheets(sheets, this.MessageManager);
            var tabPages = sheets.Where(s => s.Parent is TabPage).Select(s => (TabPage)s.Parent);

            // タブページの再構成
            this.CsvFileTabControl.TabPages.Clear();
            this.CsvFileTabControl.TabPages.AddRange(tabPages.ToArray());
        }

        private void RefreshSheets()
        {
            // Only pages still attached to the tab control are refreshed; the Parent check skips
            // the pages InitializeLayout removed.
            new TabPage[] { this.IeiejFileTabPage, this.ObjTypeFileTabPage, this.UnitsFileTabPage, this.StateFileTabPage, this.EdeFileTabPage }.Where(t =>
                t.Parent != null).Iterate(t =>
            {
                // 強制的にリフレッシュ
                Padding padding = t.Padding;
                // Changing the bottom padding and then restoring it forces a layout pass that
                // redraws the sheet; for example, padding 3 becomes (3,3,3,2) and then 3 again.
                t.Padding = new Padding(padding.All, padding.All, padding.All, padding.All - 1);
                t.Padding = padding;
            });
        }

        /// <summary>
        /// For example, FormTitle "T" with a loaded project gives "T [name]", where name is
        /// Project.ProjectFileName; with no project the title is just "T".
        /// </summary>
        private void UpdateTitle()
        {
            // フォームタイトル
            this.Text = this.FormTitle + (Project.HasProject ? string.Format(" [{0}]", Project.ProjectFileName) : string.Empty);
        }

        /// <summary>
        /// Save As and Import need a loaded project, and Output follows Project.CanOutputCsv. Save
        /// is left alone here because IsSaved controls it.
        /// </summary>
        private void UpdateMenus()
        {
            // ファイルのメニュー
            this.FileSaveAsToolStripMenuItem.Enabled = Project.HasProject;
            this.FileImportToolStripMenuItem.Enabled = Project.HasProject;
            this.FileOutputToolStripMenuItem.Enabled = Project.CanOutputCsv;
            this.FileNewToolStripMenuItem.Enabled = true;
            this.FileOpenToolStripMenuItem.Enabled = true;
        }

        /// <summary>
        /// Returns true only when the user picks OK; Cancel or closing the box returns false.
        /// </summary>
        private bool ConfirmDiscardProject()
        {
            // プロジェクトファイルの破棄確認
            return MessageBox.Show(MessageManager.GetMessage(MessageID.I2401), this.FormTitle, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) == DialogResult.OK;
        }

        /// <summary>
        /// A ReadSettingFileException is shown as a warning and swallowed, so callers carry on; for
        /// example, Open still marks the project saved and runs output. Other exceptions reach the
        /// caller's handlers.
        /// </summary>
        private void ExecuteImportSetting()
        {
            try
            {
                Project.Common.ImportSetting();
            }
            catch (ReadSettingFileException ex)
            {
                MessageBox.Show(MessageManager.GetMessage(ex.MessageID), this.FormTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// When output is possible, FileManager is initialized for the current project before the
        /// worker starts, so DoWork builds from that project. The form is then disabled until
        /// RunWorkerCompleted, which keeps menus from starting the worker again while it is busy.
        /// Otherwise the sheets are cleared with an empty result set. Settings read errors are
        /// rethrown as ApplicationException for the callers' ShowApplicationException handler.
        /// </summary>
        private void ExecuteCreateOutput()
        {
            try
            {
                if (Project.CanOutputCsv)
                {
                    FileManager.Initialize(Project, null);
                    this.ManagerBackgroundWorker.RunWorkerAsync();

                    this.Enabled = false;
                    Cursor.Current = Cursors.WaitCursor;
                    this.UseWaitCursor = true;

                    // 出力用辞書作成中メッセージ
                    this.StatusBarLabel.Text = MessageManager.GetMessage(MessageID.I2411);
                    // The status label text is set before the timer starts because each tick
                    // derives the base message from the current text.
                    this._pointTimer.Start();
                }
                else
                {
                    this._resultSheets.SetValue(new EngineerFileResultModel[0]);
                }
            }
            catch (ReadSettingFileException ex)
            {
                throw new ApplicationException(MessageManager.GetMessage(ex.MessageID), ex);
            }
        }

        /// <summary>
        /// If the project is unsaved and the user declines to discard it, the close is cancelled.
        /// Otherwise the project is cleared. An exception here is shown but does not cancel the
        /// close.
        /// </summary>
        private void EngineerFileMainWindow_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                if (!this.IsSaved && !this.ConfirmDiscardProject())
                {
                    e.Cancel = true;
                    return;
                }

                // プロジェクトリセット
                ClearProject();
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// The file dialog comes first and the discard confirmation second; cancelling either
        /// leaves the current project untouched. Only then is the project initialized, the title
        /// and menus updated, and output run.
        /// </summary>
        private void FileNewToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // 新規作成
            try
            {
                using (var dialog = new SaveFileDialog())
                {
                    // 初期値の設定
                    dialog.Filter = this.MessageManager.GetMessage(MessageID.E2402);
                    dialog.FileName = this.MessageManager.GetMessage(MessageID.E2403);
                    dialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

                    if (dialog.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }

                    if (Project.HasProject && !this.ConfirmDiscardProject())
                    {
                        return;
                    }

                    // プロジェクトの初期化
                    Project.Initialize(this.MessageManager, dialog.FileName);
                    this.IsSaved = true;

                    this.UpdateTitle();
                    this.UpdateMenus();

                    // CSV出力
                    this.ExecuteCreateOutput();
                }
            }
            catch (ApplicationException ex)
            {
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// Loads the project, then reads its settings, and marks the result saved because nothing
        /// has changed since loading. After that it updates the title and menus and runs output.
        /// </summary>
        private void FileOpenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // 開く
            try
            {
                using (var dialog = new OpenFileDialog())
                {
                    // 初期値の設定
                    dialog.Filter = MessageManager.GetMessage(MessageID.E2402);

                    if (dialog.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }

                    if (Project.HasProject && !this.ConfirmDiscardProject())
                    {
                        return;
                    }

                    // プロジェクトを開く
                    Project.LoadFile(dialog.FileName);

                    // 設定ファイルを読み込み
                    this.ExecuteImportSetting();
                    this.IsSaved = true;

                    this.UpdateTitle();
                    this.UpdateMenus();

                    // CSV出力
                    this.ExecuteCreateOutput();
                }
            }
            catch (ApplicationException ex)
            {
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// Saves to the current project and disables Save by marking the state saved.
        /// </summary>
        private void FileSaveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // 上書き保存
            try
            {
                Project.SaveFile("");
                this.IsSaved = true;
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// The dialog is pre-filled with the current project name and folder. The title is
        /// refreshed afterwards because the file name may have changed.
        /// </summary>
        private void FileSaveAsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // 名前を付けて保存
            try
            {
                using (var dialog = new SaveFileDialog())
                {
                    // 初期値の設定
                    dialog.Filter = this.MessageManager.GetMessage(MessageID.E2402);
                    dialog.FileName = Project.ProjectFileName;
                    dialog.InitialDirectory = Project.ProjectFileDirectory;

                    if (dialog.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }

                    Project.SaveFile(dialog.FileName);
                    this.IsSaved = true;
                    this.UpdateTitle();
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// ImportFilePath must be set before ExecuteImportSetting reads it. The import marks the
        /// project unsaved and then rebuilds output.
        /// </summary>
        private void FileImportToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // 設定ファイルのインポート
            try
            {
                using (var dialog = new OpenFileDialog())
                {
                    // 初期値の設定
                    dialog.Filter = this.MessageManager.GetMessage(MessageID.E2404);
                    dialog.InitialDirectory = Project.ProjectFileDirectory;

                    if (dialog.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }

                    Project.Common.ImportFilePath = dialog.FileName;
                    this.ExecuteImportSetting();

                    this.IsSaved = false;
                    this.UpdateMenus();

                    // CSV出力
                    this.ExecuteCreateOutput();
                }
            }
            catch (ApplicationException ex)
            {
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// On OK it only marks the project unsaved and refreshes the menus; it does not rebuild
        /// output.
        /// </summary>
        private void FileOutputToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // CSVファイル出力
            try
            {
                using (var dialog = new EngineerFileOutputDialog())
                {
                    if (dialog.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }
                    this.IsSaved = false;

                    // メニューの更新
                    this.UpdateMenus();
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// IsSaved stays true only if it was already true and the dialog made no update; for
        /// example, true with IsUpdated true becomes false. Output is rebuilt only when something
        /// changed.
        /// </summary>
        private void ProjectImportSettingToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // 設定ファイルの読込ウィンドウを開く
            try
            {
                using (var dialog = new EngineerFileSettingWindow())
                {
                    dialog.ShowDialog(this);
                    this.IsSaved &= !dialog.IsUpdated;

                    if (dialog.IsUpdated)
                    {
                        this.ExecuteCreateOutput();
                    }
                }
            }
            catch (ApplicationException ex)
            {
                this.ShowApplicationException(ex);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// Runs off the UI thread. Exceptions are stored in e.Result instead of being thrown; if
        /// one escaped, reading e.Result in the completion handler would throw.
        /// </summary>
        private void ManagerBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                FileManager.CreateData();
            }
            catch (Exception ex)
            {
                e.Result = ex;
            }
        }

        /// <summary>
        /// The finally block restores the cursor, timer, status text, Enabled state, sheet drawing
        /// and menus whether the work succeeded or failed.
        /// </summary>
        private void ManagerBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // コントロールの初期化
            try
            {
                if (e.Result is Exception) 
                {
                    this.ShowException((Exception)e.Result);
                }
                else
                {
                    this._resultSheets.SetValue(FileManager.Results);
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                Cursor.Current = Cursors.Default;
                this.UseWaitCursor = false;
                this._pointTimer.Stop();
                this.StatusBarLabel.Text = string.Empty;
                this.Enabled = true;
                // Refreshes after re-enabling so the sheets repaint with the new results.
                this.RefreshSheets();
                this.UpdateMenus();
            }
        }

        /// <summary>
        /// Cycles the label through zero to three trailing dots. For example, "M..." trims to "M",
        /// giving a count of 3; since 3 &gt; 2 the count resets to 0 and the label shows "M". The
        /// next tick gives "M.".
        /// </summary>
        private void _pointTimer_Tick(object sender, EventArgs e)
        {
            try
            {
                // 出力用辞書作成中メッセージ
                string baseMessage = this.StatusBarLabel.Text.TrimEnd('.');
                int pointCount = this.StatusBarLabel.Text.Length - baseMessage.Length;
                pointCount = (pointCount > 2) ? 0 : (pointCount + 1);
                this.StatusBarLabel.Text = baseMessage + string.Empty.PadRight(pointCount, '.');
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }
    }
}
