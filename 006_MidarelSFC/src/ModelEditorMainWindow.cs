/*
 * Hosts the main MDI window of a model editor. When the window is shown it loads the equipment
 * data through ModelEditManager and hands it to the left-hand tree. Double-clicking a tree node
 * opens or reactivates one child sheet per node, and the Edit menu commands are forwarded to
 * whichever child is active. Unsaved changes are tracked through the Enabled flag of the Save menu
 * item. Saving first makes a backup and then writes the whole collection back. The Edit items are
 * copied into a context menu shared with the children, and the toolbar buttons mirror their menu
 * items through data binding and forwarded clicks.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using System.Windows.Forms;

using Midarel.SFC.Extensions;
using Midarel.SFC.Manager;
using Midarel.SFC.UI;
using Midarel.SFC.UI.Forms.Control;

namespace Midarel.SFC
{
    public class ModelEditorMainWindow : ModelEditorBaseWindow
    {
        /// <summary>
        /// Incremented each time a new child window is created on a tree double-click. Nothing in
        /// this class decrements it, so it counts windows created, not windows currently open.
        /// </summary>
        [Browsable(false)]
        public int ChildWindowCount = 0;

        #region プロパティ

        /// <summary>
        /// フォームのタイトルを取得します。
        /// </summary>
        [Browsable(false)]
        public string FormTitle { get { return this.MessageManager.GetMessage(MessageID.TITLE_MODEL); } }


        /// <summary>
        /// 変更の保存状態を取得・設定します。
        /// </summary>
        [Browsable(false)]
        public bool IsSaved
        {
            // There is no separate flag for the saved state: saved means the Save menu item is
            // disabled. Setting this property therefore also greys out the Save toolbar button,
            // whose Enabled is data-bound to that item in InitializeMenu.
            get { return !(this.FileSaveToolStripMenuItem.Enabled); }
            set
            {
                this.FileSaveToolStripMenuItem.Enabled = !(value);
            }
        }

        /// <summary>
        /// 書込み可能・不可能の状態を設定します。
        /// </summary>
        [Browsable(false)]
        public EnabledOperationType EnabledOperation
        {
            set
            {
                // Write-only. The value is passed straight to ChangeToolButtons, which
                // re-evaluates the Edit menu items against this state.
                this.ChangeToolButtons(value);
            }
        }

        protected ModelEditorChildWindow ActiveChild
        {
            get
            {
                // Returns null when no MDI child is active. The direct cast throws if the active
                // child is of another form type.
                return (ModelEditorChildWindow)this.ActiveMdiChild;
            }
        }
        #endregion

        #region コンストラクタ

        public ModelEditorMainWindow() : base()
        {
            InitializeComponent();
        }

        #endregion

        #region イベントハンドラー
        private void ModelEditorMainWindow_Shown(object sender, EventArgs e)
        {
            try
            {
                // Loading runs on Shown rather than in the constructor, after Initialize has wired
                // the menus, so the window is on screen during the read.
                this.Read();
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        private void ModelEditorMainWindow_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // A saved window closes without asking. Otherwise any answer but Yes cancels the
                // close. If the prompt itself throws, e.Cancel stays false and the window closes.
                if (IsSaved)
                {
                    return;
                }

                if (MessageBox.Show(this.MessageManager.GetMessage(MessageID.SYSTEMERR2203), this.FormTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                {
                    e.Cancel = true;
                }
            }
            catch(Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// 「保存」(メニュー）のイベントハンドラ
        /// </summary>
        private void FileSaveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                // The backup is made before the write, so if Write throws the backup already
                // exists. The remaining lines are then skipped, leaving IsSaved false and the
                // success message unshown.
                UpdateSettingFileManager updateSettingFileManager = new UpdateSettingFileManager();
                updateSettingFileManager.MakeBackupModelListFile();

                // The whole shared Equipments collection is written, including edits made in every
                // open child window, not just the active one.
                Manager.ModelEditManager brandListStandardManager = new ModelEditManager();
                brandListStandardManager.Write(this.Equipments);

                this.IsSaved = true;

                this.ShowMessage(MessageID.SFCUI10113, MessageBoxIcon.Information);
            }, true, false);
        }

        /// <summary>
        /// 閉じる（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void FileCloseToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                this.Close();
            }
            catch(Exception ex)
            {
                ShowException(ex);
            }
        }


        /// <summary>
        /// 追加（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void EditAddtoolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                // Nothing changes without an active sheet.
                if (this.ActiveChild == null) return;
                // Marks the data unsaved only after Add returns without throwing.
                this.ActiveChild.Add();
                this.IsSaved = false;
            }, false, false);
        }



        /// <summary>
        /// コピー（メニュー）処理のイベントハンドラ
        /// </summary>
        private void EditCopyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // Copying does not change the data, so unlike the other edit handlers this one
                // leaves IsSaved untouched.
                this.ActiveChild?.Copy();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }


        /// <summary>
        /// 切り取り（メニュー）処理のイベントハンドラ
        /// </summary>
        private void EditCutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // Uses try/catch instead of WaitingAction, so errors are reported directly by
                // ShowException.
                this.ActiveChild?.Cut();
                this.IsSaved = false;
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// 貼付（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void EditPasteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                if (this.ActiveChild == null) return;
                this.ActiveChild.Paste();
                this.IsSaved = false;
            }, false, false);
        }


        /// <summary>
        /// 削除（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void EditDeleteToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                // A cancelled confirmation deletes nothing and leaves the saved state as it was.
                if (this.ActiveChild?.Remove() != true) return;
                this.IsSaved = false;
            }, false, false);
        }

        /// <summary>
        /// 行コピー（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void EditRowCopyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                if (this.ActiveChild == null) return;
                // A single-row copy is RowCopy with a count of 1. The multi-copy handler passes
                // the count chosen in UnitCountDialog.
                this.ActiveChild.RowCopy(1);
                this.IsSaved = false;
            }, false, false);
        }

        /// <summary>
        /// 行複数コピー（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void EditRowMultiCopyToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                using (UnitCountDialog window = new UnitCountDialog())
                {
                    // A cancelled count dialog returns before the sheet is touched. The using
                    // block still disposes the dialog on that early return.
                    if (window.ShowDialog(this) != DialogResult.OK)
                    {
                        return;
                    }

                    // The active child is checked only after the dialog closes, so the dialog can
                    // be shown even when no sheet is open.
                    if (this.ActiveChild == null) return;
                    this.ActiveChild.RowCopy(window.CopyCount);
                    this.IsSaved = false;
                }
            }, false, false);
        }

        /// <summary>
        /// インクリメント（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void EditIncrementToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                if (this.ActiveChild == null) return;
                this.ActiveChild.Increment();
                this.IsSaved = false;
            }, false, false);
        }

        /// <summary>
        /// デクリメント（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void EditDecrementToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                if (this.ActiveChild == null) return;
                this.ActiveChild.Decrement();
                this.IsSaved = false;
            }, false, false);
        }

        /// <summary>
        /// バージョン情報（メニュー）処理中のイベントハンドラ
        /// </summary>
        private void HelpVersionToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                // The version information is shown as a modal SplashWindow owned by this form and
                // disposed when it closes.
                using (SplashWindow window = new SplashWindow())
                {
                    window.ShowDialog(this);
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// 車種ツリー.ダブルクリックイベントのイベントハンドラ
        /// </summary>
        private void ModelTreeView_DoubleClick(object sender, EventArgs e)
        {
            this.WaitingAction(() =>
            {
                try
                {
                    var nodeState = this.ModelTreeView.GetSelectNodeState();
                    // Nodes without a state, or whose state marks no window as available, open
                    // nothing; the finally block still refreshes.
                    if (nodeState == null || !nodeState.AvalableWindow)
                    {
                        return;
                    }

                    // Existing children are looked up by node name, so each node has at most one
                    // window. A second double-click only brings the existing one to the front.
                    var child = this.GetChildWindow(nodeState.NodeName);
                    if (child == null)
                    {
                        // The child receives the same Equipments instance and the shared context
                        // menu, so its edits land in the collection that Save writes.
                        child = new ModelEditorChildWindow(this, this.Equipments, this.ModelContextMenuStrip, nodeState);
                        child.Show();

                        ChildWindowCount++;
                    }

                    child.Activate();
                }
                finally
                {
                    // The finally block makes the refresh run on the early return and on
                    // exceptions too.
                    Refresh();
                }
            }, false, false);
        }
        #endregion

        #region 操作用メソッド

        /// <summary>
        /// フォーム初期化のステップを遂行します。
        /// </summary>
        protected override void Initialize()
        {
            // The base initialization runs first. The menu tags, context menu and toolbar bindings
            // are then built before any event handler is attached.
            base.Initialize();

            this.InitializeMenu();

            // The designer leaves the tree's MessageManager null, so it is supplied here from the
            // form's own manager.
            this.ModelTreeView.MessageManager = MessageManager;

            this.Shown += new EventHandler(ModelEditorMainWindow_Shown);
            this.FormClosing += new FormClosingEventHandler(this.ModelEditorMainWindow_FormClosing);

            FileSaveToolStripMenuItem.Click += new EventHandler(this.FileSaveToolStripMenuItem_Click);
            FileCloseToolStripMenuItem.Click += new EventHandler(this.FileCloseToolStripMenuItem_Click);

            EditAddtoolStripMenuItem.Click += new EventHandler(this.EditAddtoolStripMenuItem_Click);
            EditCutToolStripMenuItem.Click += new EventHandler(this.EditCutToolStripMenuItem_Click);
            EditCopyToolStripMenuItem.Click += new EventHandler(this.EditCopyToolStripMenuItem_Click);
            EditPasteToolStripMenuItem.Click += new EventHandler(this.EditPasteToolStripMenuItem_Click);
            EditDeleteToolStripMenuItem.Click += new EventHandler(this.EditDeleteToolStripMenuItem_Click);
            EditRowCopyToolStripMenuItem.Click += new EventHandler(this.EditRowCopyToolStripMenuItem_Click);
            EditRowMultiCopyToolStripMenuItem.Click += new EventHandler(this.EditRowMultiCopyToolStripMenuItem_Click);
            EditIncrementToolStripMenuItem.Click += new EventHandler(this.EditIncrementToolStripMenuItem_Click);
            EditDecrementToolStripMenuItem.Click += new EventHandler(this.EditDecrementToolStripMenuItem_Click);

            // ヘルプ
            HelpVersionToolStripMenuItem.Click += new EventHandler(this.HelpVersionToolStripMenuItem_Click);

            this.ModelTreeView.DoubleClick += new EventHandler(this.ModelTreeView_DoubleClick);

        }



        /// <summary>
        /// メニュー項目を初期化します。
        /// </summary>
        private void InitializeMenu()
        {
            // Each Edit item's Tag records the EnabledOperationType flags, combined with |, under
            // which it belongs. ChangeToolButtons later passes a single state to ChangeEnabled on
            // these same items.
            this.EditAddtoolStripMenuItem.Tag = (EnabledOperationType.ActiveSheetWindow | EnabledOperationType.SheetSelectionCell | EnabledOperationType.SheetSelectionSingleRow | EnabledOperationType.SheetSelectionMultiRow);
            this.EditCutToolStripMenuItem.Tag = (EnabledOperationType.SheetSelectionCell);
            this.EditCopyToolStripMenuItem.Tag = (EnabledOperationType.ActiveSheetWindow | EnabledOperationType.SheetSelectionCell);
            this.EditPasteToolStripMenuItem.Tag = EnabledOperationType.SheetSelectionCell;
            this.EditDeleteToolStripMenuItem.Tag = EnabledOperationType.SheetSelectionSingleRow | EnabledOperationType.SheetSelectionMultiRow;
            this.EditRowCopyToolStripMenuItem.Tag = EnabledOperationType.SheetSelectionSingleRow;
            this.EditRowMultiCopyToolStripMenuItem.Tag = EnabledOperationType.SheetSelectionSingleRow;
            this.EditIncrementToolStripMenuItem.Tag = EnabledOperationType.SheetSelectionCell;
            this.EditDecrementToolStripMenuItem.Tag = EnabledOperationType.SheetSelectionCell;
            // Walks the Edit drop-down in designer order to build the context menu.
            // BindableToolStripMenuItem entries are cloned, separators are recreated, and items of
            // any other type are skipped.
            foreach (var clone in this.EditToolStripMenuItem.DropDownItems)
            {
                // コンテキストメニューにコピー
                if (clone is BindableToolStripMenuItem)
                {
                    BindableToolStripMenuItem bindClone = (BindableToolStripMenuItem)clone;
                    BindableToolStripMenuItem context = bindClone.Clone();
                    this.ModelContextMenuStrip.Items.Add(context);
                    // The clone's Enabled follows the original's Enabled. With
                    // DataSourceUpdateMode.Never, changes never flow back from the clone.
                    context.DataBindings.Add("Enabled", bindClone, DataSourceUpdateMode.Never);
                    context.Click += (s, e) =>
                    {
                        // Clicks are forwarded to the original item, so the handlers are attached
                        // only once, to the main menu items, and the context menu runs exactly the
                        // same code.
                        bindClone.PerformClick();
                    };

                    continue;
                }

                if (clone is ToolStripSeparator)
                {
                    // A fresh separator is created because one ToolStripItem instance can sit in
                    // only one strip, and adding it here would remove it from the Edit menu.
                    this.ModelContextMenuStrip.Items.Add(new ToolStripSeparator());
                }
            }


            // ツールボタンの初期化
            new[]
            {
                new { Button = this.SaveToolStripButton, Menu = this.FileSaveToolStripMenuItem },
                new { Button = this.AddToolStripButton, Menu = this.EditAddtoolStripMenuItem },
                new { Button = this.DeleteToolStripButton, Menu = this.EditDeleteToolStripMenuItem },
                new { Button = this.RowCopyToolStripButton, Menu = this.EditRowCopyToolStripMenuItem },
                new { Button = this.RowMultiCopyToolStripButton, Menu = this.EditRowMultiCopyToolStripMenuItem }
            }.Iterate(set =>
            {
                // Each toolbar button copies the Enabled state of its menu item and re-raises that
                // item's click. Enabling or disabling a menu item is therefore enough to control
                // both.
                set.Button.DataBindings.Add("Enabled", set.Menu, DataSourceUpdateMode.Never);
                set.Button.Click += (s, e) =>
                {
                    set.Menu.PerformClick();
                };
            });

            // With no argument, the state defaults to EnabledOperationType.Normal, which sets the
            // starting enablement of the Edit items.
            this.ChangeToolButtons();

            // Nothing has been edited yet, so the Save item and its toolbar button start disabled.
            this.IsSaved = true;
        }

        /// <summary>
        /// ツールボタンの有効か無効かを設定します。
        /// </summary>
        /// <param name="type">基本となる状態を指定します。</param>
        private void ChangeToolButtons(EnabledOperationType type = EnabledOperationType.Normal)
        {
            // 先ずはツールの一式を変更
            new ToolStripItem[] {
                this.EditAddtoolStripMenuItem,

                this.EditCutToolStripMenuItem,
                this.EditCopyToolStripMenuItem,
                this.EditPasteToolStripMenuItem,

                this.EditDeleteToolStripMenuItem,

                this.EditRowCopyToolStripMenuItem,
                this.EditRowMultiCopyToolStripMenuItem,

                this.EditIncrementToolStripMenuItem,
                this.EditDecrementToolStripMenuItem

            }.Iterate(b =>
            {
                // The same state is applied to all nine Edit items; the toolbar buttons follow
                // through their bindings.
                b.ChangeEnabled(type);
            });
        }


        private void Read()
        {
            this.WaitingAction(() =>
            {
                // Replaces the form's collection with a freshly read one. The tree receives that
                // same instance rather than a separate one.
                this.Equipments = new ModelEditManager().Read();

                this.ModelTreeView.Equipments = Equipments;
                this.ModelTreeView.SetValue("");

                // Data that was just loaded counts as saved, which disables Save until the first
                // edit.
                this.IsSaved = true;
            }, true, true);
        }

        private ModelEditorChildWindow GetChildWindow(string childTag)
        {
            // Matches child windows by the string form of their Tag, ignoring case. The as-cast
            // yields null when there is no match or when the match is not a
            // ModelEditorChildWindow.
            return this.MdiChildren.FirstOrDefault(c => childTag.Equals(c.Tag.ToString(), StringComparison.OrdinalIgnoreCase)) as ModelEditorChildWindow;
        }
        #endregion

        #region デザイナー

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.MenuStrip BaseMenuStrip;
        private System.Windows.Forms.ToolStrip BaseToolStrip;
        private BindableToolStripMenuItem FileToolStripMenuItem;
        private BindableToolStripMenuItem EditToolStripMenuItem;
        private BindableToolStripMenuItem HelpToolStripMenuItem;
        private BindableToolStripMenuItem FileSaveToolStripMenuItem;
        private BindableToolStripMenuItem EditAddtoolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator EditToolStripSeparator1;
        private BindableToolStripMenuItem EditCutToolStripMenuItem;
        private BindableToolStripMenuItem EditCopyToolStripMenuItem;
        private BindableToolStripMenuItem EditPasteToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator EditToolStripSeparator2;
        private BindableToolStripMenuItem EditDeleteToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator EditToolStripSeparator3;
        private BindableToolStripMenuItem EditRowCopyToolStripMenuItem;
        private BindableToolStripMenuItem EditRowMultiCopyToolStripMenuItem;
        private System.Windows.Forms.ToolStripSeparator EditToolStripSeparator4;
        private BindableToolStripMenuItem EditIncrementToolStripMenuItem;
        private BindableToolStripMenuItem EditDecrementToolStripMenuItem;
        private BindableToolStripMenuItem HelpVersionToolStripMenuItem;
        private BindableToolStripButton SaveToolStripButton;
        private System.Windows.Forms.ToolStripSeparator MainToolStripSeparator1;
        private BindableToolStripButton AddToolStripButton;
        private System.Windows.Forms.ToolStripSeparator MainToolStripSeparator2;
        private BindableToolStripButton DeleteToolStripButton;
        private System.Windows.Forms.ToolStripSeparator MainToolStripSeparator3;
        private BindableToolStripButton RowCopyToolStripButton;
        private BindableToolStripButton RowMultiCopyToolStripButton;
        /// <summary>
        /// Docked on the left and created disabled by the designer. The TreeSplitter next to it
        /// resizes it, and its MinSize and MinExtra are both 100 pixels.
        /// </summary>
        private ModelTreeView ModelTreeView;
        private System.Windows.Forms.Splitter TreeSplitter;
        private System.Windows.Forms.ToolStripSeparator FileToolStripSeparator1;
        private BindableToolStripMenuItem FileCloseToolStripMenuItem;
        private System.Windows.Forms.ContextMenuStrip ModelContextMenuStrip;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is disposed here. The context menu strip was created
            // with that container, so it is released with it.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The order in which items are added to the Edit drop-down below also fixes the order of
        /// the context menu, because InitializeMenu copies that list item by item. IsMdiContainer
        /// makes the child sheets open inside this window.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.BaseMenuStrip = new System.Windows.Forms.MenuStrip();
            this.FileToolStripMenuItem = new BindableToolStripMenuItem();
            this.FileSaveToolStripMenuItem = new BindableToolStripMenuItem();
            this.FileToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.FileCloseToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditAddtoolStripMenuItem = new BindableToolStripMenuItem();
            this.EditToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.EditCutToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditCopyToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditPasteToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.EditDeleteToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.EditRowCopyToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditRowMultiCopyToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.EditIncrementToolStripMenuItem = new BindableToolStripMenuItem();
            this.EditDecrementToolStripMenuItem = new BindableToolStripMenuItem();
            this.HelpToolStripMenuItem = new BindableToolStripMenuItem();
            this.HelpVersionToolStripMenuItem = new BindableToolStripMenuItem();
            this.BaseToolStrip = new System.Windows.Forms.ToolStrip();
            this.SaveToolStripButton = new BindableToolStripButton();
            this.MainToolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.AddToolStripButton = new BindableToolStripButton();
            this.MainToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.DeleteToolStripButton = new BindableToolStripButton();
            this.MainToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.RowCopyToolStripButton = new BindableToolStripButton();
            this.RowMultiCopyToolStripButton = new BindableToolStripButton();
            this.ModelTreeView = new ModelTreeView();
            this.TreeSplitter = new System.Windows.Forms.Splitter();
            this.ModelContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.BaseMenuStrip.SuspendLayout();
            this.BaseToolStrip.SuspendLayout();
            this.SuspendLayout();
            // 
            // BaseMenuStrip
            // 
            this.BaseMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.FileToolStripMenuItem,
                this.EditToolStripMenuItem,
                this.HelpToolStripMenuItem});
            this.BaseMenuStrip.Location = new System.Drawing.Point(0, 0);
            this.BaseMenuStrip.Name = "BaseMenuStrip";
            this.BaseMenuStrip.Size = new System.Drawing.Size(697, 26);
            this.BaseMenuStrip.TabIndex = 1;
            this.BaseMenuStrip.Text = "menuStrip1";
            // 
            // FileToolStripMenuItem
            // 
            this.FileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.FileSaveToolStripMenuItem,
                this.FileToolStripSeparator1,
                this.FileCloseToolStripMenuItem});
            this.FileToolStripMenuItem.Name = "FileToolStripMenuItem";
            this.FileToolStripMenuItem.Size = new System.Drawing.Size(37, 22);
            this.FileToolStripMenuItem.Text = "file";
            // 
            // FileSaveToolStripMenuItem
            // 
            this.FileSaveToolStripMenuItem.Image = Properties.Resources.Save16;
            this.FileSaveToolStripMenuItem.Name = "FileSaveToolStripMenuItem";
            this.FileSaveToolStripMenuItem.Size = new System.Drawing.Size(105, 22);
            this.FileSaveToolStripMenuItem.Text = "save";
            // 
            // FileToolStripSeparator1
            // 
            this.FileToolStripSeparator1.Name = "FileToolStripSeparator1";
            this.FileToolStripSeparator1.Size = new System.Drawing.Size(102, 6);
            // 
            // FileCloseToolStripMenuItem
            // 
            this.FileCloseToolStripMenuItem.Image = Properties.Resources.Exit;
            this.FileCloseToolStripMenuItem.Name = "FileCloseToolStripMenuItem";
            this.FileCloseToolStripMenuItem.Size = new System.Drawing.Size(105, 22);
            this.FileCloseToolStripMenuItem.Text = "close";
            // 
            // EditToolStripMenuItem
            // 
            this.EditToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.EditAddtoolStripMenuItem,
                this.EditToolStripSeparator1,
                this.EditCutToolStripMenuItem,
                this.EditCopyToolStripMenuItem,
                this.EditPasteToolStripMenuItem,
                this.EditToolStripSeparator2,
                this.EditDeleteToolStripMenuItem,
                this.EditToolStripSeparator3,
                this.EditRowCopyToolStripMenuItem,
                this.EditRowMultiCopyToolStripMenuItem,
                this.EditToolStripSeparator4,
                this.EditIncrementToolStripMenuItem,
                this.EditDecrementToolStripMenuItem});
            this.EditToolStripMenuItem.Name = "EditToolStripMenuItem";
            this.EditToolStripMenuItem.Size = new System.Drawing.Size(42, 22);
            this.EditToolStripMenuItem.Text = "edit";
            // 
            // EditAddtoolStripMenuItem
            // 
            this.EditAddtoolStripMenuItem.Image = Properties.Resources.Add16;
            this.EditAddtoolStripMenuItem.Name = "EditAddtoolStripMenuItem";
            this.EditAddtoolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditAddtoolStripMenuItem.Text = "add";
            // 
            // EditToolStripSeparator1
            // 
            this.EditToolStripSeparator1.Name = "EditToolStripSeparator1";
            this.EditToolStripSeparator1.Size = new System.Drawing.Size(160, 6);
            // 
            // EditCutToolStripMenuItem
            // 
            this.EditCutToolStripMenuItem.Name = "EditCutToolStripMenuItem";
            this.EditCutToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditCutToolStripMenuItem.Text = "cut";
            // 
            // EditCopyToolStripMenuItem
            // 
            this.EditCopyToolStripMenuItem.Name = "EditCopyToolStripMenuItem";
            this.EditCopyToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditCopyToolStripMenuItem.Text = "copy";
            // 
            // EditPasteToolStripMenuItem
            // 
            this.EditPasteToolStripMenuItem.Name = "EditPasteToolStripMenuItem";
            this.EditPasteToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditPasteToolStripMenuItem.Text = "paste";
            // 
            // EditToolStripSeparator2
            // 
            this.EditToolStripSeparator2.Name = "EditToolStripSeparator2";
            this.EditToolStripSeparator2.Size = new System.Drawing.Size(160, 6);
            // 
            // EditDeleteToolStripMenuItem
            // 
            this.EditDeleteToolStripMenuItem.Image = Properties.Resources.Delete16;
            this.EditDeleteToolStripMenuItem.Name = "EditDeleteToolStripMenuItem";
            this.EditDeleteToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditDeleteToolStripMenuItem.Text = "delete";
            // 
            // EditToolStripSeparator3
            // 
            this.EditToolStripSeparator3.Name = "EditToolStripSeparator3";
            this.EditToolStripSeparator3.Size = new System.Drawing.Size(160, 6);
            // 
            // EditRowCopyToolStripMenuItem
            // 
            this.EditRowCopyToolStripMenuItem.Image = Properties.Resources.Copy16;
            this.EditRowCopyToolStripMenuItem.Name = "EditRowCopyToolStripMenuItem";
            this.EditRowCopyToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditRowCopyToolStripMenuItem.Text = "row copy";
            // 
            // EditRowMultiCopyToolStripMenuItem
            // 
            this.EditRowMultiCopyToolStripMenuItem.Image = Properties.Resources.MultiCopy16;
            this.EditRowMultiCopyToolStripMenuItem.Name = "EditRowMultiCopyToolStripMenuItem";
            this.EditRowMultiCopyToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditRowMultiCopyToolStripMenuItem.Text = "row multi copy";
            // 
            // EditToolStripSeparator4
            // 
            this.EditToolStripSeparator4.Name = "EditToolStripSeparator4";
            this.EditToolStripSeparator4.Size = new System.Drawing.Size(160, 6);
            // 
            // EditIncrementToolStripMenuItem
            // 
            this.EditIncrementToolStripMenuItem.Name = "EditIncrementToolStripMenuItem";
            this.EditIncrementToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditIncrementToolStripMenuItem.Text = "increment";
            // 
            // EditDecrementToolStripMenuItem
            // 
            this.EditDecrementToolStripMenuItem.Name = "EditDecrementToolStripMenuItem";
            this.EditDecrementToolStripMenuItem.Size = new System.Drawing.Size(163, 22);
            this.EditDecrementToolStripMenuItem.Text = "decrement";
            // 
            // HelpToolStripMenuItem
            // 
            this.HelpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.HelpVersionToolStripMenuItem});
            this.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem";
            this.HelpToolStripMenuItem.Size = new System.Drawing.Size(44, 22);
            this.HelpToolStripMenuItem.Text = "help";
            // 
            // HelpVersionToolStripMenuItem
            // 
            this.HelpVersionToolStripMenuItem.Name = "HelpVersionToolStripMenuItem";
            this.HelpVersionToolStripMenuItem.Size = new System.Drawing.Size(118, 22);
            this.HelpVersionToolStripMenuItem.Text = "version";
            // 
            // BaseToolStrip
            // 
            this.BaseToolStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.SaveToolStripButton,
                this.MainToolStripSeparator1,
                this.AddToolStripButton,
                this.MainToolStripSeparator2,
                this.DeleteToolStripButton,
                this.MainToolStripSeparator3,
                this.RowCopyToolStripButton,
                this.RowMultiCopyToolStripButton});
            this.BaseToolStrip.Location = new System.Drawing.Point(0, 26);
            this.BaseToolStrip.Name = "BaseToolStrip";
            this.BaseToolStrip.Size = new System.Drawing.Size(697, 25);
            this.BaseToolStrip.TabIndex = 2;
            this.BaseToolStrip.Text = "toolStrip1";
            // 
            // SaveToolStripButton
            // 
            this.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.SaveToolStripButton.Image = Properties.Resources.Save16;
            this.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.SaveToolStripButton.Name = "SaveToolStripButton";
            this.SaveToolStripButton.Size = new System.Drawing.Size(23, 22);
            this.SaveToolStripButton.Text = "save";
            // 
            // MainToolStripSeparator1
            // 
            this.MainToolStripSeparator1.Name = "MainToolStripSeparator1";
            this.MainToolStripSeparator1.Size = new System.Drawing.Size(6, 25);
            // 
            // AddToolStripButton
            // 
            this.AddToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.AddToolStripButton.Image = Properties.Resources.Add16;
            this.AddToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.AddToolStripButton.Name = "AddToolStripButton";
            this.AddToolStripButton.Size = new System.Drawing.Size(23, 22);
            this.AddToolStripButton.Text = "add";
            // 
            // MainToolStripSeparator2
            // 
            this.MainToolStripSeparator2.Name = "MainToolStripSeparator2";
            this.MainToolStripSeparator2.Size = new System.Drawing.Size(6, 25);
            // 
            // DeleteToolStripButton
            // 
            this.DeleteToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.DeleteToolStripButton.Image = Properties.Resources.Delete16;
            this.DeleteToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.DeleteToolStripButton.Name = "DeleteToolStripButton";
            this.DeleteToolStripButton.Size = new System.Drawing.Size(23, 22);
            this.DeleteToolStripButton.Text = "delete";
            // 
            // MainToolStripSeparator3
            // 
            this.MainToolStripSeparator3.Name = "MainToolStripSeparator3";
            this.MainToolStripSeparator3.Size = new System.Drawing.Size(6, 25);
            // 
            // RowCopyToolStripButton
            // 
            this.RowCopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.RowCopyToolStripButton.Image = Properties.Resources.Copy16;
            this.RowCopyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.RowCopyToolStripButton.Name = "RowCopyToolStripButton";
            this.RowCopyToolStripButton.Size = new System.Drawing.Size(23, 22);
            this.RowCopyToolStripButton.Text = "row copy";
            // 
            // RowMultiCopyToolStripButton
            // 
            this.RowMultiCopyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.RowMultiCopyToolStripButton.Image = Properties.Resources.MultiCopy16;
            this.RowMultiCopyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.RowMultiCopyToolStripButton.Name = "RowMultiCopyToolStripButton";
            this.RowMultiCopyToolStripButton.Size = new System.Drawing.Size(23, 22);
            this.RowMultiCopyToolStripButton.Text = "row multi copy";
            // 
            // ModelTreeView
            // 
            this.ModelTreeView.Dock = System.Windows.Forms.DockStyle.Left;
            this.ModelTreeView.Enabled = false;
            this.ModelTreeView.Equipments = null;
            this.ModelTreeView.Font = new System.Drawing.Font("Meiryo UI", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ModelTreeView.HideSelection = false;
            this.ModelTreeView.Location = new System.Drawing.Point(0, 51);
            this.ModelTreeView.MessageManager = null;
            this.ModelTreeView.Name = "ModelTreeView";
            this.ModelTreeView.Size = new System.Drawing.Size(250, 365);
            this.ModelTreeView.TabIndex = 4;
            // 
            // TreeSplitter
            // 
            this.TreeSplitter.Location = new System.Drawing.Point(250, 51);
            this.TreeSplitter.MinExtra = 100;
            this.TreeSplitter.MinSize = 100;
            this.TreeSplitter.Name = "TreeSplitter";
            this.TreeSplitter.Size = new System.Drawing.Size(3, 365);
            this.TreeSplitter.TabIndex = 5;
            this.TreeSplitter.TabStop = false;
            // 
            // ModelContextMenuStrip
            // 
            this.ModelContextMenuStrip.Name = "ModelContextMenuStrip";
            this.ModelContextMenuStrip.Size = new System.Drawing.Size(153, 26);
            // 
            // ModelEditorMainWindow
            // 
            this.ClientSize = new System.Drawing.Size(697, 416);
            this.Controls.Add(this.TreeSplitter);
            this.Controls.Add(this.ModelTreeView);
            this.Controls.Add(this.BaseToolStrip);
            this.Controls.Add(this.BaseMenuStrip);
            this.IsMdiContainer = true;
            this.MinimumSize = new System.Drawing.Size(600, 400);
            this.Name = "ModelEditorMainWindow";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.BaseMenuStrip.ResumeLayout(false);
            this.BaseMenuStrip.PerformLayout();
            this.BaseToolStrip.ResumeLayout(false);
            this.BaseToolStrip.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
