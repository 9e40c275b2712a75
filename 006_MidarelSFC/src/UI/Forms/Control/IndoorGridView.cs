/*
 * Edits the list of indoor unit settings in an Infragistics grid whose data source is an array of
 * IndoorViewModel, one per IndoorSetting returned by Settings.GetIndoors(). The editing commands
 * (Add, Insert, Copy, MultiCopy, Remove, Up, Down) change Settings.ZoneSetting and then call
 * UpdateDataSource. UpdateDataSource renumbers ModelIDs and UniqueIDs, rebuilds every view model,
 * and reapplies each row's input ranges and enabled cells. Grid_BeforeCellUpdate checks a value
 * and can cancel it, and Grid_AfterCellUpdate then carries the change into dependent settings.
 * BeforeParnetID is the only state passed between those two handlers and is reset to 0 after every
 * update. Initialize prepares lists, captions and limits, and SetValue then fills the grid.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.Common.Util;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 室内計画編集コントロールです
    /// </summary>
    public partial class IndoorGridView : AbstractGridView
    {
        /// <summary>
        /// Designer container owning the binding source and the context menu; Dispose releases it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The grid returned by Grid; every handler and command reaches it through that property.
        /// </summary>
        private BasicGrid IndoorGrid;
        /// <summary>
        /// Typed as IndoorViewModel so the designer can lay out the columns; UpdateDataSource later
        /// replaces the grid's DataSource with a plain array.
        /// </summary>
        private System.Windows.Forms.BindingSource IndoorViewModelBindingSource;
        /// <summary>
        /// One of the hidden numeric editors that UpdateInputRange assigns to a row's LineAddress
        /// cell; this one allows 1 to 28 with a two-digit mask.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor MultiAddressLegacyNumericEditor;
        /// <summary>
        /// LineAddress editor for custom units without TCC-Link, allowing 1 to 30.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor CustomAddressLegacyNumericEditor;
        /// <summary>
        /// LineAddress editor for general units without TCC-Link; its MinValue and MaxValue are
        /// both 31, so UpdateInputRange also disables the cell.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor GeneralAddressLegacyNumericEditor;
        /// <summary>
        /// Column-level editor for LineAddress set in the designer (1 to 32); it resolves for any
        /// row whose cell editor UpdateInputRange leaves null.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor DefaultAddressNumericEditor;
        /// <summary>
        /// Header button that toggles the sort direction of the hidden "No" column through
        /// SwitchSortForNo.
        /// </summary>
        private System.Windows.Forms.Button SortNoButton;
        /// <summary>
        /// Attached to the grid by Initialize, detached while a cell is in edit mode and reattached
        /// when editing ends.
        /// </summary>
        private System.Windows.Forms.ContextMenuStrip IndoorContextMenuStrip;
        private System.Windows.Forms.ToolStripMenuItem ContextCellCopyToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem ContextCellIncrementToolStripMenuItem;
        /// <summary>
        /// TCC-Link multi editor: same 1 to 28 range as the legacy one but with a three-digit mask.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor MultiAddressNumericEditor;
        /// <summary>
        /// TCC-Link custom editor, and also the editor for air-to-water heat pumps, allowing 1 to
        /// 128.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor CustomAddressNumericEditor;
        /// <summary>
        /// TCC-Link general editor allowing 31 to 128.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor GeneralAddressNumericEditor;
        /// <summary>
        /// Editor for custom and generic RAC units; fixed at 29, so the cell is disabled when it is
        /// used.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor RacAddressNumericEditor;

        /// <summary>
        /// 室内計画設定一覧コントロールを取得します
        /// </summary>
        /// <value>一覧の室内計画コントロール</value>
        public override BasicGrid Grid => IndoorGrid;


        #region プロパティ

        /// <summary>
        /// アクティブな行から枝管に接続する現在の室内数を取得します
        /// </summary>
        /// <value>枝管に接続する現在の室内数</value>
        /// <remarks>グリッドのアクティブな行から次のように室内数をカウントします。
        /// サブシステムは無視
        /// 集合アドレスは室内数カウント
        /// 時間設定は無視
        /// ソフトMはサブクール室内を無視
        /// </remarks>
        public int LinkNowConnectsFromActiveRow
        {
            // Reads the active row's Address (null counts as address 0) and asks Settings how many
            // indoors sit on it; with no active row, Grid.ActiveRow is null and the getter throws.
            get { return Settings.GetIndoorCount(SourceItems[Grid.ActiveRow.ListIndex].Address ?? 0); }
        }

        /// <summary>
        /// アクティブな行から枝管に接続する残りの室内数を取得します
        /// </summary>
        /// <value>枝管に接続する室内残り数</value>
        /// <remarks>グリッドのアクティブな行から次のように室内数をカウントします。
        /// サブシステムは無視
        /// 集合アドレスは室内数カウント
        /// 時間設定は無視
        /// ソフトMはサブクール室内を無視
        /// </remarks>
        public int LinkRemainConnectsFromActiveRow
        {
            // Example: same-line limit 8, 3 units on this line, total limit 64 and 60 units in
            // total gives 8 - 3 - (64 - 60) = 1, passed through WithInLower(0), and the getter
            // returns 8 - 1 = 7.
            get
            {
                // 枝管の余り計算
                int remain = ConstUtility.GetIndoorMaxSameLine(Settings) - LinkNowConnectsFromActiveRow - (ConstUtility.GetMaxIndoor(Settings, false) - Settings.GetIndoorCount(false));
                remain  = remain.WithInLower(0);

                //現状値を返します
                return ConstUtility.GetIndoorMaxSameLine(Settings) - remain;
            }
        }

        /// <summary>
        /// 「室内番号」の列が昇順かどうか
        /// </summary>
        /// <value>「室内番号」の列が昇順であれば、Trueを返します</value>
        public bool IsColumnNoSortAscending
        {
            // A None or Descending indicator both read as false here.
            get { return Grid.GetColumn("No").SortIndicator == SortIndicator.Ascending; }
        }

        /// <summary>
        /// ビューモデルを取得します
        /// </summary>
        /// <value>ビューモデル</value>
        private IndoorViewModel[] SourceItems
        {
            // Falls back to an empty array while the grid is still bound to the designer's binding
            // source; every handler indexes this array with a row's ListIndex.
            get { return (Grid.DataSource as IndoorViewModel[]) ?? new IndoorViewModel[0]; }
        }

        /// <summary>
        /// 処理前の親機番号
        /// </summary>
        private int BeforeParnetID { get; set; }

        /// <summary>
        /// －前回入力されたマウスボタン
        /// <para>右クリック時にセルクリック処理を行わないために使用</para>
        /// </summary>
        private MouseButtons LastMouseButton { get; set; }

        #endregion


        /// <summary>
        /// Model-name lookups that found a match in the equipment table; entries are added but
        /// never removed by this class, and names that found no match are searched again each time.
        /// </summary>
        private Dictionary<string, IndoorSetting> IndoorCache = new Dictionary<string, IndoorSetting>();


        /// <summary>
        /// プロパティを指定して、新しいインスタンスを初期化します
        /// </summary>
        public IndoorGridView()
        {
            // Controls must exist before the handlers below can be attached.
            InitializeComponent();

            // Without a grid there is nothing to wire, so the constructor stops after building the
            // components.
            if (Grid == null) return;

            // Gridのイベント登録
            Grid.MouseDown += new MouseEventHandler(Grid_MouseDown);
            // MouseDown and MouseUp bracket each click so Grid_ClickCell can tell which button
            // caused it.
            Grid.MouseUp += new MouseEventHandler(Grid_MouseUp);
            Grid.ClickCell += new ClickCellEventHandler(Grid_ClickCell);
            // BeforeCellUpdate validates and may cancel; AfterCellUpdate then applies the side
            // effects of an accepted value.
            Grid.BeforeCellUpdate += new BeforeCellUpdateEventHandler(Grid_BeforeCellUpdate);
            Grid.AfterCellUpdate += new CellEventHandler(Grid_AfterCellUpdate);
            Grid.AfterSelectChange += new AfterSelectChangeEventHandler(Grid_AfterSelectChange);
            // The edit-mode pair detaches and reattaches the context menu around each edit.
            Grid.BeforeEnterEditMode += new CancelEventHandler(Grid_BeforeEnterEditMode);
            Grid.BeforeExitEditMode += new BeforeExitEditModeEventHandler(Grid_BeforeExitEditMode);
            Grid.AfterExitEditMode += new EventHandler(Grid_AfterExitEditMode);
            Grid.AfterSortChange += new BandEventHandler(Grid_AfterSortChange);
            Grid.KeyDown += new KeyEventHandler(Grid_KeyDown);
            // Leaving the grid ends any open edit, so a typed value is committed into the model
            // before another control acts on it.
            Grid.LostFocus += (_, __) => { Grid.PerformAction(UltraGridAction.ExitEditMode); };

            // Each click flips the "No" column between ascending and descending.
            SortNoButton.Click += (_, __) => { SwitchSortForNo(); };

            // 右クリックメニューのイベント登録
            ContextCellCopyToolStripMenuItem.Click += (_, __) => { CopyValueFromTopCell(); };
            // Both menu items work on the selected cells, taking the top cell of each column as
            // the source.
            ContextCellIncrementToolStripMenuItem.Click += (_, __) => { IncrementValueFromTopCell(); };
        }

        #region イベント

        /// <summary>
        /// IndoorControlが変更されたことを通知します
        /// </summary>
        public event EventHandler ControlIndoorCategoryChanged;

        /// <summary>
        /// IndoorControlが変更されたことを通知します
        /// </summary>
        private void OnControlIndoorCategoryChanged()
        {
            // Raised after model, address or control-mode changes that may affect other screens'
            // control settings.
            ControlIndoorCategoryChanged?.Invoke(this, new EventArgs());
        }

        #endregion

        #region グリッドでボタンやGUI変更したときのイベント


        /// <summary>
        /// Remembers the pressed button until MouseUp; Grid_ClickCell reads it to ignore right
        /// clicks.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822", Justification="WinForms デザイナー")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                LastMouseButton = e.Button;
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822", Justification="WinForms デザイナー")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_MouseUp(object sender, MouseEventArgs e)
        {
            try
            {
                // Clearing the button here means a later click is only treated as right-click
                // while the right button is actually down.
                LastMouseButton = MouseButtons.None;
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// A left click on a ModelName cell selects just that cell and raises the base cell-click
        /// event carrying the row's IndoorSetting; clicks on other columns or with the right button
        /// do nothing.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_ClickCell(object sender, ClickCellEventArgs e)
        {
            try
            {
                if (!e.Cell.Column.Key.IsKeyword("ModelName")) return;
                else if (LastMouseButton == MouseButtons.Right) return;
                // Runs the base edit-mode check first; an OperationCanceledException from this
                // handler is swallowed without a message, unlike other exceptions.
                ValidateEditMode();
                // Row and cell selections are cleared so that only the clicked cell remains
                // selected.
                Grid.Selected.Rows.Clear();
                Grid.Selected.Cells.Clear();
                Grid.ActiveCell = e.Cell;
                e.Cell.Selected = true;
                // Passes the setting behind the clicked row, found through its ListIndex in
                // SourceItems.
                base.OnCellClick(new SelectRowDataEventArgs(SourceItems[e.Cell.Row.ListIndex].GetSetting()));
            }
            catch (OperationCanceledException) { }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// Recomputes which toolbar operations and context-menu items apply to the new selection.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
        {
            try
            {
                // コンテキストメニュー有効無効処理
                IEnumerable<UltraGridRow> selectItem = Grid.GetSelectedRows();
                // True only when exactly one row is selected and it allows editing.
                bool IsFirstSelected = selectItem.Any() && selectItem.Skip(1).IsEmpty() && selectItem.All(r => r.IsAllowEdit());
                // True when two or more rows are selected and all allow editing; if any selected
                // row is read-only, both flags are false and the result falls to
                // GridSelectionCell.
                bool IsFollowSelected = selectItem.Skip(1).Any() && selectItem.All(r => r.IsAllowEdit());

                // Data行の最終VisibleIndexを取得する
                int LastRowIndex = Grid.GetDataRows().Max(r => r.VisibleIndex);
                // 表示行範囲選択かつ先頭行を含む場合
                bool IsVisibleTopRow = selectItem.Any(r => r.VisibleIndex == 0);
                // 表示行範囲選択かつ最終行を含む場合
                bool IsVisibleBottomRow = selectItem.Any(r => r.VisibleIndex == LastRowIndex);


                // Multi-row cases are tested before single-row ones, and "top and bottom" before
                // either alone; for example, selecting both rows of a two-row grid gives
                // GridSelectionCellRowsFollowAll.
                EnabledOperationType enabledOperationType =
                    IsFollowSelected && IsVisibleTopRow && IsVisibleBottomRow ? EnabledOperationType.GridSelectionCellRowsFollowAll :
                    IsFollowSelected && IsVisibleTopRow ? EnabledOperationType.GridSelectionCellRowsFollowTop :
                    IsFollowSelected && IsVisibleBottomRow ? EnabledOperationType.GridSelectionCellRowsFollowBottom :
                    IsFollowSelected ? EnabledOperationType.GridSelectionCellRowsFollow :
                    IsFirstSelected && IsVisibleTopRow && IsVisibleBottomRow ? EnabledOperationType.GridSelectionCellRowFirstAll :
                    IsFirstSelected && IsVisibleTopRow ? EnabledOperationType.GridSelectionCellRowFirstTop :
                    IsFirstSelected && IsVisibleBottomRow ? EnabledOperationType.GridSelectionCellRowFirstBottom :
                    IsFirstSelected ? EnabledOperationType.GridSelectionCellRowFirst :
                                EnabledOperationType.GridSelectionCell;

                // After the operation state is sent, copy is enabled only when no whole row is
                // selected and some column has two or more selected cells; increment also requires
                // that none of those columns is a drop-down or the ModelName column.
                OnGridOperation(new GridOperationEventArgs(enabledOperationType));

                // グリッドコンテキストメニュー有効化処理
                // 行選択でなく、同じ列で複数セルが選択されている場合にコピーを有効にする
                ContextCellCopyToolStripMenuItem.Enabled = !(IsFirstSelected || IsFollowSelected)
                    && !Grid.GetSelectedCells().GroupBy(c => c.Column.Index).All(g => g.Skip(1).IsEmpty());

                // ドロップダウン列・形名列が含まれる場合は増分を行わない
                ContextCellIncrementToolStripMenuItem.Enabled = ContextCellCopyToolStripMenuItem.Enabled
                    && !Grid.GetSelectedCells().GroupBy(c => c.Column.Index).Select(g => Grid.GetColumn(g.Key))
                        .Any(c => c.Style == ColumnStyle.DropDownList
                               || c.Style == ColumnStyle.DropDownValidate
                               || c.Key.IsKeyword("ModelName"));
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }


        /// <summary>
        /// Validates ParentID, LineAddress and UnitName before the grid commits them; setting
        /// e.Cancel keeps the old value.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                // ParentID rules: a value set while IsRunning or a DBNull is accepted unchecked,
                // resetting a positive value to 0 is accepted, pointing a unit at itself is
                // rejected, and the new parent must be a multi parent unit on the same server.
                if (e.Cell.Column.Key.IsKeyword("ParentID"))
                {
                    // Changes made by this control's own update code skip the checks.
                    if (IsRunning) return;
                    if (Convert.IsDBNull(e.NewValue)) return;

                    // The row's view model gives the unit number (No) compared with the typed
                    // parent number.
                    IndoorViewModel item = SourceItems[e.Cell.Row.ListIndex];

                    int newValue = Convert.ToInt32(e.NewValue);
                    int oldValue = Convert.ToInt32(e.Cell.Value);

                    // 入力値を0に戻す場合は未検査
                    if (newValue == 0 && oldValue > 0) return;

                    // 自分自身を親機に指定した場合はエラー
                    if (item.No == newValue) //室内No
                    {
                        // 入力した値と元データが一緒の場合。
                        ShowMessage(MessageID.E_SFC2319, MessageBoxIcon.Exclamation, item.No);

                        // 入力をキャンセルする
                        e.Cancel = true;

                        return;
                    }

                    // 上記以外の場合
                    if (!Settings.GetIndoors().Any(s =>
                            s.IsMulti
                            && s.IsParent
                            && s.Server == item.GetSetting().Server
                            && s.ModelID == newValue))
                    {
                        // 指定した室内の値は親機である必要があります。
                        ShowMessage(MessageID.E_SFC2318, MessageBoxIcon.Exclamation, newValue);

                        // 入力をキャンセルする
                        e.Cancel = true;

                        // When the check passes but other units already name this row as their
                        // parent, the user must confirm, because this row is about to become a
                        // child.
                        return;
                    }

                    //表示対象行を親機としている行が存在した場合の確認表示
                    if (Settings.GetIndoors().Any(s => s.ParentID == item.No))
                    {
                        //確認でOK以外の場合
                        if (ShowConfirmMessage(MessageID.I_SFC1210, MessageBoxIcon.Question) != DialogResult.OK)
                        {
                            e.Cancel = true;
                            return;
                        }
                    }

                    // Handed to Grid_AfterCellUpdate, which needs the old parent to inherit its
                    // settings; that handler resets it to 0.
                    BeforeParnetID = oldValue;
                }
                else if (e.Cell.Column.Key.IsKeyword("LineAddress"))
                {
                    // Any text that does not parse as an int is rejected, including a null value,
                    // since TryParse(null) fails.
                    int lineAddress;
                    if (!int.TryParse(e.NewValue?.ToString(), out lineAddress))
                    {
                        // 室内機アドレスは数値を入力してください
                        ShowMessage(MessageID.E_SFC2801, MessageBoxIcon.Asterisk);
                        e.Cancel = true;
                    }
                }
                else if (e.Cell.Column.Key.IsKeyword("UnitName"))
                {
                    // An empty or null name is accepted, so the name can be cleared.
                    if (string.IsNullOrEmpty(e.NewValue?.ToString())) return;

                    // A name made only of spaces, such as "   ", is rejected with the column
                    // caption in the message.
                    if (string.IsNullOrWhiteSpace(e.NewValue?.ToString()))
                    {
                        ShowMessage(MessageID.E_SFC2381, MessageBoxIcon.Exclamation, e.Cell.Column.Header.Caption);
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// Applies the follow-on changes of a committed cell between BeginUpdate and EndUpdate; the
        /// finally block always clears BeforeParnetID and raises OnEdited, even after an error.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822", Justification="WinForms デザイナー")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                Grid.BeginUpdate();

                // The key chooses the branch: address columns re-clamp and refresh lists; ParentID
                // inherits from the old parent, detaches old children and syncs parent and child
                // values; ModelName re-resolves the model; ModelNo, CentralAddress and
                // ConnectRemoteControl only refresh input ranges.
                string key = e.Cell.Column.Key;
                IndoorViewModel row = SourceItems[e.Cell.Row.ListIndex];
                // The view model and its IndoorSetting are changed directly, so later reads of
                // SourceItems see the new values.
                IndoorSetting settingRow = row.GetSetting();

                // For Address and LineAddress, the outdoor-unit list is always rebuilt; when
                // IsRunning is set the return skips ChangeControlMode and the category
                // notification, while the finally block still runs.
                if (key.IsKeyword("Address", "LineAddress")) //アドレス、ライン
                {
                    // 数値エディタの場合は入力範囲内に丸める
                    UltraNumericEditor neb = e.Cell.EditorComponentResolved as UltraNumericEditor;
                    // The numeric LineAddress editor is clamped to its own Max/Min and the
                    // reference line address is dropped; the Address drop-down path instead
                    // re-aligns InterfaceNo with the drop-down items.
                    if (neb != null)
                    {
                        settingRow.LineAddress = settingRow.LineAddress.WithIn((int)neb.MaxValue, (int)neb.MinValue);
                        settingRow.WithoutReferenceLineAddress();
                    }
                    else
                    {
                        // 指定したドロップダウンを使用する場合は、管理値も入力値とあわせた値にする必要がある
                        // その為の処理
                        UpdateInterfaceCurrent(settingRow);
                    }

                    // アドレスからドロップダウン一覧を取得するので、常にドロップダウンの更新を行う
                    UpdateOutdoorUnitNoItem(e.Cell.Row);

                    // 室内計画編集コントロール内で更新中の場合は
                    if (IsRunning) return;

                    // 運転モードの設定を更新する
                    SettingUtility.ChangeControlMode(Settings, settingRow);
                }
                else if (key.IsKeyword("ParentID")) //親機
                {
                    //旧親機の設定情報を引き継ぐ
                    UpdateSettingFromOldParent(settingRow, BeforeParnetID);

                    //旧子機の親子関係を解除する
                    UpdateSettingToOldChild(settingRow);

                    //親子機の値を一致させる
                    UpdateChildrenValue(settingRow);

                    // 値に応じて列(セル)の使用可否を設定する処理
                    UpdateEnabledCell(e.Cell.Row);
                }
                else if (key.IsKeyword("ModelName")) // 形名
                {
                    // canUpdateGrid is false because the grid is already being updated here; this
                    // handler refreshes the row itself and raises OnEdited from its finally block.
                    UpdateIndoorModel(settingRow, GetMatchIndoorCapacity(settingRow.ModelName), false);

                    // The view model's child and parent updates run after the model change and
                    // before the range refresh.
                    row.UpdateChild();
                    row.UpdateParent(-1);

                    // 入力範囲を再設定（表示座標系の最大値を変える必要があるため）
                    // 使用可否
                    UpdateInputRange(e.Cell.Row);
                    UpdateEnabledCell(e.Cell.Row);
                }
                else if (key.IsKeyword("ModelNo", "CentralAddress")) // 室内機部分、集合アドレス
                {
                    // ModelNo and CentralAddress are capped by the same-address maximum that
                    // UpdateInputRange applies.
                    UpdateInputRange(e.Cell.Row);
                }
                else if(key.IsKeyword("ConnectRemoteControl")) // リモコン
                {
                    UpdateInputRange(e.Cell.Row);
                }
                // 室内計画編集コントロール内での変更を通知
                OnControlIndoorCategoryChanged();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                // EndUpdate is paired with the BeginUpdate at the top, whichever branch returned
                // or failed.
                Grid.EndUpdate();
                // Cleared so a later update without a ParentID check does not reuse a stale old
                // parent.
                BeforeParnetID = 0;
                OnEdited(new EventArgs());
            }

        }


        /// <summary>
        /// While a cell is being edited the grid has no context menu, so a right click goes to the
        /// editor instead of the copy/increment items.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822", Justification="WinForms デザイナー")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_BeforeEnterEditMode(object sender, CancelEventArgs e)
        {
            try
            {
                // 編集モードに入る前に、コンテキストメニューを無効化
                Grid.ContextMenuStrip = null;
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822", Justification="WinForms デザイナー")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_AfterExitEditMode(object sender, EventArgs e)
        {
            // Puts the context menu back, then trims text only for plain Edit cells that are not
            // numeric editors, such as UnitName with its MaxLength of 100.
            try
            {
                // 編集モード終了後にコンテキストメニューを再度有効化
                Grid.ContextMenuStrip = IndoorContextMenuStrip;

                // グリッドの編集終了処理  文字列切り捨て処理
                if (Grid.ActiveCell?.StyleResolved != ColumnStyle.Edit) return;
                else if (Grid.ActiveCell?.EditorComponentResolved is UltraNumericEditor) return;

                Grid.CorrectTextLength();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822", Justification="WinForms デザイナー")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_AfterSortChange(object sender, BandEventArgs e)
        {
            // Any sort change drops the current cell and row selection.
            try
            {
                // セルの選択を解除
                Grid.ClearAllSelected();
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        /// <summary>
        /// Handles Ctrl+V on an enabled ModelName cell by resolving the clipboard text to a model;
        /// every other key goes to the grid's default handling.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1822", Justification="WinForms デザイナー")]
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031", Justification="ユーザーが操作するので、全てのエラー処理を実装しています")]
        private void Grid_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Uses the first selected cell rather than ActiveCell; with nothing selected the
                // key is ignored.
                UltraGridCell activeCell = Grid.Selected.Cells.OfType<UltraGridCell>().FirstOrDefault();
                if (activeCell == null) return;

                // [V]キー押下以外は無視
                switch (e.KeyCode)
                {
                    case Keys.V:
                        // Ctrlキーが押されていなければ抜ける
                        if (!e.Control) return;
                        // 対象列以外は抜ける
                        else if (!activeCell.Column.Key.IsKeyword("ModelName") || activeCell.IsDisabled()) return;

                        // 貼り付け操作を既定の動作から外す
                        e.Handled = true;
                        // e.Handled is already true here, so the default paste is suppressed even
                        // when the text matches no model.
                        IndoorSetting newIndoor = GetMatchIndoorCapacity(Clipboard.GetText());
                        // A CapacityNo below 1 means GetMatchIndoorCapacity found no model, and
                        // nothing is pasted.
                        if (newIndoor.CapacityNo < 1) return;

                        // Only the selected cells of the ModelName column receive the matched
                        // name, grouped by column index so other selected columns are left
                        // unchanged.
                        TryBeginUpdate(() =>
                        {
                            // グリッド選択範囲のうち、先頭列が対象列の場合にValue値を代入
                            Grid.GetSelectedCells()
                                .GroupBy(c => c.Column.Index, (c) => c)
                                .FirstOrDefault(g => g.FirstOrDefault()?.Column.Key.IsKeyword("ModelName") ?? false)?.
                                Iterate(c => { c.Value = newIndoor.ModelName; });
                        });
                        break;
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        #endregion

        #region UltraGrid以外コントロールイベント

        /// <summary>
        /// 室内計画設定-室内計画設定コントロールの初期化を行います。
        /// </summary>
        ///<param name="message">メッセージ管理</param>
        ///<param name="parameter">パラメータ</param>
        ///<param name="settings">設定</param>
        public override void Initialize(MessageManager message, Entity.Parameter parameter, Settings settings)
        {
            // Order matters: base initialization first, then drop-down lists, header captions and
            // input limits, and finally the context menu.
            base.Initialize(message, parameter, settings);

            // リストの取得と各値対照の初期化
            InitializeDropDownList();

            // コントロールの初期化（ヘッダの初期化）
            InitializeHeaderCapction();

            // コントロールの初期値と最大値を設定する
            InitializeInputLimitValue();

            // グリッドコンテキストメニューの初期化
            Grid.ContextMenuStrip = IndoorContextMenuStrip;
        }

        /// <summary>
        /// 室内計画設定-室内計画設定コントロールの値を表示します。
        /// </summary>
        public override void SetValue()
        {
            // Drop-down lists are filled before the data source is rebuilt, and column widths are
            // fitted only after the rows exist.
            TryBeginUpdate(() =>
            {
                // ドロップダウンの設定
                UpdateInterfaceList();
                // Channel and zone-name lists come from the current settings, so they are rebuilt
                // each time values are shown.
                UpdateChannelList();
                UpdateZoneNameList();

                // GridにSettingを表示します
                UpdateDataSource();

                // 列サイズを調整する
                Grid.GetColumns().Where(c => !c.Hidden).Iterate(c => { c.PerformAutoResize(PerformAutoSizeType.VisibleRows); });

                // 初期ソート順
                SetSortAscendingForNo();

                // Columns are hidden after resizing and sorting; the series-specific helpers
                // called from here also disable LocalSerialNo for BACnet and multi-remote.
                SetHiddenColumns();

                // A fresh grid has no selection, so the toolbar and context menu are reset to the
                // plain-cell state.
                OnGridOperation(new GridOperationEventArgs(EnabledOperationType.GridSelectionCell));

                // コンテキストメニューの状態をセルが未選択状態に移行
                ContextCellCopyToolStripMenuItem.Enabled = false;
                ContextCellIncrementToolStripMenuItem.Enabled = false;
            });
        }


        /// <summary>
        /// Shows the listed columns and hides every other one, including No and IsParent, which are
        /// not in the list.
        /// </summary>
        public void SetHiddenColumns()
        {
            TryBeginUpdate(() =>
            {
                // OutdoorUnitNo is added only in secret mode and CentralAddress only when the
                // central address check option is on.
                IEnumerable<string> allKeys = new string[]{
                    "Address",
                    "LineAddress",
                    "ModelNo",
                    "ParentID",
                    "ModelName",
                    "UnitName",
                    "ConnectRemoteControl",
                    "FloorNo",
                    "TenantNo",
                    "AreaNo",
                    "DoorLockChannel",
                    "FireAlarmChannel",
                    "InputStopChannel",
                    "InputOperationChannel",
                    "OutputAlarmChannel",
                    "OutputOperationChannel",
                    "OutputRefrigerantLeakChannel",
                    "PowerMeterChannel",
                    "GeneralPurposeInterfaceIndoor",
                    "LocalSerialNo",
                }
                .ConcatOrSelf(IsSecretMode, "OutdoorUnitNo")
                .ConcatOrSelf(Settings.OptionSetting.CentralAddresCheck, "CentralAddress");

                // 選択値によって非表示となる表示項目を作り出す処理
                IEnumerable<string> hiddens =
                    Settings.IsTouchScreenSeries() ? GetHiddenKeysForTouchScreen() :
                    Settings.IsCompliantSeries() ? GetHiddenKeysForCompliant() :
                    Settings.IsBACnet() ? GetHiddenKeysForBACnet() :
                    Settings.IsChillerRemote() ? GetHiddenKeysForChillerRemote() :
                    Settings.IsMultiRemote() ? GetHiddenKeysForMultiRemote() :
                    Settings.IsSDCI() ? GetHiddenKeysForWifiControl() :
                    Enumerable.Empty<string>();

                // Fire alarm channel is hidden for North American country types, and the
                // remote-control column is hidden when TCC-Link is not supported.
                hiddens = hiddens.ConcatOrSelf(Settings.CountryType.IsNorthAmerica(), "FireAlarmChannel");
                hiddens = hiddens.ConcatOrSelf(!SystemDefault.SupportT2cLink, "ConnectRemoteControl");

                // 非表示キー配列を作成
                string[] hiddens2 = hiddens.ToArray();
                // A key stays visible only if it is in none of the hidden lists; for example,
                // BACnet with BNIF also drops Address.
                string[] keys = allKeys.Where(k => !k.IsKeyword(hiddens2)).ToArray();

                // 表示対象外の列を非表示にする
                Grid.GetColumns().Iterate(c => c.Hidden = !c.Key.IsKeyword(keys));


                // Runs after the series helpers, so in secret mode LocalSerialNo is enabled again
                // with GetMaxIndoor(Settings) as its maximum.
                if (IsSecretMode)
                {
                    // シリアルNoの最大値と使用可否を設定
                    Grid.GetColumn("LocalSerialNo").SetMaxValueInt(ConstUtility.GetMaxIndoor(Settings));
                    Grid.GetColumn("LocalSerialNo").SetEnabled(true);
                }
            });
        }

        /// <summary>
        /// 室内計画設定-室内計画設定の追加処理を行います
        /// </summary>
        public override void Add()
        {
            //最大値を越えないよう事前情報を取ってバリデーションチェック
            ValidateMaxUnit();

            TryBeginUpdate(() =>
            {
                // Starts from GetNewSetting's defaults for server, module address and remote
                // control.
                IndoorSetting newSetting = GetNewSetting();

                // The interface number is aligned with the Address drop-down before the setting
                // joins the list.
                UpdateInterfaceCurrent(newSetting);

                Settings.ZoneSetting.Add(newSetting);

                // Rebuilding assigns the new unit its ModelID and UniqueID.
                UpdateDataSource();

                // The new row is found by reference and its first visible cell is activated.
                SetActiveSettingRow(newSetting);
            });
        }

        /// <summary>
        /// 室内計画設定-室内計画設定の複写処理を行います
        /// </summary>
        /// <param name="count">複写する数</param>
        public override void Copy(int count = 1)
        {
            // 何も選択されていない場合
            if (!HasSelectedRow) return;

            // ValidateCopy checks each row once; the line below also checks the whole batch, for
            // example a limit of 64 with 60 units, 2 rows and count 3 gives 60 + 6 = 66 and
            // throws.
            ValidateCopy();
            if (ConstUtility.GetMaxIndoor(Settings, true) < Settings.GetIndoorCount(true) + Grid.GetSelectedRows().Count() * count)
                throw new ApplicationException(GetMessage(MessageID.E_SFC2382));

            TryBeginUpdate(() =>
            {
                // Each copy is added to the zone through the private Copy, so copies join the list
                // rather than being placed next to their source rows.
                Grid.GetSelectedRows(true).Iterate(r =>
                {
                    IndoorViewModel item = SourceItems[r.ListIndex];
                    // Each selected row is copied count times in a chain, so each copy's name
                    // follows the one before it.
                    Copy(item, count);
                });

                // After rebuilding, the last data row becomes active.
                UpdateDataSource();

                SetActiveSettingRow();
            });
        }

        /// <summary>
        /// 室内計画設定-室内計画設定の連続複写処理を行います
        /// </summary>
        /// <param name="count">複写する数</param>
        public override void MultiCopy(int count)
        {
            // 何も選択されていない場合
            if (!HasSelectedRow) return;

            // Copies the active row count times; when its UnitName ends in a digit, count is first
            // shortened to the number of increments that still fit the column's length limit.
            TryBeginUpdate(() =>
            {
                IndoorViewModel item = SourceItems[Grid.ActiveRow.ListIndex];

                string unitName = item.UnitName;
                bool oversize = false;

                // Only names with a trailing digit are incremented, so other names never shorten
                // count.
                if (unitName.IsNotEmpty() && unitName.IsNumericLastChar())
                {
                    for (int i = 1; i <= count; i++)
                    {
                        // Example: count 5 and the fourth increment would be too long, so i is 4,
                        // count becomes 3, and three copies are still made.
                        if (IsOverIncrementStringLength("UnitName", unitName))
                        {
                            oversize = true;
                            count = i - 1;
                            break;
                        }
                        unitName = unitName.IncrementString();
                    }
                }

                Copy(item, count);

                UpdateDataSource();

                SetActiveSettingRow();

                // The warning is thrown after the shortened copies have been added and shown, so
                // the user sees both the rows and the message.
                if (oversize) throw new ApplicationException(GetMessage(MessageID.W_SFC2391));
            });
        }

        /// <summary>
        /// 室内計画設定-室内計画設定の挿入処理を行います
        /// </summary>
        public override void Insert()
        {
            //最大値を越えないよう事前情報を取ってバリデーションチェック
            ValidateMaxUnit();

            // The unit limit is checked before the selection is read.
            TryBeginUpdate(() =>
            {
                // Without a selected row nothing is inserted.
                UltraGridRow row = Grid.GetSelectedRows().FirstOrDefault();
                if (row == null) return;

                IndoorSetting newSetting = GetNewSetting();
                IndoorViewModel baseSetting = SourceItems[row.ListIndex];

                UpdateInterfaceCurrent(newSetting);

                // 選択行の位置に挿入
                int index = Settings.ZoneSetting.Children.IndexOf(baseSetting.GetSetting());
                // Inserting at the selected setting's index puts the new unit directly before it;
                // UpdateDataSource then renumbers everything from that point on.
                Settings.ZoneSetting.Children.Insert(index, newSetting);

                UpdateDataSource();

                SetActiveSettingRow(newSetting);
            });
        }

        /// <summary>
        /// 室内計画設定-室内計画設定の削除処理を行います
        /// </summary>
        public override void Remove()
        {
            // 何も選択されていない場合
            if (!HasSelectedRow) return;

            // 選択行の室内のうち、親子関係の親機が１つでも存在するか否か
            int[] haveChildrenParentIDs = Grid.GetSelectedRows()
                .Select(r => SourceItems[r.ListIndex])
                .Where(v => v.IsParent && Settings.GetIndoors().Any(s => v.No == s.ParentID))
                .Select(v => v.No).ToArray();

            // 親機指定が存在する場合、メッセージの出力を変える
            MessageID messageId = haveChildrenParentIDs.Any() ? MessageID.I_SFC1280 : MessageID.I_SFC1203;
            if (ShowConfirmMessage(messageId, MessageBoxIcon.Question) != DialogResult.OK) return;

            // Rows are deleted through their settings, then children of the deleted parents are
            // detached, then the grid is rebuilt.
            TryBeginUpdate(() =>
            {
                // GridViewの行順にそって行記憶
                var removes = Grid.GetSelectedRows().Select(r => new { Index = r.Index, Data = SourceItems[r.ListIndex] }).ToArray();

                // 選択行を削除
                removes.Iterate(x => Settings.ZoneSetting.Remove(x.Data.GetSetting()));

                //親子機関連付けの親番号の解除を行う
                SourceItems.Where(v => haveChildrenParentIDs.Any(id => id == v.ParentID)).Iterate(v => { v.ParentID = 0; });

                //リストから削除後のリスト再描画
                UpdateDataSource();

                // 削除位置の行を選択状態にする
                Grid.GetDataRows().Where(r => removes.Any(x => x.Index == r.Index)).Iterate(r =>
                {
                    r.Selected = true;
                    Grid.ActiveRow = r;
                });

                // Once no visible row is left, the toolbar is reset to the no-selection state.
                if (!HasVisibleRow)
                {
                    // 削除していった結果が0の場合、グリッド操作を通知する
                    OnGridOperation(new GridOperationEventArgs(EnabledOperationType.GridSelectionCell));
                }
            });
        }

        /// <summary>
        /// 室内計画設定-室内計画設定の上へ処理を行います
        /// </summary>
        public override void Up()
        {
            // 何も選択されていない場合
            if (!HasSelectedRow) return;

            // Removes every selected setting and reinserts them as one block at the smallest
            // selected index minus one; for example, rows 3 and 5 become rows 2 and 3.
            TryBeginUpdate(() =>
            {
                // 遅延評価を避けるためにToArray
                var items = Grid.GetSelectedRows(true).Select(r => new { Index = r.Index, Data = SourceItems[r.ListIndex].GetSetting() }).ToArray();

                //挿入位置は最上位
                int topIndex = items.Min(x => x.Index);
                items.Iterate(x => { Settings.ZoneSetting.Children.Remove(x.Data); });
                // The selected rows stay in their grid order within the block, which is contiguous
                // even when the selection was not.
                Settings.ZoneSetting.Children.InsertRange(topIndex - 1, items.Select(x => x.Data));

                UpdateDataSource();

                // 移動対象を選択状態にする
                Grid.GetDataRows().Where(r => items.Any(i => SourceItems[r.ListIndex].GetSetting() == i.Data)).Iterate(r =>
                {
                    r.Selected = true;
                    Grid.ActiveRow = r;
                });
            });
        }

        /// <summary>
        /// 室内計画設定-室内計画設定の下へ処理を行います
        /// </summary>
        public override void Down()
        {
            // 何も選択されていない場合
            if (!HasSelectedRow) return;

            // Removes every selected setting and reinserts them as a block at the smallest
            // selected index plus one; for example, rows 3 and 5 are reinserted starting at index
            // 4 of the shortened list.
            TryBeginUpdate(() =>
            {
                // 遅延評価を避けるためにToArray
                var items = Grid.GetSelectedRows(true).Select(r => new { Index = r.Index, Data = SourceItems[r.ListIndex].GetSetting() }).ToArray();

                //挿入位置は先頭の選択行の1つ下
                int bottomIndex = items.Min(x => x.Index);
                items.Iterate(x => { Settings.ZoneSetting.Children.Remove(x.Data); });
                Settings.ZoneSetting.Children.InsertRange(bottomIndex + 1, items.Select(x => x.Data));

                UpdateDataSource();

                // 移動対象を選択状態にする
                Grid.GetDataRows().Where(r => items.Any(i => SourceItems[r.ListIndex].GetSetting() == i.Data)).Iterate(r =>
                {
                    r.Selected = true;
                    Grid.ActiveRow = r;
                });
            });
        }

        /// <summary>
        /// シリアルNoを一括クリアする
        /// ※アドレスが1～n番まで、機名の有無、表示／非表示に関わらず
        /// </summary>
        public void ClearSerialNo()
        {
            // Resets LocalSerialNo on every indoor, visible or not, and the stored last serial
            // number to "0", after the user confirms.
            if (ShowConfirmMessage(MessageID.I_SFC1299, MessageBoxIcon.Question) != DialogResult.OK) return;

            TryBeginUpdate(() =>
            {
                Settings.GetIndoors().Iterate(s => { s.LocalSerialNo = 0; });
                Settings.OptionSetting.LastLocalIndoorSerialNo = "0";
                UpdateDataSource();
            });
        }

        /// <summary>
        /// Rebuilds the Address drop-down and then re-aligns every row's InterfaceNo with its
        /// items, in that order.
        /// </summary>
        public void UpdateInterfaceList()
        {
            TryBeginUpdate(() =>
            {
                UpdateInterfaceDropDownItems("Address");

                // ドロップダウンを更新した後で、管理値を取りまとめた値を注入して整合性を確保する
                SourceItems.Iterate(v => { UpdateInterfaceCurrent(v.GetSetting()); });
            });
        }

        /// <summary>
        /// Fills each channel column's drop-down with the channels of its I/O function, one call
        /// per column.
        /// </summary>
        public void UpdateChannelList()
        {
            TryBeginUpdate(() =>
            {
                UpdateChannelDropDownItems("FireAlarmChannel", IOFunctions.FireAlarm);
                UpdateChannelDropDownItems("DoorLockChannel", IOFunctions.DoorLock);

                UpdateChannelDropDownItems("InputStopChannel", IOFunctions.Stoppage);
                UpdateChannelDropDownItems("InputOperationChannel", IOFunctions.Operation);

                UpdateChannelDropDownItems("OutputAlarmChannel", IOFunctions.UnitAlarmOutput);
                UpdateChannelDropDownItems("OutputOperationChannel", IOFunctions.OperationOutput);
                UpdateChannelDropDownItems("OutputRefrigerantLeakChannel", IOFunctions.RefrigerantLeakageOutput);

                UpdateChannelDropDownItems("PowerMeterChannel", IOFunctions.PowerMeter);
            });
        }

        /// <summary>
        /// Rebuilds the floor, tenant and area drop-downs from the zone-name settings.
        /// </summary>
        public void UpdateZoneNameList()
        {
            TryBeginUpdate(() =>
            {
                UpdateZoneNameDropDownItems();
            });
        }

        /// <summary>
        /// Moves every unit on interface oldNo to newNo; a null Address counts as 0, so oldNo 0
        /// also matches units with no address.
        /// </summary>
        public void UpdateInterfaceValue(int oldNo, int newNo)
        {
            TryBeginUpdate(() =>
            {
                // 対象室内のアドレスを変更
                SourceItems.Where(s => s.Address.GetValueOrDefault() == oldNo).Iterate(s => { s.Address = newNo; });

                // ドロップダウンの更新と、ビューモデルの更新
                UpdateInterfaceList();
                UpdateDataSource();
            });
        }

        /// <summary>
        /// Remaps zone-name numbers on parent units only; changeNos maps old to new, so {2: 5}
        /// moves every parent using name 2 to 5.
        /// </summary>
        public void UpdateZoneNameValue(ZoneNameItems type, Dictionary<int, int> changeNos)
        {
            TryBeginUpdate(() =>
            {
                // 計測データ用の名称番号は取り扱いが無い為、処理を行わないガード句を作成
                if (type.IsMonthlyReport()) return;
                // 対象室内の各種名称番号置き換え
                SourceItems.Where(s => s.IsParent && changeNos.ContainsKey(s.GetZoneNameNo(type))).Iterate(s => { s.SetZoneNameNo(type, changeNos[s.GetZoneNameNo(type)]); });
                UpdateZoneNameList();
                UpdateDataSource();
            });
        }

        /// <summary>
        /// 指定フロア、テナント、エリアの設定状況に応じて、室内の該当列のヘッダキャプションに追加する
        /// </summary>
        public void UpdateZoneNameColumnHeaders()
        {
            // Captions come from the first three levels of the level setting, so Levels must hold
            // at least three entries.
            TryBeginUpdate(() =>
            {
                // 変更対象の階層区分全体を全て変更する
                string floor = Settings.LevelSetting.Levels[0].Name;
                // Each caption is rebuilt from the message template, so earlier touch-screen
                // wrapping is not applied twice.
                string tenant = Settings.LevelSetting.Levels[1].Name;
                string area = Settings.LevelSetting.Levels[2].Name;
                Grid.GetColumn("FloorNo").Header.Caption = GetMessage(MessageID.SFC029, floor); //フロア
                Grid.GetColumn("TenantNo").Header.Caption = GetMessage(MessageID.SFC029, tenant); //テナント
                Grid.GetColumn("AreaNo").Header.Caption = GetMessage(MessageID.SFC029, area); //エリア

                if (Settings.Is128TouchScreen())
                {
                    // On 128-unit touch screens the floor and tenant captions get the extra
                    // touch-screen wording; area does not.
                    insertTouchScreenDisplayMessage("FloorNo");
                    insertTouchScreenDisplayMessage("TenantNo");
                }
            });
        }
        /// <summary>
        /// コピー可否評価
        /// </summary>
        public void ValidateBeforeMultiCopy()
        {
            // Same per-row checks as Copy, callable before a multi-copy count is chosen.
            ValidateCopy();
        }

        #endregion

        #region 公開メソッド

        /// <summary>
        /// 室内機の形名情報を更新します
        /// </summary>
        /// <param name="indoor">変更対象の室内設定</param>
        /// <param name="newItem">新形名</param>
        /// <param name="canUpdateGrid">グリッドの表示を更新するか（一定不具合対策用の暫定措置）</param>
        public void UpdateIndoorModel(IndoorSetting indoor, IndoorSetting newItem, bool canUpdateGrid = true)
        {
            // Copies the model fields from newItem into indoor, applies series-specific resets,
            // and refreshes the grid only when canUpdateGrid is true.
            TryBeginUpdate(() =>
            {//カスタムかジェネリックか確認

                // Captured before the model fields change: true when the unit was neither custom
                // nor generic before this call.
                bool isMatchCustomOrGeneric = !indoor.IsCustom && !indoor.IsGeneric;
                // 形名情報を反映する
                indoor.UnitType = newItem.UnitType;
                indoor.ModelType = newItem.ModelType;
                indoor.CapacityNo = newItem.CapacityNo;
                indoor.TccLinkDecisionType = newItem.TccLinkDecisionType;
                // The name is taken from the equipment table for the new type and capacity and
                // becomes empty when no entry exists.
                indoor.ModelName = Parameter.EquipmentEntity.GetIndoorCapacity(newItem.ModelType, newItem.CapacityNo)?.Name ?? string.Empty;
                // Only multi units keep a parent number.
                indoor.ParentID = indoor.IsMulti ? indoor.ParentID : 0;

                // A unit that has just become custom or generic loses its outdoor unit number; a
                // unit that was already one keeps it.
                if (isMatchCustomOrGeneric)
                {
                    if (indoor.IsCustom || indoor.IsGeneric)
                    {
                        indoor.OutdoorUnitNo = 0;
                    }
                }

                // For BACnet, both control-mode entities are rebuilt for the new model and the
                // category event is raised, because the allowed modes depend on the model.
                if (Settings.IsBACnet())
                {
                    indoor.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(indoor, Settings.SystemSetting.TemperatureUnit, Settings.ServerType);
                    indoor.ControlLink.AtwMode = SettingUtility.InitializeAtwControlModeEntity(indoor, Settings.SystemSetting.TemperatureUnit);
                    SettingUtility.ChangeControlMode(Settings, indoor);
                    OnControlIndoorCategoryChanged();
                }
                if (Settings.IsSeemasII()) SettingUtility.InitializeDemandControlIndoorEntity(indoor, Parameter.EquipmentEntity);

                // From Grid_AfterCellUpdate the call stops here; that handler refreshes the row
                // and raises OnEdited itself.
                if (!canUpdateGrid) return;


                UpdateDataSource();

                // The changed unit's ModelName cell becomes active after the rebuild.
                SetActiveSettingRow(indoor, "ModelName");

                // 値の編集終了を通知する
                OnEdited(new EventArgs());
            });
        }

        /// <summary>
        /// Clears every column's sort indicator and sorts by the hidden "No" column ascending.
        /// </summary>
        public void SetSortAscendingForNo()
        {
            TryBeginUpdate(() =>
            {
                Grid.GetColumns(true).Iterate(c => { c.SortIndicator = SortIndicator.None; });
                Grid.GetColumn("No").SortIndicator = SortIndicator.Ascending;
            });
        }

        #endregion

        #region 他の更新に基づく付随更新

        /// <summary>
        /// 全体のサーバ設定により、変わる範疇の部分の表示値を、特定に値に変更することで列データを更新します
        /// </summary>
        public void UpdateChildSetting()
        {
            // 親機を除く全ての列値を見直す
            SourceItems.Where(v => !v.IsParent).Iterate(v => { v.UpdateChild(); });
        }

        /// <summary>
        /// 全ての列の室外機番号を更新します
        /// </summary>
        public void UpdateAllOutdoorUnitNo()
        {
            // The OutdoorUnitNo column is only shown in secret mode, so its lists are not rebuilt
            // otherwise.
            if (!IsSecretMode) return;

            TryBeginUpdate(() =>
            {
                Grid.GetDataRows().Iterate(r => { UpdateOutdoorUnitNoItem(r); });
            });
        }

        /// <summary>
        /// 全ての列の入力範囲を更新します
        /// </summary>
        public void UpdateInputRange()
        {
            TryBeginUpdate(() =>
            {
                // Same per-row logic used after each data-source rebuild, applied to the current
                // rows.
                Grid.GetDataRows().Iterate(r => { UpdateInputRange(r); });
            });
        }

        #endregion


        #region Rowから行取得

        /// <summary>
        /// 引数に設定された、ビュー上の行（UltraGridRow）の行データを取得する
        /// </summary>
        /// <param name="row">行</param>
        /// <returns>行行データ</returns>
        public IndoorViewModel GetRowModel(UltraGridRow row)
        {
            // Valid only until the next UpdateDataSource, which replaces every view model.
            return SourceItems[row.ListIndex];
        }
        #endregion

        #region 内部処理

        /// <summary>
        /// ドロップダウンリストを初期化します
        /// </summary>
        private void InitializeDropDownList()
        {
            Grid.SetAllValueListHeight();
            // The remote-control column's list comes from the RemoteControlType enum.
            Grid.SetValueListType<RemoteControlType>("ConnectRemoteControl");
        }

        /// <summary>
        /// ヘッダのキャプションを初期化します
        /// </summary>
        private void InitializeHeaderCapction()
        {
            // The Address header uses the interface caption chosen by the base class.
            SetInterfaceHeaderCaption("Address");

            if (Settings.Is128TouchScreen())
            {
                // 128-unit touch screens need two header lines for the longer captions, and the
                // sort button is resized to 2 pixels less than the header height.
                Grid.BaseBand.ColHeaderLines = 2;
                SortNoButton.Height = Grid.BaseBand.TotalHeaderHeight - 2;
            }

            // Button and menu texts come from the message manager and replace the designer
            // placeholders.
            SortNoButton.Text = GetMessage(MessageID.SFC006);
            ContextCellCopyToolStripMenuItem.Text = GetMessage(MessageID.SFC214);
            ContextCellIncrementToolStripMenuItem.Text = GetMessage(MessageID.SFC215);
        }

        /// <summary>
        /// 入力値の上限を初期化します
        /// </summary>
        private void InitializeInputLimitValue()
        {
            // The UnitName limit is set by the base class.
            SetInputMaxLength("UnitName", null, null);

            // ModelNo and CentralAddress share the same-line maximum as their upper bound.
            int maxSameLine = ConstUtility.GetIndoorMaxSameLine(Settings);
            Grid.GetColumn("ModelNo").SetMaxValueInt(maxSameLine);
            Grid.GetColumn("CentralAddress").SetMaxValueInt(maxSameLine);

            int maxIndoor = ConstUtility.GetMaxIndoor(Settings, false);
            Grid.GetColumn("LocalSerialNo").SetMaxValueInt(maxIndoor);

            // With BACnet counting both types, the ParentID maximum is the indoor maximum times
            // GetMaxFamily; for example, 64 and a factor of 4 would allow 256.
            if (Settings.IsBACnet() && Settings.BACnetSetting.IndoorCountType == IndoorCountTypes.Both)
            {
                maxIndoor *= ConstUtility.GetMaxFamily(false, false, false);
            }
            Grid.GetColumn("ParentID").SetMaxValueInt(maxIndoor);
        }

        /// <summary>
        /// 設定からグリッドのデータソースを作り直します
        /// </summary>
        private void UpdateDataSource()
        {
            // Renumbering must come before binding so child ParentIDs and the No column match the
            // new order.
            TryBeginUpdate(() =>
            {
                NumberingModelID();
                NumberingUniqueID();

                // New view models are created on every call, so earlier row or view-model
                // references become stale.
                Grid.DataSource = Settings.GetIndoors().Select(s => new IndoorViewModel(s, Settings)).ToArray();

                // Each new row needs its LineAddress editor, limits and enabled cells set again.
                Grid.GetDataRows().Iterate(r =>
                {
                    UpdateInputRange(r);
                    UpdateEnabledCell(r);
                });
            });
        }

        /// <summary>
        /// 新しい室内設定を作成します
        /// </summary>
        /// <returns>室内設定</returns>
        private IndoorSetting GetNewSetting()
        {
            // New units start on the target server with ModelNo 0; a ModelID of 0 means no child
            // can match them until renumbering.
            IndoorSetting setting = new IndoorSetting() { Server = Settings.TargetServer().No, ModelNo = 0 };
            if (SystemDefault.AllowNewSettingFileFormat)
            {
                setting.SetInitializeModuleAddress();
            }
            // With capacity-based equipment, a new unit starts with no remote control connected.
            setting.ConnectRemoteControl = Parameter.UseCapacityEquipments ? RemoteControlType.NotConnected : setting.ConnectRemoteControl;
            return setting;
        }

        /// <summary>
        /// 指定した室内設定の行をアクティブにします
        /// </summary>
        /// <param name="indoor">室内設定（未指定の場合は最終行）</param>
        /// <param name="columnKey">アクティブにする列</param>
        private void SetActiveSettingRow(IndoorSetting indoor = null, string columnKey = "")
        {
            // Rows are found by reference to the IndoorSetting; with no setting given, the last
            // data row is used.
            UltraGridRow row = indoor != null
                ? Grid.GetDataRows().FirstOrDefault(r => indoor == SourceItems[r.ListIndex].GetSetting())
                : Grid.GetDataRows().LastOrDefault();
            if (row == null) return;

            // An empty columnKey activates the first visible cell of the row.
            if (columnKey.IsNotEmpty())
            {
                Grid.ActiveCell = row.Cells[columnKey];
            }
            else
            {
                Grid.ActiveCell = row.Cells.OfType<UltraGridCell>().FirstOrDefault(c => !c.Column.HiddenResolved);
            }

            // Nothing is selected when the row has no visible cell.
            if (Grid.ActiveCell != null)
            {
                Grid.ActiveCell.Selected = true;
            }
        }

        /// <summary>
        /// 形名に一致する室内機の能力情報を取得します
        /// </summary>
        /// <param name="modelName">形名</param>
        /// <returns>能力情報を設定した室内設定</returns>
        private IndoorSetting GetMatchIndoorCapacity(string modelName)
        {
            // A bare setting carrying only the name is the failure result, and callers treat
            // CapacityNo below 1 as no match.
            IndoorSetting newIndoor = new IndoorSetting() { ModelName = modelName };

            // Cached results are the same instance on each hit, so callers should only read from
            // them.
            if (IndoorCache.ContainsKey(newIndoor.ModelName))
            {
                newIndoor = IndoorCache[newIndoor.ModelName];
            }
            else
            {
                // Searches model types (all of them when capacity equipment is used, otherwise
                // only allowed ones) and takes the first capacity whose name matches.
                var match = Parameter.EquipmentEntity.Indoor
                    .Where(m => Parameter.UseCapacityEquipments || SystemDefault.AllowConnectIndoorType(m.No))
                    .Select(m => new { Type = (ModelTypes)m.No, Capacity = m.Capacity.FirstOrDefault(c => c.Name.IsKeyword(newIndoor.ModelName)) })
                    .FirstOrDefault(x => x.Capacity != null);
                if (match == null) return newIndoor;

                // Takes the first non-zero UnitTypes flag set on the capacity, in the value order
                // returned by Enum.GetValues.
                UnitTypes unitType = Enum.GetValues(typeof(UnitTypes)).OfType<UnitTypes>()
                    .Where(t => t != 0)
                    .FirstOrDefault(t => match.Capacity.UnitType.HasFlag(t));
                if (unitType == 0) return newIndoor;

                // With capacity equipment, a match of type Other still fails if that model type is
                // not an allowed connection.
                if (Parameter.UseCapacityEquipments && unitType == UnitTypes.Other && !SystemDefault.AllowConnectIndoorType(match.Type)) return newIndoor;

                newIndoor.ModelType = match.Type;
                newIndoor.CapacityNo = match.Capacity.No;
                newIndoor.UnitType = unitType;
                newIndoor.TccLinkDecisionType = match.Capacity.TccLinkDecisionType;

                // Only full matches reach the cache.
                IndoorCache.Add(newIndoor.ModelName, newIndoor);
            }

            return newIndoor;
        }

        /// <summary>
        /// 室内番号を振り直し、子機の親機番号を合わせます
        /// </summary>
        private void NumberingModelID()
        {
            // Child units waiting to be relinked; each is removed from this list once its parent
            // is handled.
            IndoorSetting[] childs = Settings.GetIndoors().Where(s => s.IsChild()).ToArray();

            // Assigns ModelIDs 1, 2, 3 ... in list order and moves each child's ParentID to its
            // parent's new number; for example, a parent with old ModelID 5 at position 0 gets 1,
            // and its children get ParentID 1.
            Settings.GetIndoors().Iterate((s, i) =>
            {
                // Units with ModelID 0, such as new ones, cannot be parents of anything yet.
                if (s.ModelID > 0)
                {
                    IndoorSetting[] targets = childs.Where(c => c.ParentID == s.ModelID).ToArray();
                    targets.Iterate(c =>
                    {
                        // A custom or generic parent drops its children, clearing their parent
                        // link and serial number.
                        if (s.IsCustom || s.IsGeneric)
                        {
                            c.ParentID = 0;
                            c.LocalSerialNo = 0;
                            return;
                        }
                        c.ParentID = i + 1;
                    });

                    // Relinked children leave the list, so a child now holding ParentID 1 is not
                    // captured by a later unit whose old ModelID was 1.
                    childs = childs.Where(c => !targets.Any(t => t == c)).ToArray();
                }
                s.ModelID = i + 1;
            });
        }

        /// <summary>
        /// 未採番の室内にユニークIDを採番します
        /// </summary>
        private void NumberingUniqueID()
        {
            // Only units still without a UniqueID get one; existing IDs are kept.
            Settings.GetIndoors().Where(s => s.UniqueID == 0).Iterate(s => { s.UniqueID = GetNextUniqueID(); });
        }

        /// <summary>
        /// 次のユニークIDを取得します
        /// </summary>
        /// <returns>ユニークID</returns>
        private int GetNextUniqueID()
        {
            // Example: a stored last ID of 41 returns 42 and stores 42.
            int lastID = Settings.OptionSetting.LastIndoorUniqueID;
            int maxID = int.MaxValue;
            int nextID = 0;

            if (lastID < maxID)
            {
                nextID = lastID + 1;
                Settings.OptionSetting.LastIndoorUniqueID = nextID;
            }
            else
            {
                // 上限に達した場合は未使用の番号を探す
                int[] usedNos = Settings.GetIndoors().Where(s => s.UniqueID > 0).Select(s => s.UniqueID).ToArray();
                // At int.MaxValue the counter is no longer advanced and the smallest positive ID
                // not used by an indoor is returned instead.
                nextID = Enumerable.Range(1, maxID).FirstOrDefault(i => !usedNos.Contains(i));
            }

            return nextID;
        }

        /// <summary>
        /// アドレスのドロップダウンに合わせてインターフェース番号を更新します
        /// </summary>
        /// <param name="item">室内設定</param>
        private void UpdateInterfaceCurrent(IndoorSetting item)
        {
            // The Address column's drop-down items hold the valid interface numbers.
            ValueList valueList = Grid.GetColumn("Address").ValueList as ValueList;

            // With several networks, a unit keeps its InterfaceNo only if it is among the items;
            // for example, items 3 and 4 and InterfaceNo 5 give 0.
            if (Settings.TargetServer().TcsNetCount > 1)
            {
                item.InterfaceNo = valueList != null && valueList.ValueListItems.OfType<ValueListItem>().Any(v => (int)v.DataValue == item.InterfaceNo) ? item.InterfaceNo : 0;
                return;
            }

            // With a single network, every unit takes the first item's value, or 0 when the list
            // is empty or missing.
            item.InterfaceNo = (valueList != null ? valueList.ValueListItems.OfType<ValueListItem>().FirstOrDefault() : null).GetOrDefault(x => (int)x.DataValue, 0);
        }

        /// <summary>
        /// 指定行の入力範囲を更新します
        /// </summary>
        /// <param name="row">行</param>
        private void UpdateInputRange(UltraGridRow row)
        {
            // Picks the LineAddress editor for the row's unit type, clamps the address to it, and
            // caps ModelNo and CentralAddress.
            IndoorSetting setting = SourceItems[row.ListIndex].GetSetting();

            // TCC-Link needs system support, a standard TCC-Link unit and a central ID other than
            // SDCI; for common RAC units, being a generic RAC decides instead.
            bool isTccLink = SystemDefault.SupportT2cLink && setting.IsStandardTccLink(Settings) && !(Settings.SystemSetting.CentralID == CentralIDType.SDCI);
            isTccLink = setting.IsCommonRAC() ? setting.IsGenericRAC() : isTccLink;

            // 室内機の種類に応じたアドレス入力エディタを設定
            UltraGridCell cell = row.Cells["LineAddress"];
            // First match wins: air-to-water, then RAC, then TCC-Link multi/custom/general, then
            // legacy multi/custom/general; null leaves the column's DefaultAddressNumericEditor to
            // resolve.
            cell.EditorComponent =
                setting.IsAirToWaterHeatPump() ? CustomAddressNumericEditor :
                setting.IsCustomRAC() || setting.IsGenericRAC() ? RacAddressNumericEditor :
                isTccLink && setting.IsMulti ? MultiAddressNumericEditor :
                isTccLink && setting.IsCustom ? CustomAddressNumericEditor :
                isTccLink && setting.IsGeneric ? GeneralAddressNumericEditor :
                setting.IsMulti ? MultiAddressLegacyNumericEditor :
                setting.IsCustom ? CustomAddressLegacyNumericEditor :
                setting.IsGeneric ? GeneralAddressLegacyNumericEditor :
                null;
            // The general-legacy and RAC editors allow a single value, so those cells are
            // disabled.
            cell.SetEnabled(cell.EditorComponent != GeneralAddressLegacyNumericEditor && cell.EditorComponent != RacAddressNumericEditor);

            UltraNumericEditor editor = (UltraNumericEditor)cell.EditorComponentResolved;
            // Clamps into the resolved editor's range; for example, 40 under the 1-to-28 multi
            // editor becomes 28.
            setting.LineAddress = setting.LineAddress.WithIn((int)editor.MaxValue, (int)editor.MinValue);
            setting.WithoutReferenceLineAddress();

            // The same-address limit depends on TCC-Link and secret mode, and both ModelNo and
            // CentralAddress are capped by it.
            int maxSameAddress = ConstUtility.GetIndoorMaxSameAddress(isTccLink, Settings, IsSecretMode);
            setting.ModelNo = setting.ModelNo.WithInUpper(maxSameAddress);
            setting.CentralAddress = setting.CentralAddress.WithInUpper(maxSameAddress);
        }

        /// <summary>
        /// 値に応じて指定行のセルの使用可否を設定します
        /// </summary>
        /// <param name="row">行</param>
        private void UpdateEnabledCell(UltraGridRow row)
        {
            // Enables or disables cells from the row's multi, parent and general-purpose flags and
            // its model category.
            IndoorViewModel current = SourceItems[row.ListIndex];

            void updateEnabledDropDown(string columnKey)
            {
                row.Cells[columnKey].SetEnabled(current.IsParent);
            }

            // Only multi units can name a parent.
            row.Cells["ParentID"].SetEnabled(current.GetSetting().IsMulti);
            row.Cells["CentralAddress"].SetEnabled(current.IsParent);
            // Non-general-purpose units have this value forced to 0 as well as disabled.
            row.Cells["GeneralPurposeInterfaceIndoor"].SetEnabled(current.GetSetting().IsGeneralPurpose());
            current.GeneralPurposeInterfaceIndoor = current.GetSetting().IsGeneralPurpose() ? current.GeneralPurposeInterfaceIndoor : 0d;

            // In BACnet and multi-remote setups this method leaves LocalSerialNo alone; the
            // hidden-column helpers disable that column.
            if (!Settings.IsBACnet() && !Settings.IsMultiRemote())
            {
                row.Cells["LocalSerialNo"].SetEnabled(current.IsParent);
            }

            UltraGridCell remoteControlCell = row.Cells["ConnectRemoteControl"];
            // Air-to-water units are fixed at no remote control.
            if (current.GetSetting().IsAirToWaterHeatPump())
            {
                remoteControlCell.SetEnabled(false);
                current.ConnectRemoteControl = RemoteControlType.NotConnected;
            }
            else if (current.GetSetting().IsCommonRAC())
            {
                // 表示を"-"にしたリストを設定
                ValueList valueList = ((ValueList)Grid.GetColumn("ConnectRemoteControl").ValueList).Clone();
                valueList.ValueListItems.OfType<ValueListItem>().Iterate(x => { x.DisplayText = "-"; });
                remoteControlCell.ValueList = valueList;
                remoteControlCell.SetEnabled(false);
                // The stored value depends on the file format: NotConnected for the new format,
                // None otherwise.
                current.ConnectRemoteControl = SystemDefault.AllowNewSettingFileFormat ? RemoteControlType.NotConnected : RemoteControlType.None;
            }
            else
            {
                // Clearing the cell list makes the cell use the column's list again.
                remoteControlCell.ValueList = null;
                remoteControlCell.SetEnabled(true);
            }

            // Zone and channel cells are editable only on parent units, whose values
            // UpdateChildrenValue copies to the children.
            updateEnabledDropDown("FloorNo");
            updateEnabledDropDown("TenantNo");
            updateEnabledDropDown("AreaNo");
            updateEnabledDropDown("DoorLockChannel");
            updateEnabledDropDown("FireAlarmChannel");
            updateEnabledDropDown("PowerMeterChannel");
            updateEnabledDropDown("InputStopChannel");
            updateEnabledDropDown("InputOperationChannel");
            updateEnabledDropDown("OutputAlarmChannel");
            updateEnabledDropDown("OutputOperationChannel");
            updateEnabledDropDown("OutputRefrigerantLeakChannel");
        }

        /// <summary>
        /// 指定行の室外機番号のドロップダウンを更新します
        /// </summary>
        /// <param name="row">行</param>
        private void UpdateOutdoorUnitNoItem(UltraGridRow row)
        {
            // Builds the OutdoorUnitNo list from outdoors that connect to this unit and have
            // ModelNo 1, and lists each by its serial number.
            IndoorSetting current = SourceItems[row.ListIndex].GetSetting();

            IEnumerable<ValueListItem> items = Settings.OutdoorSettings
                .Where(s => s.IsConnection(current) && s.ModelNo == 1)
                .Select(s => new ValueListItem(s.LocalSerialNo));

            // Custom and generic units get one extra item: the series-specific custom outdoor
            // number in compliant series, otherwise their current OutdoorUnitNo.
            if (current.IsCustom || current.IsGeneric)
            {
                if (Settings.IsCompliantSeries())
                {
                    items = items.Concat(new ValueListItem[] { new ValueListItem(ConstUtility.GetCustomOutdoorNo(Settings, current.ModelType)) });
                }
                else
                {
                    items = items.Concat(new ValueListItem[] { new ValueListItem(current.OutdoorUnitNo) });
                }
            }

            ValueList valueList = new ValueList();
            valueList.ValueListItems.AddRange(items.ToArray());
            row.Cells["OutdoorUnitNo"].ValueList = valueList;

            // In secret mode the unit's OutdoorUnitNo is reset to the first item, or 0 when the
            // list is empty.
            if (IsSecretMode)
            {
                SourceItems[row.ListIndex].OutdoorUnitNo = items.FirstOrDefault().GetOrDefault(x => (int)x.DataValue, 0);
            }
        }

        /// <summary>
        /// 室内数が上限に達していないか検証します
        /// </summary>
        private void ValidateMaxUnit()
        {
            // Adding a unit when the count already equals the limit throws; for example, a limit
            // of 64 and 64 units.
            if (ConstUtility.GetMaxIndoor(Settings, true) <= Settings.GetIndoorCount(true))
            {
                throw new ApplicationException(GetMessage(MessageID.E_SFC2382));
            }
        }

        /// <summary>
        /// 選択行を複写できるか検証します
        /// </summary>
        private void ValidateCopy()
        {
            Dictionary<int, int> copyIndoorCache = new Dictionary<int, int>();

            // Example: a limit of 64 and 62 units fails at the third selected row (index 2),
            // because 62 + 3 > 64.
            Grid.GetSelectedRows().Iterate((r, i) =>
            {
                if (ConstUtility.GetMaxIndoor(Settings, true) < Settings.GetIndoorCount(true) + i + 1)
                {
                    throw new ApplicationException(GetMessage(MessageID.E_SFC2382));
                }

                IndoorViewModel item = SourceItems[r.ListIndex];
                // A unit name that could not be incremented within the column's length limit stops
                // the copy.
                if (IsOverIncrementStringLength("UnitName", item.UnitName, true))
                {
                    throw new ApplicationException(GetMessage(MessageID.W_SFC2391));
                }

                // アドレスごとの複写数を集計
                int count;
                // Counts copies per address, with a null Address counted under 0.
                copyIndoorCache.TryGetValue(item.Address.GetValueOrDefault(), out count);
                copyIndoorCache.AddOrUpdate(item.Address.GetValueOrDefault(), count + 1);
            });

            copyIndoorCache.Keys.Iterate(key =>
            {
                // Example: address 1 holds 7 units with a same-line limit of 8, so copying two of
                // its rows gives 9 and throws.
                if (Settings.GetIndoorCount(key, false) + copyIndoorCache[key] > ConstUtility.GetIndoorMaxSameLine(Settings))
                {
                    throw new ApplicationException(GetMessage(MessageID.E_SFC2375, GetMessage(Settings.InterfaceNoMessageID()), ConstUtility.GetIndoorMaxSameLine(Settings)));
                }
            });
        }

        /// <summary>
        /// 指定した室内を複写します
        /// </summary>
        /// <param name="baseItem">複写元</param>
        /// <param name="count">複写する数</param>
        private void Copy(IndoorViewModel baseItem, int count = 1)
        {
            // Each copy is made from the previous copy and appended to the zone; a count of 0 adds
            // nothing.
            IndoorViewModel next = baseItem;
            Enumerable.Range(0, count).Iterate(_ =>
            {
                IndoorViewModel copy = next.GetCopyBase();
                Settings.ZoneSetting.Add(copy.GetSetting());
                next = copy;
            });
        }

        /// <summary>
        /// 旧親機の設定を引き継ぎます
        /// </summary>
        /// <param name="indoor">室内設定</param>
        /// <param name="oldParentID">旧親機番号</param>
        private void UpdateSettingFromOldParent(IndoorSetting indoor, int oldParentID)
        {
            // Skips units that are still children and old parent numbers below 1.
            if (indoor.IsChild() || oldParentID < 1) return;

            IndoorSetting oldParent = Settings.ZoneSetting.GetIndoorSetting(oldParentID);
            if (oldParent == null) return;

            // Only BACnet inherits anything: the old parent's control link is cloned, and custom
            // or generic units then get fresh control modes for their own type.
            if (Settings.IsBACnet())
            {
                indoor.ControlLink = oldParent.ControlLink.Clone();
                if (indoor.IsCustom || indoor.IsGeneric)
                {
                    indoor.ControlLink.Mode = SettingUtility.InitializeControlModeEntity(indoor, Settings.SystemSetting.TemperatureUnit, Settings.ServerType);
                    indoor.ControlLink.AtwMode = SettingUtility.InitializeAtwControlModeEntity(indoor, Settings.SystemSetting.TemperatureUnit, true);
                    SettingUtility.ChangeControlMode(Settings, indoor);
                }
            }
        }

        /// <summary>
        /// 子機になった室内の旧子機の親子関係を解除します
        /// </summary>
        /// <param name="indoor">室内設定</param>
        private void UpdateSettingToOldChild(IndoorSetting indoor)
        {
            // Runs only for units that are not parents; units that named it as parent lose that
            // link and their serial number.
            if (indoor.IsParent) return;

            // Custom and generic units on the same server keep their parent link.
            Settings.GetIndoors()
                .Where(s => indoor.Server == s.Server && indoor.ModelID == s.ParentID && !s.IsCustom && !s.IsGeneric)
                .Iterate(s =>
                {
                    s.ParentID = 0;
                    s.LocalSerialNo = 0;
                    if (Settings.IsBACnet())
                    {
                        // Under BACnet each detached unit gets its own clone of this unit's
                        // control link.
                        s.ControlLink = indoor.ControlLink.Clone();
                    }
                });
        }

        /// <summary>
        /// 親子機の値を一致させます
        /// </summary>
        /// <param name="indoor">室内設定</param>
        private void UpdateChildrenValue(IndoorSetting indoor)
        {
            // Copies the zone, central address, serial number and channel fields; under BACnet the
            // target's control link is replaced with a new empty one.
            void copyValue(IndoorSetting target, IndoorSetting source)
            {
                target.FloorNo = source.FloorNo;
                target.TenantNo = source.TenantNo;
                target.AreaNo = source.AreaNo;
                target.CentralAddress = source.CentralAddress;
                target.LocalSerialNo = source.LocalSerialNo;
                target.DoorLockChannel = source.DoorLockChannel;
                target.FireAlarmChannel = source.FireAlarmChannel;
                target.PowerMeterChannel = source.PowerMeterChannel;
                target.InputStopChannel = source.InputStopChannel;
                target.InputOperationChannel = source.InputOperationChannel;
                target.OutputAlarmChannel = source.OutputAlarmChannel;
                target.OutputOperationChannel = source.OutputOperationChannel;
                target.OutputRefrigerantLeakChannel = source.OutputRefrigerantLeakChannel;
                if (Settings.IsBACnet())
                {
                    target.ControlLink = new ControlIndoorSetting();
                }
            }

            // A parent pushes its values to every child on the same server that names it.
            if (indoor.IsParent)
            {
                // 親機の値を子機へ反映
                Settings.GetIndoors()
                    .Where(s => indoor.Server == s.Server && indoor.ModelID == s.ParentID)
                    .Iterate(s => { copyValue(s, indoor); });
                return;
            }

            // 親機の値を自身へ反映
            IndoorSetting parent = Settings.GetIndoors().FirstOrDefault(s => indoor.Server == s.Server && indoor.ParentID == s.ModelID);
            if (parent == null) return;

            copyValue(indoor, parent);
        }

        /// <summary>
        /// 室内番号のソート順を切り替えます
        /// </summary>
        private void SwitchSortForNo()
        {
            // Clears all sort indicators and sets the "No" column to the opposite of
            // IsColumnNoSortAscending as read at that point.
            TryBeginUpdate(() =>
            {
                Grid.GetColumns(true).Iterate(c => { c.SortIndicator = SortIndicator.None; });
                Grid.GetColumn("No").SortIndicator = IsColumnNoSortAscending ? SortIndicator.Descending : SortIndicator.Ascending;
            });
        }

        /// <summary>
        /// Non-128 touch screens hide the five input and output channel columns; 128-unit touch
        /// screens hide none here.
        /// </summary>
        private IEnumerable<string> GetHiddenKeysForTouchScreen()
        {
            if (!Settings.Is128TouchScreen())
            {
                IEnumerable<string> keys = new string[]
                {
                    "InputStopChannel",
                    "InputOperationChannel",
                    "OutputAlarmChannel",
                    "OutputOperationChannel",
                    "OutputRefrigerantLeakChannel",
                };
                return keys;
            }
            return Enumerable.Empty<string>();
        }

        /// <summary>
        /// Compliant series always hide the five input and output channel columns.
        /// </summary>
        private IEnumerable<string> GetHiddenKeysForCompliant()
        {
            return new string[]
            {
                "InputStopChannel",
                "InputOperationChannel",
                "OutputAlarmChannel",
                "OutputOperationChannel",
                "OutputRefrigerantLeakChannel",
            };
        }

        /// <summary>
        /// Besides returning keys, this disables the LocalSerialNo column; BNIF setups also hide
        /// Address.
        /// </summary>
        private IEnumerable<string> GetHiddenKeysForBACnet()
        {
            Grid.GetColumn("LocalSerialNo").SetEnabled(false);
            return new string[]
            {
                "FloorNo",
                "TenantNo",
                "AreaNo",
                "FireAlarmChannel",
                "DoorLockChannel",
                "InputStopChannel",
                "InputOperationChannel",
                "OutputAlarmChannel",
                "OutputOperationChannel",
                "OutputRefrigerantLeakChannel",
                "PowerMeterChannel",
                "GeneralPurposeInterfaceIndoor",
            }
            .AsEnumerable()
            .ConcatOrSelf(Settings.IsBNIF(), "Address");
        }

        /// <summary>
        /// Chiller remote hides nothing beyond the common rules.
        /// </summary>
        private IEnumerable<string> GetHiddenKeysForChillerRemote()
        {
            return Enumerable.Empty<string>();
        }

        /// <summary>
        /// Like BACnet, this disables LocalSerialNo and hides the same list, but never Address.
        /// </summary>
        private IEnumerable<string> GetHiddenKeysForMultiRemote()
        {
            Grid.GetColumn("LocalSerialNo").SetEnabled(false);
            return new string[]
            {
                "FloorNo",
                "TenantNo",
                "AreaNo",
                "FireAlarmChannel",
                "DoorLockChannel",
                "InputStopChannel",
                "InputOperationChannel",
                "OutputAlarmChannel",
                "OutputOperationChannel",
                "OutputRefrigerantLeakChannel",
                "PowerMeterChannel",
                "GeneralPurposeInterfaceIndoor",
            };
        }

        /// <summary>
        /// Used for SDCI; unlike multi-remote it keeps FloorNo visible.
        /// </summary>
        private IEnumerable<string> GetHiddenKeysForWifiControl()
        {
            return new string[]
            {
                "TenantNo",
                "AreaNo",
                "FireAlarmChannel",
                "DoorLockChannel",
                "InputStopChannel",
                "InputOperationChannel",
                "OutputAlarmChannel",
                "OutputOperationChannel",
                "OutputRefrigerantLeakChannel",
                "PowerMeterChannel",
                "GeneralPurposeInterfaceIndoor",
            };
        }

        /// <summary>
        /// タッチスクリーン用の表示メッセージをヘッダキャプションに追加します
        /// </summary>
        /// <param name="columnKey">列キー</param>
        private void insertTouchScreenDisplayMessage(string columnKey)
        {
            // Wraps the current caption in the SFC210 message, so each call adds another wrap
            // around whatever caption is there.
            Grid.GetColumn(columnKey).Header.Caption = GetMessage(MessageID.SFC210, Grid.GetColumn(columnKey).Header.Caption);
        }

        #endregion

        #region デザイナー

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージド リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            // Releases the components container only on explicit disposal, then lets the base
            // class clean up.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: 24 bound columns with No and IsParent hidden, the LineAddress editors
        /// added as invisible child controls, and the grid docked to fill the control.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("IndoorViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Address");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CentralAddress");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LineAddress");
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelNo");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentID");
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ModelName");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitName");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ConnectRemoteControl");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FloorNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TenantNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AreaNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DoorLockChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FireAlarmChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InputStopChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InputOperationChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutputAlarmChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutputOperationChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutputRefrigerantLeakChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn20 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerMeterChannel");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn21 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("GeneralPurposeInterfaceIndoor");
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn22 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("OutdoorUnitNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn23 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LocalSerialNo");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn24 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsParent");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            this.DefaultAddressNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.IndoorGrid = new BasicGrid();
            this.IndoorViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.MultiAddressLegacyNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.CustomAddressLegacyNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.GeneralAddressLegacyNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.SortNoButton = new System.Windows.Forms.Button();
            this.IndoorContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.ContextCellCopyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ContextCellIncrementToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.MultiAddressNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.CustomAddressNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.GeneralAddressNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.RacAddressNumericEditor = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            ((System.ComponentModel.ISupportInitialize)(this.DefaultAddressNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IndoorGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.IndoorViewModelBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.MultiAddressLegacyNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CustomAddressLegacyNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralAddressLegacyNumericEditor)).BeginInit();
            this.IndoorContextMenuStrip.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.MultiAddressNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.CustomAddressNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralAddressNumericEditor)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.RacAddressNumericEditor)).BeginInit();
            this.SuspendLayout();
            // 
            // DefaultAddressNumericEditor
            // 
            appearance1.TextHAlignAsString = "Right";
            this.DefaultAddressNumericEditor.Appearance = appearance1;
            this.DefaultAddressNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.DefaultAddressNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.DefaultAddressNumericEditor.Location = new System.Drawing.Point(229, 223);
            this.DefaultAddressNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.DefaultAddressNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.DefaultAddressNumericEditor.MaskInput = "nn";
            this.DefaultAddressNumericEditor.MaxValue = 32;
            this.DefaultAddressNumericEditor.MinValue = 1;
            this.DefaultAddressNumericEditor.Name = "DefaultAddressNumericEditor";
            this.DefaultAddressNumericEditor.Nullable = true;
            this.DefaultAddressNumericEditor.PromptChar = ' ';
            this.DefaultAddressNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.DefaultAddressNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.DefaultAddressNumericEditor.SpinIncrement = 1;
            this.DefaultAddressNumericEditor.TabIndex = 5;
            this.DefaultAddressNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.DefaultAddressNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.DefaultAddressNumericEditor.Visible = false;
            // 
            // IndoorGrid
            // 
            this.IndoorGrid.DataSource = this.IndoorViewModelBindingSource;
            appearance2.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.IndoorGrid.DisplayLayout.Appearance = appearance2;
            ultraGridColumn1.Header.Editor = null;
            ultraGridColumn1.Header.Fixed = true;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn1.Hidden = true;
            ultraGridColumn2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.Fixed = true;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn2.MinWidth = 50;
            ultraGridColumn2.NullText = "_";
            ultraGridColumn2.RowLayoutColumnInfo.OriginX = 0;
            ultraGridColumn2.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn2.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn2.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn2.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownValidate;
            ultraGridColumn2.Width = 50;
            appearance3.TextHAlignAsString = "Right";
            ultraGridColumn3.CellAppearance = appearance3;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.Fixed = true;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.MaskInput = "nn";
            ultraGridColumn3.MinWidth = 50;
            ultraGridColumn3.PromptChar = ' ';
            ultraGridColumn3.RowLayoutColumnInfo.OriginX = 2;
            ultraGridColumn3.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn3.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn3.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn3.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn3.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerPositiveWithSpin;
            ultraGridColumn3.Width = 70;
            appearance4.TextHAlignAsString = "Right";
            ultraGridColumn4.CellAppearance = appearance4;
            ultraGridColumn4.EditorComponent = this.DefaultAddressNumericEditor;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.Fixed = true;
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn4.MinWidth = 50;
            ultraGridColumn4.PromptChar = ' ';
            ultraGridColumn4.RowLayoutColumnInfo.OriginX = 4;
            ultraGridColumn4.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn4.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn4.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn4.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn4.Width = 70;
            appearance5.TextHAlignAsString = "Right";
            ultraGridColumn5.CellAppearance = appearance5;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.Fixed = true;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.MinValue = 1;
            ultraGridColumn5.MinWidth = 50;
            ultraGridColumn5.PromptChar = ' ';
            ultraGridColumn5.RowLayoutColumnInfo.OriginX = 6;
            ultraGridColumn5.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn5.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn5.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn5.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
            appearance6.TextHAlignAsString = "Right";
            ultraGridColumn6.CellAppearance = appearance6;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.Fixed = true;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.MaskInput = "nnn";
            ultraGridColumn6.MinWidth = 50;
            ultraGridColumn6.PromptChar = ' ';
            ultraGridColumn6.RowLayoutColumnInfo.OriginX = 8;
            ultraGridColumn6.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn6.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn6.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn6.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerPositiveWithSpin;
            ultraGridColumn7.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance7.Cursor = System.Windows.Forms.Cursors.Hand;
            ultraGridColumn7.CellAppearance = appearance7;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.Fixed = true;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.MinWidth = 100;
            ultraGridColumn7.RowLayoutColumnInfo.OriginX = 10;
            ultraGridColumn7.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn7.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn7.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn7.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn8.Header.Editor = null;
            ultraGridColumn8.Header.Fixed = true;
            ultraGridColumn8.Header.VisiblePosition = 7;
            ultraGridColumn8.MaxLength = 100;
            ultraGridColumn8.MinWidth = 100;
            ultraGridColumn8.RowLayoutColumnInfo.OriginX = 12;
            ultraGridColumn8.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn8.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn8.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn8.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn8.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn9.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn9.Header.Editor = null;
            ultraGridColumn9.Header.VisiblePosition = 8;
            ultraGridColumn9.MinWidth = 50;
            ultraGridColumn9.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn10.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn10.Header.Editor = null;
            ultraGridColumn10.Header.VisiblePosition = 9;
            ultraGridColumn10.MinWidth = 50;
            ultraGridColumn10.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn10.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn10.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn11.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn11.Header.Editor = null;
            ultraGridColumn11.Header.VisiblePosition = 10;
            ultraGridColumn11.MinWidth = 50;
            ultraGridColumn11.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn11.RowLayoutColumnInfo.SpanY = 2;
            ultraGridColumn11.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn12.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.Header.VisiblePosition = 11;
            ultraGridColumn12.MinWidth = 50;
            ultraGridColumn12.RowLayoutColumnInfo.OriginX = 18;
            ultraGridColumn12.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn12.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn12.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn12.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn12.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn13.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn13.Header.Editor = null;
            ultraGridColumn13.Header.VisiblePosition = 12;
            ultraGridColumn13.MinWidth = 50;
            ultraGridColumn13.RowLayoutColumnInfo.OriginX = 20;
            ultraGridColumn13.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn13.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn13.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn13.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn13.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn14.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn14.Header.Editor = null;
            ultraGridColumn14.Header.VisiblePosition = 13;
            ultraGridColumn14.MinWidth = 50;
            ultraGridColumn14.RowLayoutColumnInfo.OriginX = 22;
            ultraGridColumn14.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn14.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn14.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn14.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn14.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn15.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.Header.VisiblePosition = 14;
            ultraGridColumn15.MinWidth = 50;
            ultraGridColumn15.RowLayoutColumnInfo.OriginX = 24;
            ultraGridColumn15.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn15.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn15.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn15.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn15.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn16.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.Header.VisiblePosition = 15;
            ultraGridColumn16.MinWidth = 50;
            ultraGridColumn16.RowLayoutColumnInfo.OriginX = 26;
            ultraGridColumn16.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn16.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn16.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn16.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn16.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn17.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn17.Header.Editor = null;
            ultraGridColumn17.Header.VisiblePosition = 16;
            ultraGridColumn17.MinWidth = 50;
            ultraGridColumn17.RowLayoutColumnInfo.OriginX = 28;
            ultraGridColumn17.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn17.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn17.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn17.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn17.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn18.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn18.Header.Editor = null;
            ultraGridColumn18.Header.VisiblePosition = 17;
            ultraGridColumn18.MinWidth = 50;
            ultraGridColumn18.RowLayoutColumnInfo.OriginX = 30;
            ultraGridColumn18.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn18.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn18.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn18.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn18.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn19.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn19.Header.Editor = null;
            ultraGridColumn19.Header.VisiblePosition = 18;
            ultraGridColumn19.MinWidth = 50;
            ultraGridColumn19.RowLayoutColumnInfo.OriginX = 32;
            ultraGridColumn19.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn19.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn19.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn19.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn19.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn20.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn20.Header.Editor = null;
            ultraGridColumn20.Header.VisiblePosition = 19;
            ultraGridColumn20.MinWidth = 50;
            ultraGridColumn20.RowLayoutColumnInfo.OriginX = 34;
            ultraGridColumn20.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn20.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn20.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn20.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn20.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance8.TextHAlignAsString = "Right";
            ultraGridColumn21.CellAppearance = appearance8;
            ultraGridColumn21.Header.Editor = null;
            ultraGridColumn21.Header.VisiblePosition = 20;
            ultraGridColumn21.MaskInput = "nnnnn.nn";
            ultraGridColumn21.MaxValue = 99999.99D;
            ultraGridColumn21.MinValue = 0D;
            ultraGridColumn21.MinWidth = 80;
            ultraGridColumn21.PromptChar = ' ';
            ultraGridColumn21.RowLayoutColumnInfo.OriginX = 36;
            ultraGridColumn21.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn21.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn21.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn21.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn21.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DoubleWithSpin;
            ultraGridColumn22.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditorDisplay;
            ultraGridColumn22.Header.Editor = null;
            ultraGridColumn22.Header.VisiblePosition = 21;
            ultraGridColumn22.MinWidth = 50;
            ultraGridColumn22.RowLayoutColumnInfo.OriginX = 38;
            ultraGridColumn22.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn22.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn22.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn22.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn22.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn23.Header.Editor = null;
            ultraGridColumn23.Header.VisiblePosition = 22;
            ultraGridColumn23.MaskInput = "nnn";
            ultraGridColumn23.MinWidth = 50;
            ultraGridColumn23.PromptChar = ' ';
            ultraGridColumn23.RowLayoutColumnInfo.OriginX = 40;
            ultraGridColumn23.RowLayoutColumnInfo.OriginY = 0;
            ultraGridColumn23.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(0, 20);
            ultraGridColumn23.RowLayoutColumnInfo.SpanX = 2;
            ultraGridColumn23.RowLayoutColumnInfo.SpanY = 4;
            ultraGridColumn23.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerPositiveWithSpin;
            ultraGridColumn24.Header.Editor = null;
            ultraGridColumn24.Header.VisiblePosition = 23;
            ultraGridColumn24.Hidden = true;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3,
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6,
            ultraGridColumn7,
            ultraGridColumn8,
            ultraGridColumn9,
            ultraGridColumn10,
            ultraGridColumn11,
            ultraGridColumn12,
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn15,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn18,
            ultraGridColumn19,
            ultraGridColumn20,
            ultraGridColumn21,
            ultraGridColumn22,
            ultraGridColumn23,
            ultraGridColumn24});
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance9.TextHAlignAsString = "Center";
            appearance9.TextVAlignAsString = "Middle";
            ultraGridBand1.Override.RowSelectorAppearance = appearance9;
            ultraGridBand1.Override.RowSelectorHeaderStyle = Infragistics.Win.UltraWinGrid.RowSelectorHeaderStyle.SeparateElement;
            ultraGridBand1.Override.RowSelectorNumberStyle = Infragistics.Win.UltraWinGrid.RowSelectorNumberStyle.RowIndex;
            ultraGridBand1.Override.RowSelectorWidth = 30;
            this.IndoorGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.IndoorGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.IndoorGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.IndoorGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance10.AlphaLevel = ((short)(240));
            appearance10.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.IndoorGrid.DisplayLayout.Override.ActiveCellAppearance = appearance10;
            this.IndoorGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.IndoorGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.IndoorGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.IndoorGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.IndoorGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.IndoorGrid.DisplayLayout.Override.AllowMultiCellOperations = ((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation)((Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Copy | Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.Paste)));
            appearance11.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.IndoorGrid.DisplayLayout.Override.CellAppearance = appearance11;
            appearance12.TextHAlignAsString = "Left";
            this.IndoorGrid.DisplayLayout.Override.EditCellAppearance = appearance12;
            this.IndoorGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.IndoorGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.IndoorGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.IndoorGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.IndoorGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.IndoorGrid.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Extended;
            this.IndoorGrid.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.IndoorGrid.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Extended;
            this.IndoorGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.IndoorGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = Properties.Resources.RowSelectorBlankImage;
            this.IndoorGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = Properties.Resources.RowSelectorBlankImage;
            this.IndoorGrid.DisplayLayout.RowSelectorImages.DataChangedImage = Properties.Resources.RowSelectorBlankImage;
            this.IndoorGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.IndoorGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.IndoorGrid.DisplayLayout.UseFixedHeaders = true;
            this.IndoorGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.IndoorGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.IndoorGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.IndoorGrid.Location = new System.Drawing.Point(0, 0);
            this.IndoorGrid.Name = "IndoorGrid";
            this.IndoorGrid.SheetKey = null;
            this.IndoorGrid.Size = new System.Drawing.Size(650, 245);
            this.IndoorGrid.TabIndex = 0;
            this.IndoorGrid.Text = "indoor";
            this.IndoorGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.IndoorGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // IndoorViewModelBindingSource
            // 
            this.IndoorViewModelBindingSource.DataSource = typeof(IndoorViewModel);
            // 
            // MultiAddressLegacyNumericEditor
            // 
            appearance13.TextHAlignAsString = "Right";
            this.MultiAddressLegacyNumericEditor.Appearance = appearance13;
            this.MultiAddressLegacyNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.MultiAddressLegacyNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.MultiAddressLegacyNumericEditor.Location = new System.Drawing.Point(547, 223);
            this.MultiAddressLegacyNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.MultiAddressLegacyNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.MultiAddressLegacyNumericEditor.MaskInput = "nn";
            this.MultiAddressLegacyNumericEditor.MaxValue = 28;
            this.MultiAddressLegacyNumericEditor.MinValue = 1;
            this.MultiAddressLegacyNumericEditor.Name = "MultiAddressLegacyNumericEditor";
            this.MultiAddressLegacyNumericEditor.Nullable = true;
            this.MultiAddressLegacyNumericEditor.PromptChar = ' ';
            this.MultiAddressLegacyNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.MultiAddressLegacyNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.MultiAddressLegacyNumericEditor.SpinIncrement = 1;
            this.MultiAddressLegacyNumericEditor.TabIndex = 2;
            this.MultiAddressLegacyNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.MultiAddressLegacyNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.MultiAddressLegacyNumericEditor.Visible = false;
            // 
            // CustomAddressLegacyNumericEditor
            // 
            appearance14.TextHAlignAsString = "Right";
            this.CustomAddressLegacyNumericEditor.Appearance = appearance14;
            this.CustomAddressLegacyNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.CustomAddressLegacyNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.CustomAddressLegacyNumericEditor.Location = new System.Drawing.Point(441, 223);
            this.CustomAddressLegacyNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.CustomAddressLegacyNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.CustomAddressLegacyNumericEditor.MaskInput = "nn";
            this.CustomAddressLegacyNumericEditor.MaxValue = 30;
            this.CustomAddressLegacyNumericEditor.MinValue = 1;
            this.CustomAddressLegacyNumericEditor.Name = "CustomAddressLegacyNumericEditor";
            this.CustomAddressLegacyNumericEditor.Nullable = true;
            this.CustomAddressLegacyNumericEditor.PromptChar = ' ';
            this.CustomAddressLegacyNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.CustomAddressLegacyNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.CustomAddressLegacyNumericEditor.SpinIncrement = 1;
            this.CustomAddressLegacyNumericEditor.TabIndex = 3;
            this.CustomAddressLegacyNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.CustomAddressLegacyNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.CustomAddressLegacyNumericEditor.Visible = false;
            // 
            // GeneralAddressLegacyNumericEditor
            // 
            appearance15.TextHAlignAsString = "Right";
            this.GeneralAddressLegacyNumericEditor.Appearance = appearance15;
            this.GeneralAddressLegacyNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.GeneralAddressLegacyNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.GeneralAddressLegacyNumericEditor.Location = new System.Drawing.Point(335, 223);
            this.GeneralAddressLegacyNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.GeneralAddressLegacyNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.GeneralAddressLegacyNumericEditor.MaskInput = "nn";
            this.GeneralAddressLegacyNumericEditor.MaxValue = 31;
            this.GeneralAddressLegacyNumericEditor.MinValue = 31;
            this.GeneralAddressLegacyNumericEditor.Name = "GeneralAddressLegacyNumericEditor";
            this.GeneralAddressLegacyNumericEditor.Nullable = true;
            this.GeneralAddressLegacyNumericEditor.PromptChar = ' ';
            this.GeneralAddressLegacyNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.GeneralAddressLegacyNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.GeneralAddressLegacyNumericEditor.SpinIncrement = 1;
            this.GeneralAddressLegacyNumericEditor.TabIndex = 4;
            this.GeneralAddressLegacyNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.GeneralAddressLegacyNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.GeneralAddressLegacyNumericEditor.Value = 31;
            this.GeneralAddressLegacyNumericEditor.Visible = false;
            // 
            // SortNoButton
            // 
            this.SortNoButton.BackColor = System.Drawing.Color.Transparent;
            this.SortNoButton.FlatAppearance.BorderSize = 0;
            this.SortNoButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent;
            this.SortNoButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent;
            this.SortNoButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.SortNoButton.Location = new System.Drawing.Point(2, 2);
            this.SortNoButton.Name = "SortNoButton";
            this.SortNoButton.Size = new System.Drawing.Size(28, 18);
            this.SortNoButton.TabIndex = 6;
            this.SortNoButton.TabStop = false;
            this.SortNoButton.Text = "*";
            this.SortNoButton.UseMnemonic = false;
            this.SortNoButton.UseVisualStyleBackColor = false;
            // 
            // IndoorContextMenuStrip
            // 
            this.IndoorContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.ContextCellCopyToolStripMenuItem,
            this.ContextCellIncrementToolStripMenuItem});
            this.IndoorContextMenuStrip.Name = "ModelContextMenuStrip";
            this.IndoorContextMenuStrip.Size = new System.Drawing.Size(198, 48);
            // 
            // ContextCellCopyToolStripMenuItem
            // 
            this.ContextCellCopyToolStripMenuItem.Name = "ContextCellCopyToolStripMenuItem";
            this.ContextCellCopyToolStripMenuItem.Size = new System.Drawing.Size(197, 22);
            this.ContextCellCopyToolStripMenuItem.Text = "cell copy from top";
            // 
            // ContextCellIncrementToolStripMenuItem
            // 
            this.ContextCellIncrementToolStripMenuItem.Name = "ContextCellIncrementToolStripMenuItem";
            this.ContextCellIncrementToolStripMenuItem.Size = new System.Drawing.Size(197, 22);
            this.ContextCellIncrementToolStripMenuItem.Text = "cell increment from top";
            // 
            // MultiAddressNumericEditor
            // 
            appearance16.TextHAlignAsString = "Right";
            this.MultiAddressNumericEditor.Appearance = appearance16;
            this.MultiAddressNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.MultiAddressNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.MultiAddressNumericEditor.Location = new System.Drawing.Point(547, 198);
            this.MultiAddressNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.MultiAddressNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.MultiAddressNumericEditor.MaskInput = "nnn";
            this.MultiAddressNumericEditor.MaxValue = 28;
            this.MultiAddressNumericEditor.MinValue = 1;
            this.MultiAddressNumericEditor.Name = "MultiAddressNumericEditor";
            this.MultiAddressNumericEditor.Nullable = true;
            this.MultiAddressNumericEditor.PromptChar = ' ';
            this.MultiAddressNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.MultiAddressNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.MultiAddressNumericEditor.SpinIncrement = 1;
            this.MultiAddressNumericEditor.TabIndex = 7;
            this.MultiAddressNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.MultiAddressNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.MultiAddressNumericEditor.Visible = false;
            // 
            // CustomAddressNumericEditor
            // 
            appearance17.TextHAlignAsString = "Right";
            this.CustomAddressNumericEditor.Appearance = appearance17;
            this.CustomAddressNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.CustomAddressNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.CustomAddressNumericEditor.Location = new System.Drawing.Point(441, 198);
            this.CustomAddressNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.CustomAddressNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.CustomAddressNumericEditor.MaskInput = "nnn";
            this.CustomAddressNumericEditor.MaxValue = 128;
            this.CustomAddressNumericEditor.MinValue = 1;
            this.CustomAddressNumericEditor.Name = "CustomAddressNumericEditor";
            this.CustomAddressNumericEditor.Nullable = true;
            this.CustomAddressNumericEditor.PromptChar = ' ';
            this.CustomAddressNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.CustomAddressNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.CustomAddressNumericEditor.SpinIncrement = 1;
            this.CustomAddressNumericEditor.TabIndex = 8;
            this.CustomAddressNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.CustomAddressNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.CustomAddressNumericEditor.Visible = false;
            // 
            // GeneralAddressNumericEditor
            // 
            appearance18.TextHAlignAsString = "Right";
            this.GeneralAddressNumericEditor.Appearance = appearance18;
            this.GeneralAddressNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.GeneralAddressNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.GeneralAddressNumericEditor.Location = new System.Drawing.Point(335, 198);
            this.GeneralAddressNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.GeneralAddressNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.GeneralAddressNumericEditor.MaskInput = "nnn";
            this.GeneralAddressNumericEditor.MaxValue = 128;
            this.GeneralAddressNumericEditor.MinValue = 31;
            this.GeneralAddressNumericEditor.Name = "GeneralAddressNumericEditor";
            this.GeneralAddressNumericEditor.Nullable = true;
            this.GeneralAddressNumericEditor.PromptChar = ' ';
            this.GeneralAddressNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.GeneralAddressNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.GeneralAddressNumericEditor.SpinIncrement = 1;
            this.GeneralAddressNumericEditor.TabIndex = 9;
            this.GeneralAddressNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.GeneralAddressNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.GeneralAddressNumericEditor.Value = 31;
            this.GeneralAddressNumericEditor.Visible = false;
            // 
            // RacAddressNumericEditor
            // 
            appearance19.TextHAlignAsString = "Right";
            this.RacAddressNumericEditor.Appearance = appearance19;
            this.RacAddressNumericEditor.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.VisualStudio2005;
            this.RacAddressNumericEditor.ImeMode = System.Windows.Forms.ImeMode.Disable;
            this.RacAddressNumericEditor.Location = new System.Drawing.Point(229, 198);
            this.RacAddressNumericEditor.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.RacAddressNumericEditor.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
            this.RacAddressNumericEditor.MaskInput = "nn";
            this.RacAddressNumericEditor.MaxValue = 29;
            this.RacAddressNumericEditor.MinValue = 29;
            this.RacAddressNumericEditor.Name = "RacAddressNumericEditor";
            this.RacAddressNumericEditor.Nullable = true;
            this.RacAddressNumericEditor.PromptChar = ' ';
            this.RacAddressNumericEditor.Size = new System.Drawing.Size(100, 19);
            this.RacAddressNumericEditor.SpinButtonDisplayStyle = Infragistics.Win.ButtonDisplayStyle.OnMouseEnter;
            this.RacAddressNumericEditor.SpinIncrement = 1;
            this.RacAddressNumericEditor.TabIndex = 10;
            this.RacAddressNumericEditor.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.RacAddressNumericEditor.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.RacAddressNumericEditor.Value = 29;
            this.RacAddressNumericEditor.Visible = false;
            // 
            // IndoorGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.RacAddressNumericEditor);
            this.Controls.Add(this.GeneralAddressNumericEditor);
            this.Controls.Add(this.CustomAddressNumericEditor);
            this.Controls.Add(this.MultiAddressNumericEditor);
            this.Controls.Add(this.SortNoButton);
            this.Controls.Add(this.DefaultAddressNumericEditor);
            this.Controls.Add(this.GeneralAddressLegacyNumericEditor);
            this.Controls.Add(this.CustomAddressLegacyNumericEditor);
            this.Controls.Add(this.MultiAddressLegacyNumericEditor);
            this.Controls.Add(this.IndoorGrid);
            this.Name = "IndoorGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.DefaultAddressNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IndoorGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.IndoorViewModelBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.MultiAddressLegacyNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CustomAddressLegacyNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralAddressLegacyNumericEditor)).EndInit();
            this.IndoorContextMenuStrip.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.MultiAddressNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.CustomAddressNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.GeneralAddressNumericEditor)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.RacAddressNumericEditor)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
