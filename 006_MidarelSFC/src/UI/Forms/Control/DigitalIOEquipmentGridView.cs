/*
 * Shows the digital-IO equipment settings in an editable grid that is bound to
 * Settings.DigitalIOEquipmentSettings. Add, Copy, MultiCopy, Remove and the zone-name updates
 * change that list first and then call UpdateDataSource, which rebinds the grid, so grid rows and
 * list items share the same index. Initialize must run before the other operations: it relies on
 * base.Initialize having set Settings and the message manager, and it fills the drop-downs, hides
 * columns and attaches the context menu. Grid event handlers remove the context menu while a cell
 * is being edited, show a one-time answer-back warning, and report which operations are available
 * through OnGridOperation and OnEdited.
 */
using Infragistics.Shared;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using VALRIVIA.Framework.UI.Forms.Control;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;
#pragma warning disable IDE0080
#pragma warning disable IDE0059
#pragma warning disable IDE0060
#pragma warning disable CA1822

namespace Midarel.SFC.UI.Forms.Control;


/// <summary>DIO装置とチャンネルを紐づける設定を表示するグリッドを表す。</summary>
public partial class DigitalIOEquipmentGridView : AbstractGridView
{
    #region プロパティ

    /// <summary>DIO装置とチャンネルを紐づける設定を表示するグリッドを取得する。</summary>
    public override BasicGrid Grid => DigitalIOEquipmentGrid;

    /// <summary>操作応答の警告メッセージを1回だけ表示するように判定する変数を取得または設定する。</summary>
    private bool CanFirstTimeMessageAnswerBack { get; set; } = true;

    /// <summary>グリッドのデータソースの設定を保持するリストを取得する。</summary>
    private DigitalIOEquipmentSettingCollection SourceItems => (Grid.DataSource as DigitalIOEquipmentSettingCollection) ?? new DigitalIOEquipmentSettingCollection();

    /// <summary>枠数を取得する。</summary>
    private int MaxDigitalIOEquipment => ConstUtility.GetMaxDigitalIOEquipment();

    #endregion

    #region コンストラクタ

    public DigitalIOEquipmentGridView()
    {
        // This must come first: Grid returns the designer-created DigitalIOEquipmentGrid field,
        // which is null until InitializeComponent assigns it.
        this.InitializeComponent();

        // If the grid is missing, no handler below is attached, so none of the editing, selection
        // or context-menu behaviour exists.
        if (this.Grid == null) return;

        // フォーカス遷移で値が入力された対応
        this.Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
        // セル編集後のイベントでセルの値を取得する
        this.Grid.AfterCellUpdate += Grid_AfterCellUpdate;
        // 行選択後のイベントで選択行の値を取得する
        this.Grid.AfterSelectChange += Grid_AfterSelectChange;

        // セル編集前のイベントでコピー機能を無効にする
        this.Grid.BeforeEnterEditMode += Grid_BeforeEnterEditMode;
        // セル編集終了前のイベントで編集値を有効にする
        this.Grid.BeforeExitEditMode += Grid_BeforeExitEditMode;
        // セル編集終了後のイベントでコピー機能を有効にする
        this.Grid.AfterExitEditMode += Grid_AfterExitEditMode;
        // フォーカスが外れた場合、編集終了
        this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);

        // Both menu items act on the current selection; Grid_AfterSelectChange and SetValue decide
        // whether they are enabled.
        this.ContextCellCopyToolStripMenuItem.Click += (_, __) => this.CopyValueFromTopCell();
        this.ContextCellIncrementToolStripMenuItem.Click += (_, __) => this.IncrementValueFromTopCell();
    }

    /// <summary>
    /// Runs after every selection change to recompute which toolbar operations and context-menu
    /// items apply.
    /// </summary>
    private void Grid_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
    {
        try
        {
            var selectedRows = this.Grid.GetSelectedRows(false);
            // True only when exactly one row is selected and it is editable.
            var isSingleSelection = (selectedRows.Any() && selectedRows.Skip(1).IsEmpty() && selectedRows.All(r => r.IsAllowEdit()));
            // Several rows that are all editable give All, and exactly one editable row gives Add.
            // Any other case gives Cell: no rows selected, a single non-editable row, or several
            // rows that include a non-editable one.
            var operationType = selectedRows.Skip(1).Any() && selectedRows.All(r => r.IsAllowEdit()) ? EnabledOperationType.All : isSingleSelection ? EnabledOperationType.Add : EnabledOperationType.Cell;
            this.OnGridOperation(new GridOperationEventArgs(operationType));

            // The copy item is disabled only for a single editable row, so it stays enabled when
            // nothing, several rows, or a non-editable row is selected.
            this.ContextCellCopyToolStripMenuItem.Enabled = !isSingleSelection; // 最初の入力行以外が編集可能な場合のみ有効
            // Increment is further disabled if any selected cell is in a DropDownList or
            // DropDownValidate column. For example, selecting cells that span EquipmentName and
            // FloorNo (a DropDownList column in the designer) disables it.
            this.ContextCellIncrementToolStripMenuItem.Enabled = !isSingleSelection // 最初の入力行以外が編集可能な場合のみ有効
                && !this.Grid.GetSelectedCells()
                    .GroupBy(c => c.Column.Index)
                    .Select(g => this.Grid.GetColumn(g.Key))
                    .Any(c => c.Style == ColumnStyle.DropDownList || c.Style == ColumnStyle.DropDownValidate);
        }
        catch (Exception ex)
        {
            // The handler reports errors through ShowException instead of letting them escape the
            // grid event.
            this.ShowException(ex);
        }
    }

    /// <summary>
    /// セルを編集する前に実行するイベントを定義する。
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e">編集中のキーや値、編集キャンセルを制御する引数</param>
    private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
    {
        try
        {
            var key = e.Cell.Column.Key;
            var dioEquipmentGridView = this.SourceItems[e.Cell.Row.Index];

            //枠名
            if (key.IsKeyword("EquipmentName") && !string.IsNullOrEmpty(e.NewValue?.ToString()))
            {
                //半角スペースで文字列入力はキャンセルする
                if (string.IsNullOrWhiteSpace(e.NewValue?.ToString()))
                {
                    // Applies only to EquipmentName. A non-empty value made only of whitespace,
                    // such as "   ", shows the warning and cancels the update, so the old value is
                    // kept. An empty value skips the check entirely and is accepted.
                    this.ShowMessage(MessageID.W0238, MessageBoxIcon.Warning, e.Cell.Column.Header.Caption);
                    e.Cancel = true;
                }
            }
        }
        catch (Exception ex)
        {
            this.ShowException(ex);
        }
    }

    /// <summary>
    /// セルを編集した後に実行するイベントを定義する。
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
    {
        // 操作応答 カラムキー
        var key = e.Cell.Column.Key;

        // 操作応答は何度も警告メッセージを表示しない
        if (key.IsKeyword(nameof(DigitalIOEquipmentSetting.AllowOperationAnswerBack))
            && this.CanFirstTimeMessageAnswerBack && e.Cell.GetValue<Permissions>().IsAllow()) // 更新されたセルの値が権限ありの場合のみ
        {
            // モニタ情報を送信することで表示を切り替えることができるようになるメッセージを表示
            this.ShowMessage(MessageID.W2023, MessageBoxIcon.Information);

            // From here on, no further warning appears in this instance, because nothing in this
            // class sets the flag back to true. The message is shown only when the new value
            // converts to an allowing Permissions value.
            this.CanFirstTimeMessageAnswerBack = false;
        }
        // Raised after every cell update, whether or not the message above was shown.
        this.OnEdited(new EventArgs());
    }

    /// <summary>
    /// セルの編集を開始する前に実行するイベントを定義する。
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Grid_BeforeEnterEditMode(object sender, CancelEventArgs e)
    {
        try
        {
            // The menu is detached while a cell editor is active. Grid_AfterExitEditMode
            // reattaches it, so these two handlers must stay paired.
            this.Grid.ContextMenuStrip = default; // 右クリックメニューを無効
        }
        catch (Exception ex)
        {
            this.ShowException(ex);
        }
    }

    /// <summary>
    /// セルの編集を終了した後に実行するイベントを定義する。
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    private void Grid_AfterExitEditMode(object sender, EventArgs e)
    {
        try
        {
            // Reattaches the menu that Grid_BeforeEnterEditMode removed, before the style check
            // can return early.
            this.Grid.ContextMenuStrip = this.DioEquipmentContextMenuStrip; // 右クリックメニューを有効
            // Only text cells with Edit style, such as EquipmentName with MaxLength 100, get their
            // length corrected. A null ActiveCell also returns here, because null does not equal
            // Edit.
            if (this.Grid.ActiveCell?.StyleResolved != ColumnStyle.Edit) return; // 文字列の場合のみ処理する

            this.Grid.CorrectTextLength(); // テキスト桁数補正
        }
        catch (Exception ex)
        {
            this.ShowException(ex);
        }
    }

    #endregion

    #region メソッド

    /// <summary>グリッドを初期化する。</summary>
    /// <param name="message">ユーザインターフェースの共有メッセージを保持するメッセージ管理クラス</param>
    /// <param name="parameter">パラメータを保持するクラス</param>
    /// <param name="settings">データベースから取得した各機能名の設定値が格納されたクラス</param>
    public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
    {
        // The base call must come first: the steps after it read Settings (hidden columns) and
        // call GetMessage (captions).
        base.Initialize(message, parameter, settings);
        // The order matters only in that each step depends on base state; none of them depends on
        // another.
        this.InitializeDropDownList(); // ドロップダウンリストの初期化
        this.InitializeHiddenColumns();
        this.InitializeCapction(); // 列キャプションの初期化
        this.AddNoHeaderLabel(); // No
        this.Grid.ContextMenuStrip = this.DioEquipmentContextMenuStrip; // 右クリックメニューを適用
    }

    /// <summary>モニタ情報設定値でグリッドの値を更新する。</summary>
    public override void SetValue()
        => this.TryBeginUpdate(() =>
        {
            // ドロップダウンリストを更新する
            this.UpdateChannelList();

            // 分類名表示ドロップダウンリストを更新する
            this.UpdateZoneNameDropDownItems();
            // グリッドのデータソースを更新する
            this.UpdateDataSource();

            // モニタ情報設定値でメニュー操作を更新する
            this.OnGridOperation(new GridOperationEventArgs(EnabledOperationType.GridSelectionCell));

            // マルチコピーは設定しない
            this.ContextCellIncrementToolStripMenuItem.Enabled = false;
        });

    /// <summary>行を追加する。</summary>
    public override void Add()
    {
        // 枠数最大値を超えている場合
        this.ValidateMaxEquipment();

        // イベントは抑止しない(行追加によるメニュー操作の有効化を行うため)
        this.TryBeginUpdate(() =>
        {
            // Add has already run ValidateMaxEquipment. If the maximum is N and the list already
            // holds N items, Add throws before reaching this line.
            var newItem = new DigitalIOEquipmentSetting();

            // 改良版（NewModelSettingFile_STD_VER2.00以上）のモデル設定ファイル出力
            if (SystemDefault.AllowNewSettingFileFormat)
            {
                // モジュールアドレスを初期化
                newItem.SetInitializeModuleAddress();
            }

            // The item is added to the settings list, not to the grid. The grid shows it only
            // after UpdateDataSource rebinds, and SetActiveSettingRow then finds its row by
            // comparing the item with SourceItems at each row index.
            this.Settings.DigitalIOEquipmentSettings.Add(newItem);

            // グリッドのデータソースを更新する
            this.UpdateDataSource();
            // 追加した行をアクティブにする
            this.SetActiveSettingRow(newItem);
        });
    }

    /// <summary>選択している行を指定した回数コピーする。</summary>
    /// <param name="count">貼り付ける回数</param>
    public override void Copy(int count = 1)
    {
        // 選択行がない場合、何もしない
        if (!this.HasSelectedRow) return;
        // ValidateCopy checks the limit as if each selected row were copied once and also checks
        // each name's increment. The next line checks the full total.
        this.ValidateCopy(); // コピー前のバリデートチェック
        // Needs existing count + selected rows × count ≤ maximum. For example, 10 items with 2
        // rows selected and count 3 require a maximum of at least 16.
        if (this.MaxDigitalIOEquipment < this.Settings.DigitalIOEquipmentSettings.Count + (this.Grid.GetSelectedRows(false).Count() * count))
            throw new ApplicationException(this.GetMessage(MessageID.W2006, this.MaxDigitalIOEquipment));

        // イベントは抑止しない(行追加によるメニュー操作の有効化を行うため)
        this.TryBeginUpdate(() =>
        {
            // Each selected row's item is cloned count times, and the copies are appended to the
            // end of the list rather than inserted after their source row.
            this.Grid.GetSelectedRows(true).Iterate(r =>
            {
                // コピー対象の設定項目
                var item = this.SourceItems[r.Index];

                // コピー対象の設定項目をコピーしてプロパティに追加するメソッドを呼び出す
                this.Copy(item, count);
            });

            // グリッドのデータソースを更新する
            this.UpdateDataSource();

            // グリッドの先頭行にアクティブセルを移動する
            this.SetActiveSettingRow();
        });
    }

    /// <summary>選択している行を指定した回数コピーする。</summary>
    /// <param name="count">貼り付ける回数</param>
    public override void MultiCopy(int count)
    {
        // 選択行がない場合、何もしない
        if (!this.HasSelectedRow) return;

        // イベントは抑止しない(行追加によるメニュー操作の有効化を行うため)
        this.TryBeginUpdate(() =>
        {
            // コピー対象の設定項目
            var item = this.SourceItems[this.Grid.ActiveRow.Index];

            // 枠名の最終文字が数字の場合、増加されていることを確認しインクリメントを行う
            var name = item.EquipmentName;
            // MultiCopy copies only the active row and does not check the maximum count itself.
            // ValidateBeforeMultiCopy exists for callers that need that check.
            var isOverIncrementStringLength = false;
            if (name.IsNotEmpty() && name.IsNumericLastChar())
            {
                // This simulates the increments to find how many copies the name length allows. If
                // the check fails at i = 3 with count 5, count becomes 2 and exactly two copies
                // are made.
                for (var i = 1; i <= count; i++)
                {
                    // インクリメント可能か
                    if (this.IsOverIncrementStringLength(nameof(DigitalIOEquipmentSetting.EquipmentName), name))
                    {
                        // 警告メッセージ用のフラグをオン
                        isOverIncrementStringLength = true;

                        // 貼付け可能回数を更新
                        count = i - 1;
                        break;
                    }
                    // The name only advances the simulation here; the private Copy increments the
                    // names of the actual copies itself.
                    name = name.IncrementString();
                }
            }

            // A count cut to 0 adds nothing, because Enumerable.Range(0, 0) is empty.
            this.Copy(item, count); // コピー対象の設定項目をコピーしてプロパティに追加するメソッドを呼び出す

            // グリッドのデータソースを更新する
            this.UpdateDataSource();

            // グリッドの先頭行にアクティブセルを移動する
            this.SetActiveSettingRow();

            // Thrown only after the shortened set of copies has been added and the grid rebound,
            // so those copies remain in the list.
            if (isOverIncrementStringLength) throw new ApplicationException(this.GetMessage(MessageID.W0231));
        });
    }

    /// <summary>選択行を削除する。</summary>
    public override void Remove()
    {
        // 選択行がない場合、何もしない
        if (!this.HasSelectedRow) return;

        // 削除操作前に確認メッセージを出力する
        if (this.ShowConfirmMessage(MessageID.I2007, MessageBoxIcon.Question) != DialogResult.OK) return;

        // イベントは抑止しない(行削除によるメニュー操作の無効化を行うため)
        this.TryBeginUpdate(() =>
        {
            // 現在選択されている行を取得する(削除実行後は取得できなくなるため事前に取得する)
            var removes = this.Grid.GetSelectedRows(false)
                .Select(r => new { Index = r.Index, Data = this.SourceItems[r.Index] }).ToArray();

            // 保持している値から、選択行を削除する
            removes.Iterate(x => this.Settings.DigitalIOEquipmentSettings.Remove(x.Data));

            // グリッドのデータソースを更新する
            this.UpdateDataSource();

            // 削除した行が戻った際に、次にフォーカスされる行を選択する
            this.Grid.GetDataRows(false)
                .Where(r => removes.Any(x => x.Index == r.Index))
                .Iterate(r =>
                {
                    // Rows whose new index equals the index of a deleted row are selected, and the
                    // last one becomes active. For example, deleting rows 2 and 3 of 6 selects the
                    // rows that moved into positions 2 and 3. Deleting the final rows selects
                    // nothing.
                    r.Selected = true;
                    this.Grid.ActiveRow = r;
                });
        });
    }

    /// <summary>モニタ情報設定値でドロップダウンリストを更新する。</summary>
    public void UpdateChannelList()
        => this.TryBeginUpdate(() =>
        {
            // Each of the eleven channel columns gets the channel list for its own IO function. A
            // new channel column needs its own line here, or its drop-down stays unfilled.
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.DeviceOperationMonitoringChannel), IOFunctions.DeviceOperationMonitoring, true);
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.DeviceAlarmMonitoringChannel), IOFunctions.DeviceAlarmMonitoring, true);

            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.DeviceOperationOutputChannel), IOFunctions.DeviceOperationOutput, true);
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.DeviceProhibitedHandOutputChannel), IOFunctions.DeviceProhibitedHandOutput, true);

            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.DoorLockChannel), IOFunctions.DoorLock, true);
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.FireAlarmChannel), IOFunctions.FireAlarm, true);
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.PowerMeterChannel), IOFunctions.PowerMeter, true);

            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.InputStopChannel), IOFunctions.Stoppage, true);
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.InputOperationChannel), IOFunctions.Operation, true);
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.OutputAlarmChannel), IOFunctions.UnitAlarmOutput, true);
            this.UpdateChannelDropDownItems(nameof(DigitalIOEquipmentSetting.OutputOperationChannel), IOFunctions.OperationOutput, true);
        });


    /// <summary>モニタ情報設定値でドロップダウンリストを更新する。</summary>
    public void UpdateZoneNameList() => this.TryBeginUpdate(() => this.UpdateZoneNameDropDownItems());

    /// <summary>分類名表示を変更する時、すでに設定されたデータを更新する。</summary>
    /// <param name="type">変更する分類名</param>
    /// <param name="changeNos">前と後の分類名表示の番号のディクショナリー</param>
    public void UpdateZoneNameValue(ZoneNameItems type, Dictionary<int, int> changeNos)
        => this.TryBeginUpdate(() =>
        {
            // 分類名表示に表示されない場合、処理しない
            if (type.IsMonthlyReport()) return;

            // 変更が必要な項目の値を変更する
            this.SourceItems.Where(s => changeNos.ContainsKey(s.GetZoneNameNo(type)))
                .Iterate(s => s.SetZoneNameNo(type, changeNos[s.GetZoneNameNo(type)]));

            // Zone-name drop-downs are refreshed before rebinding so the new numbers appear with
            // matching names. For example, with changeNos {3→1}, each item whose number for this
            // type is 3 becomes 1. Each item is read once, so a swap such as {1→2, 2→1} also
            // works.
            this.UpdateZoneNameList();
            this.UpdateDataSource();
        });

    /// <summary>分類名表ヘッダー名を更新する。</summary>
    public void UpdateZoneNameColumnHeaders()
        => this.TryBeginUpdate(() =>
        {
            // Assumes LevelSetting holds at least three levels; with fewer, the indexing throws.
            // Level 0 captions FloorNo, level 1 captions TenantNo, and level 2 captions AreaNo.
            var floor = this.Settings.LevelSetting.Levels[0].Name; // フロア
            var area = this.Settings.LevelSetting.Levels[1].Name; // ゾーン
            var subArea = this.Settings.LevelSetting.Levels[2].Name; // サブゾーン

            this.Grid.GetColumn(nameof(DigitalIOEquipmentSetting.FloorNo)).Header.Caption = this.GetMessage(MessageID.W0289, floor);
            this.Grid.GetColumn(nameof(DigitalIOEquipmentSetting.TenantNo)).Header.Caption = this.GetMessage(MessageID.W0289, area);
            this.Grid.GetColumn(nameof(DigitalIOEquipmentSetting.AreaNo)).Header.Caption = this.GetMessage(MessageID.W0289, subArea);
        });


    /// <summary>マルチコピー前のバリデート検証を実行する。</summary>
    /// <exception cref="ApplicationException"></exception>
    public void ValidateBeforeMultiCopy() => this.ValidateCopy(); // コピー前のバリデートチェック

    #endregion

    #region プライベート メソッド

    /// <summary>ドロップダウンリストを初期化する。</summary>
    private void InitializeDropDownList()
    {
        // Grid_AfterCellUpdate later reads this column's cells as Permissions, so its value list
        // must be built from that type.
        this.Grid.SetAllValueListHeight(); // ドロップダウンリストの高さを変更する
        this.Grid.SetValueListType<Permissions>(nameof(DigitalIOEquipmentSetting.AllowOperationAnswerBack)); // 操作応答
    }

    /// <summary>非表示にするカラムを初期化する</summary>
    private void InitializeHiddenColumns()
    {
        // 電源国がカナダ・アメリカの場合、火報を非表示にする
        if (this.Settings.CountryType.IsNorthAmerica())
        {
            // Hiding a column changes only the display; the channel value stays in each setting
            // item.
            this.Grid.GetColumn(nameof(DigitalIOEquipmentSetting.FireAlarmChannel)).Hidden = true;
        }

        // 128型でない場合、もしくは新本社はVer1.0は、操作応答は表示しない
        if (!this.Settings.Is128TouchScreen() || !SystemDefault.IsNewerUpdate(1))
        {
            // The column is shown only when both conditions hold: a 128 touch screen, and
            // IsNewerUpdate(1) returning true.
            this.Grid.GetColumn(nameof(DigitalIOEquipmentSetting.AllowOperationAnswerBack)).Hidden = true;
        }
    }

    /// <summary>カラムキャプションを初期化する。</summary>
    private void InitializeCapction()
    {
        // These message-manager texts replace the designer's English menu texts, so this step
        // needs the message manager set up by base.Initialize.
        this.ContextCellCopyToolStripMenuItem.Text = this.GetMessage(MessageID.I2014);
        this.ContextCellIncrementToolStripMenuItem.Text = this.GetMessage(MessageID.I2015);
    }

    /// <summary>グリッドのデータソースを更新する。</summary>
    private void UpdateDataSource() => this.TryBeginUpdate(() => this.Grid.SetDataSource(this.Settings.DigitalIOEquipmentSettings));

    /// <summary>
    /// アクティブセルを設定する。
    /// </summary>
    /// <param name="item">アクティブセルにする設定項目</param>
    /// <param name="columnKey">アクティブセルにするカラムキー</param>
    /// <remarks>設定項目の指定がない場合、最終行を選択する。</remarks>
    private void SetActiveSettingRow(DigitalIOEquipmentSetting? item = default, string columnKey = "")
    {
        // With no item, the last data row is chosen. Copy and MultiCopy rely on this after
        // appending, so the active row lands on the last copy added.
        var row = item is not null
            ? this.Grid.GetDataRows(false).FirstOrDefault(r => item == this.SourceItems[r.Index])
            : this.Grid.GetDataRows(false).LastOrDefault();
        // With an empty list, or an item that is not found in the grid, the current active cell is
        // left unchanged.
        if (row == null) return;

        if (columnKey.IsNotEmpty())
        {
            // None of the callers in this class pass a column key, so they always take the
            // first-visible-column branch below.
            this.Grid.ActiveCell = row.Cells[columnKey];
        }
        else
        {
            // 1列目が非表示の場合を想定し編集可能なカラム一覧から最初のカラムを選択する
            this.Grid.ActiveCell = row.Cells.OfType<UltraGridCell>().FirstOrDefault(c => !c.Column.HiddenResolved);
        }

        // FirstOrDefault may return null when every column is hidden, so the selection step is
        // skipped in that case.
        if (this.Grid.ActiveCell != null) this.Grid.ActiveCell.Selected = true;
    }

    /// <summary>枠数の上限をチェックする。</summary>
    private void ValidateMaxEquipment()
    {
        // 枠数最大値
        if (this.MaxDigitalIOEquipment <= this.Settings.DigitalIOEquipmentSettings.Count)
        {
            // 枠数最大値を超えている場合
            throw new ApplicationException(this.GetMessage(MessageID.W2006, this.MaxDigitalIOEquipment));
        }
    }

    /// <summary>コピー前にバリデート検証を実行する</summary>
    private void ValidateCopy()
    {
        // 枠数最大値
        this.Grid.GetSelectedRows(false).Iterate((r, i) =>
        {
            // Each row index i counts one more copy. With a maximum of 20 and 19 existing items,
            // two selected rows pass at i = 0 (20 ≤ 20) and throw at i = 1 (21 > 20).
            if (this.MaxDigitalIOEquipment < (this.Settings.DigitalIOEquipmentSettings.Count + i + 1))
                throw new ApplicationException(this.GetMessage(MessageID.W2006, this.MaxDigitalIOEquipment));

            // コピー対象の設定項目
            var item = this.SourceItems[r.Index];

            // 枠名の最終文字が数字の場合、増加されていることを確認し最大値以下までインクリメントを行う
            if (this.IsOverIncrementStringLength(nameof(DigitalIOEquipmentSetting.EquipmentName), item.EquipmentName, true))
                throw new ApplicationException(this.GetMessage(MessageID.W0231));
        });
    }

    /// <summary>選択している行を指定した回数コピーする。</summary>
    /// <param name="baseItem">コピー対象の機器設定項目</param>
    /// <param name="count">貼り付ける回数</param>
    /// <remarks>選択している行の最終列に貼り付ける。</remarks>
    private void Copy(DigitalIOEquipmentSetting baseItem, int count = 1)
    {
        // 退避（貼り付ける設定項目）
        var next = baseItem;
        // Each copy is cloned from the previous copy rather than from baseItem, so the names
        // advance step by step along the chain. EquipmentNumber is reset to 0 on every copy, and a
        // count of 0 adds nothing.
        Enumerable.Range(0, count).Iterate(_ =>
        {
            // 別インスタンスへ値をコピー
            var item = next.Clone();

            // 枠番号をコピーを行った場合は採番しなおすため、0を表示する
            item.EquipmentNumber = 0;

            // 枠名の最終文字が数字の場合、インクリメントを行う
            if (item.EquipmentName.IsNotEmpty() && item.EquipmentName.IsNumericLastChar())
                item.EquipmentName = item.EquipmentName.IncrementString();

            // 値を貼り付ける
            this.Settings.DigitalIOEquipmentSettings.Add(item);

            // 退避（貼り付けた設定項目）
            next = item;
        });
    }

    #endregion
}
