/*
 * Shows the outdoor unit settings of the target server in an Infragistics grid and turns grid
 * actions into changes on Settings.OutdoorSettings. Rows are OutdoorViewModel objects built by
 * UpdateDataSource, one per setting or one per combined model name, and after each rebuild ModelID
 * is renumbered and only IsParent rows stay enabled. Add, Insert, Copy, MultiCopy, Remove and
 * Ctrl+V pasting of a model name first check unit and per-interface limits, then edit the settings
 * list and rebuild the grid. Cell events check input before it is committed, and after Address or
 * LineAddress changes they update the control mode and raise ControlIndoorCategoryChanged.
 * Initialize passes message, parameter and settings to the base class before setting up lists,
 * captions and limits, and SetValue then fills the dropdowns and the data.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// 室外機グリッドビュー
    /// </summary>
    public partial class OutdoorGridView : AbstractGridView
    {
        /// <summary>
        /// 室外機のアドレス、系統アドレスの変更で部屋制御が更新された場合に発生
        /// </summary>
        public event EventHandler ControlIndoorCategoryChanged;

        /// <summary>
        /// 部屋制御の更新を通知
        /// </summary>
        private void OnControlIndoorCategoryChanged()
        {
            // The null-conditional call means nothing happens when no handler is attached; each
            // raise gets a new EventArgs.
            this.ControlIndoorCategoryChanged?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// 貼り付けた型式名ごとの室外機設定キャッシュ
        /// </summary>
        private Dictionary<string, OutdoorSetting> OutdoorCache = new Dictionary<string, OutdoorSetting>();

        /// <summary>
        /// 選択行のインターフェースに接続中の室外機数
        /// </summary>
        public int LinkNowConnectsFromActiveRow
        {
            // Needs an active row, because ActiveRow.Index is read without a null check.
            get
            {
                var model = this.SourceItems[this.Grid.ActiveRow.Index];
                // A null Address counts as interface 0 through GetValueOrDefault, so the result is
                // the number of outdoor settings on that interface of the main server.
                return this.Settings.OutdoorSettings.GetOutdoorListToInterface(this.MainServerNo, model.Address.GetValueOrDefault()).Count;
            }
        }

        /// <summary>
        /// 選択行のインターフェースの接続数(残りの設定可能数を考慮)
        /// </summary>
        public int LinkRemainConnectsFromActiveRow
        {
            get
            {
                // remain is how many more units the interface could still take, reduced by the
                // slots still free overall. Example: line max 8, 3 connected, unit max 64 with 60
                // used gives 8-3-4 = 1, so 7 is returned.
                var remain = this.OutdoorMaxSameLine - this.LinkNowConnectsFromActiveRow - (this.MaxParentUnit - this.Settings.OutdoorSettings.Count);
                // A negative remain is clamped to 0, so the property never returns more than
                // OutdoorMaxSameLine.
                remain = remain < 0 ? 0 : remain;
                return this.OutdoorMaxSameLine - remain;
            }
        }

        /// <summary>
        /// グリッドのデータソース
        /// </summary>
        private OutdoorViewModel[] SourceItems => this.Grid.DataSource as OutdoorViewModel[] ?? new OutdoorViewModel[0];

        /// <summary>
        /// 同一インターフェースの最大接続数
        /// </summary>
        private int OutdoorMaxSameLine => ConstUtility.GetOutdoorMaxSameLine(this.Settings);

        /// <summary>
        /// 室外機の最大設定数
        /// </summary>
        private int MaxParentUnit => ConstUtility.GetOutdoorMaxParentUnit(this.Settings);

        /// <summary>
        /// 対象サーバー番号
        /// </summary>
        private int MainServerNo => this.Settings.TargetServer().No;

        /// <summary>
        /// 新規行用設定
        /// </summary>
        /// <param name="outdoor"></param>
        /// <param name="columnKey"></param>
        private void SetActiveSettingRow(OutdoorSetting outdoor = null, string columnKey = "")
        {
            // With no setting given, the last data row is used, where Add appends. With a setting,
            // the first row whose parent is that setting is used, which for a combined model is
            // the first row of its group.
            var row = outdoor is null ? this.Grid.GetDataRows(false).LastOrDefault() : this.Grid.GetDataRows(false).FirstOrDefault(r => outdoor == this.SourceItems[r.Index].GetParent());
            if (row is null) return;
            if (columnKey.IsNotEmpty())
            {
                this.Grid.ActiveCell = row.Cells[columnKey];
            }
            else
            {
                // Without a column key, the first cell whose column is not hidden becomes active.
                this.Grid.ActiveCell = row.Cells.OfType<UltraGridCell>().FirstOrDefault(c => !c.Column.HiddenResolved);
            }

            // ActiveCell can still be null here when the row has no visible cell, so it is only
            // selected when one was found.
            if (!(this.Grid.ActiveCell is null))
            {
                this.Grid.ActiveCell.Selected = true;
            }
        }

        /// <summary>
        /// インターフェース番号の更新
        /// インターフェースが存在しない場合は[0]を入力する
        /// </summary>
        /// <param name="item"></param>
        private void UpdateInterfaceCurrent(OutdoorSetting item)
        {
            // The Address column's ValueList holds the interface choices that
            // UpdateInterfaceDropDownItems filled; the cast gives null when no ValueList is set.
            var interfaceLists = this.Grid.GetColumn("Address").ValueList as Infragistics.Win.ValueList;

            // With more than one TCS net, the current InterfaceNo is kept only if the dropdown
            // lists it, otherwise it becomes 0.
            if (this.Settings.TargetServer().TcsNetCount > 1)
            {
                item.InterfaceNo = interfaceLists?.ValueListItems.OfType<Infragistics.Win.ValueListItem>().Any(v => (int)v.DataValue == item.InterfaceNo) == true
                    ? item.InterfaceNo
                    : 0;
            }
            else
            {
                // With one TCS net or fewer, the interface is always replaced by the value of the
                // first dropdown entry.
                item.InterfaceNo = (interfaceLists?.ValueListItems.OfType<Infragistics.Win.ValueListItem>().FirstOrDefault()).GetOrDefault(x => (int)x.DataValue);
            }

        }

        /// <summary>
        /// モデルIDを更新する
        /// </summary>
        private void UpdateRowEnabledAndModelID()
        {
            // Runs after every data source change so numbering and enabled state follow the new
            // row order.
            this.Grid.GetDataRows(false).Iterate(r =>
           {
               var row = this.SourceItems[r.Index];
               // ModelID is 1-based and follows display order, so visible rows 0, 1 and 2 get 1, 2
               // and 3.
               row.ModelID = r.VisibleIndex + 1;
               // Rows whose view model is not a parent are disabled, which stops editing of the
               // extra rows of a combined model.
               r.SetEnabled(row.IsParent);
           });
        }

        /// <summary>
        /// 室外機行の新規登録可能かチェック
        /// </summary>
        private void ValidateMaxParentUnit()
        {
            // Blocks adding once the count has reached the limit: with a maximum of 64, the 65th
            // setting is refused.
            if (this.MaxParentUnit <= this.Settings.OutdoorSettings.Count)
                throw new ApplicationException(this.GetMessage(MessageID.W_OutdoorOutOfMaxSetting, this.MaxParentUnit));
        }

        /// <summary>
        /// コピー可能かを検証
        /// 最大室外機数を超えているか
        /// 同一インターフェースの最大接続数を超えているかを検証
        /// </summary>
        /// <param name="canValidCautionCount"></param>
        private void ValidateCopy(bool canValidCautionCount = true)
        {
            // Maps each interface number (null Address as 0) to how many of the selected rows
            // would be copied onto it.
            var copyOutdoorCache = new Dictionary<int, int>();
            this.Grid.GetSelectedRows(false).Where(r => r.IsAllowEdit()).Iterate((r, i) =>
            {
                // i is the zero-based position among editable selected rows. Example: maximum 10,
                // 8 settings, 3 rows: at i = 2, 8+2+1 = 11 exceeds 10 and the copy is refused.
                if (this.MaxParentUnit < this.Settings.OutdoorSettings.Count + i + 1) throw new ApplicationException(this.GetMessage(MessageID.W_OutdoorOutOfMaxSetting, this.MaxParentUnit));

                var model = this.SourceItems[r.Index];
                // Rejects the copy when incrementing this row's UnitName would go past the
                // column's length limit.
                if (this.IsOverIncrementStringLength("UnitName", model.UnitName, true)) throw new ApplicationException(this.GetMessage(MessageID.NumberingError));

                // TryGetValue leaves exist at 0 for a new interface, so the first row stores 1 and
                // each later row on it adds 1.
                copyOutdoorCache.TryGetValue(model.Address.GetValueOrDefault(), out var exist);
                copyOutdoorCache.AddOrUpdate(model.Address.GetValueOrDefault(), exist + 1);
            });

            copyOutdoorCache.Keys.Iterate(key =>
            {
                // Hard limit: existing units plus copies on an interface may not exceed
                // OutdoorMaxSameLine.
                var nowCount = this.Settings.OutdoorSettings.GetOutdoorListToInterface(MainServerNo, key).Count;
                if (nowCount + copyOutdoorCache[key] > OutdoorMaxSameLine) throw new ApplicationException(this.GetMessage(MessageID.W_OutDoorConnectedRange, this.GetMessage(Settings.InterfaceNoMessageID()), OutdoorMaxSameLine));

                var cautionCount = this.GetOutdoorCautionCount(key);
                // Soft limit: past the caution count the user must confirm, and a refusal throws
                // OperationCanceledException. Passing false skips this dialog.
                if (canValidCautionCount && nowCount + copyOutdoorCache[key] > cautionCount)
                {
                    if (this.ShowConfirmMessage(MessageID.Q_OutdoorConfirmable, this.GetPrefixMessageOutdoorCaution(key), MessageBoxIcon.Question, this.GetMessage(Settings.InterfaceNoMessageID()), cautionCount, cautionCount + 1) != DialogResult.OK)
                        throw new OperationCanceledException();
                }
            });
        }

        /// <summary>
        /// コピー実行
        /// </summary>
        /// <param name="baseItem"></param>
        /// <param name="count"></param>
        private void Copy(OutdoorViewModel baseItem, int count = 1)
        {
            // Each new copy is taken from the previous copy rather than from baseItem, so whatever
            // GetCopyBase changes builds up over the count.
            var next = baseItem;
            Enumerable.Range(0, count).Iterate(_ =>
           {
               var node = next.GetCopyBase();
               // Only the settings list is changed here; the callers rebuild the grid afterwards
               // with UpdateDataSource.
               this.Settings.OutdoorSettings.Add(node.GetParent());
               next = node;
           });
        }

        private int GetOutdoorCautionCount(int interfaceNo)
        {
            // The caution count depends on the interface number and on IsSecretMode, so the same
            // interface can give different thresholds.
            return ConstUtility.GetOutdoorDefaultMaxSameLine(this.Settings, interfaceNo, this.IsSecretMode);
        }

        public OutdoorGridView()
        {
            this.InitializeComponent();
            // Grid returns the designer's OutdoorGrid; the guard avoids attaching handlers when it
            // is missing.
            if (this.Grid is null) return;

            this.Grid.ClickCell += this.Grid_ClickCell;
            this.Grid.BeforeCellUpdate += this.Grid_BeforeCellUpdate;
            this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;
            this.Grid.AfterSelectChange += this.Grid_AfterSelectChange;
            this.Grid.BeforeExitEditMode += this.Grid_BeforeExitEditMode;
            this.Grid.AfterExitEditMode += this.Grid_AfterExitEditMode;
            this.Grid.KeyDown += this.Grid_KeyDown;
            // Leaving the grid ends edit mode, so a half-typed value goes through the before/after
            // update handlers.
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);
        }

        /// <summary>
        /// セルクリック時のイベント
        /// 型式セルがクリックされた場合は親機の行を通知
        /// </summary>
        private void Grid_ClickCell(object sender, ClickCellEventArgs e)
        {
            try
            {
                // Only clicks on the CombinatedModel column go on; all other cells are ignored
                // here.
                if (!e.Cell.Column.Key.IsKeyword("CombinatedModel")) return;

                // An OperationCanceledException from this call or later ends the click silently
                // through the empty catch below.
                this.ValidateEditMode();
                var row = this.SourceItems[e.Cell.Row.Index];
                // Non-parent rows of a combined model do not open the parent's details.
                if (!row.IsParent) return;

                // Clears any row or cell selection so only the clicked model cell stays selected
                // before the parent setting is passed on through OnCellClick.
                this.Grid.Selected.Rows.Clear();
                this.Grid.Selected.Cells.Clear();
                e.Cell.Selected = true;
                this.OnCellClick(new SelectRowDataEventArgs(row.GetParent()));
            }
            catch (OperationCanceledException) { }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// 行環境設定の操作許可モードを更新
        /// </summary>
        private void Grid_AfterSelectChange(object sender, AfterSelectChangeEventArgs e)
        {
            try
            {
                var selectRows = this.Grid.GetSelectedRows(false);
                // singleEditable is true only when exactly one row is selected and it allows
                // editing.
                var singleEditable = selectRows.Any() && selectRows.Skip(1).IsEmpty() && selectRows.All(r => r.IsAllowEdit());
                // Several selected rows, all editable, give GridSelection; a single editable row
                // gives GridSelectionSingle; no rows, or any non-editable row, gives
                // GridSelectionCell.
                var operation = selectRows.Skip(1).Any() && selectRows.All(r => r.IsAllowEdit()) ? EnabledOperationType.GridSelection : (singleEditable ? EnabledOperationType.GridSelectionSingle : EnabledOperationType.GridSelectionCell);
                this.OnGridOperation(new GridOperationEventArgs(operation));
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// セル更新前の入力検証
        /// </summary>
        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                var key = e.Cell.Column.Key;
                var model = this.SourceItems[e.Cell.Row.Index];

                //アドレス(インターフェース)
                if (key.IsKeyword("Address"))
                {
                    // While IsRunning is set, interface changes are accepted without the capacity
                    // checks below.
                    if (this.IsRunning) return;
                    // Values that are not an int, such as null, skip the checks.
                    if (!(e.NewValue is int newInterface)) return;

                    // nowCount counts the settings already on the target interface, so at the
                    // maximum the change is refused with a warning.
                    var nowCount = this.Settings.OutdoorSettings.GetOutdoorListToInterface(MainServerNo, newInterface).Count;
                    var cautionCount = this.GetOutdoorCautionCount(newInterface);
                    if (nowCount >= OutdoorMaxSameLine)
                    {
                        this.ShowMessage(MessageID.W_OutDoorConnectedRange, this.GetPrefixMessageOutdoorCaution(newInterface), MessageBoxIcon.Warning, this.GetMessage(Settings.InterfaceNoMessageID()), OutdoorMaxSameLine);
                        e.Cancel = true;
                        return;
                    }

                    // At or above the caution count the user must confirm; declining cancels the
                    // cell update.
                    if (nowCount >= cautionCount && this.ShowConfirmMessage(MessageID.Q_OutdoorConfirmable, this.GetPrefixMessageOutdoorCaution(newInterface), MessageBoxIcon.Question, this.GetMessage(Settings.InterfaceNoMessageID()), cautionCount, cautionCount + 1) != DialogResult.OK)
                    {
                        e.Cancel = true;
                        return;
                    }

                }
                //室外機(名称)
                else if (key.IsKeyword("UnitName"))
                {
                    // Empty or null names are allowed, but a name of only whitespace is refused.
                    if (string.IsNullOrEmpty(e.NewValue?.ToString())) return;

                    if (string.IsNullOrWhiteSpace(e.NewValue?.ToString()))
                    {
                        this.ShowMessage(MessageID.W_UnitNameError, MessageBoxIcon.Warning, e.Cell.Column.Header.Caption);
                        e.Cancel = true;
                    }
                }
                //室外機(ローカル番号)
                else if (key.IsKeyword("LocalSerialNo"))
                {
                    // Convert.ToInt32 turns null into 0 and throws on non-numeric text, which the
                    // catch below shows as an error.
                    var num = Convert.ToInt32(e.NewValue);
                    // Numbers reserved as custom outdoor numbers are refused and the cell keeps
                    // its old value.
                    if(ConstUtility.IsCustomOutdoorNo(this.Settings, num))
                    {
                        this.ShowMessage(MessageID.U_MultiRemoteNoNotAvailable, MessageBoxIcon.Warning, num);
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
        /// セル更新完了
        /// アドレス、系統アドレスが変更された場合は部屋制御を更新
        /// </summary>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                // BeginUpdate is always matched by EndUpdate in the finally block, even when the
                // control mode update throws.
                this.Grid.BeginUpdate();

                var key = e.Cell.Column.Key;
                var current = this.SourceItems[e.Cell.Row.Index];
                // Shared by both address columns: updates the control mode for the row's parent
                // setting, then tells listeners.
                void updateControlIndoor()
                {
                    this.Settings.ChangeControlMode(current.GetParent());
                    this.OnControlIndoorCategoryChanged();
                }

                // Only Address and LineAddress changes update the control mode; other columns only
                // raise OnEdited.
                if (key.IsKeyword("Address"))
                {
                    updateControlIndoor();
                }
                else if (key.IsKeyword("LineAddress"))
                {
                    updateControlIndoor();
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                this.Grid.EndUpdate();
                // OnEdited fires after every committed cell change, including ones where the
                // update above failed.
                this.OnEdited(new EventArgs());
            }
        }

        private void Grid_AfterExitEditMode(object sender , EventArgs e)
        {
            try
            {
                // Only plain Edit-style cells, UnitName in the designer layout, get their text
                // length corrected on leaving edit mode.
                if(this.Grid.ActiveCell ?.StyleResolved == ColumnStyle.Edit)
                {
                    this.Grid.CorrectTextLength();
                }
            }
            catch(Exception ex)
            {
                this.ShowException(ex);
            }
        }

        private void Grid_KeyDown(object sender , KeyEventArgs e)
        {
            try
            {
                // The selected cell is used rather than ActiveCell; with nothing selected the key
                // is ignored.
                UltraGridCell activeCell = this.Grid.Selected.Cells.OfType<UltraGridCell>().FirstOrDefault();
                if (activeCell is null) return;

                switch (e.KeyCode)
                {
                    case Keys.V:
                        // Only Ctrl+V on an enabled CombinatedModel cell is taken over; Handled
                        // stops the grid's own paste.
                        if (!e.Control) return;
                        if (!activeCell.Column.Key.IsKeyword("CombinatedModel") || activeCell.IsDisabled()) return;
                        e.Handled = true;
                        OutdoorSetting parent = this.SourceItems[activeCell.Row.Index].GetParent();

                        // The clipboard text is used as the model name and as the cache key.
                        OutdoorSetting newOutdoor = new OutdoorSetting { CombinatedModel = Clipboard.GetText() };
                        if(this.OutdoorCache.ContainsKey(newOutdoor.CombinatedModel))
                        {
                            // A cached name reuses the stored setting, so the equipment lookup
                            // runs once per pasted name.
                            newOutdoor = this.OutdoorCache[newOutdoor.CombinatedModel];
                        }
                        else
                        {
                            // Searches every outdoor equipment entry and takes the first capacity
                            // whose Name matches the pasted text.
                            OutdoorCapacity target = this.Parameter.EquipmentEntity.Outdoor.Select(m => m.Capacity.FirstOrDefault(c => c.Name.IsKeyword(newOutdoor.CombinatedModel))).FirstOrDefault(c => c != null);
                            // Unknown names and unit types outside ConnectableOutdoorUnit are
                            // dropped without a message and are not cached.
                            if (target == null || !SystemDefault.ConnectableOutdoorUnit.Contains(target.UnitType)) return;
                            newOutdoor.ModelName = target.Name;
                            newOutdoor.CapacityNo = target.No;
                            newOutdoor.UnitType = target.UnitType;
                            newOutdoor.TccLinkDecisionType = target.TccLinkDecisionType;
                            this.OutdoorCache.Add(newOutdoor.CombinatedModel, newOutdoor);
                        }

                        // Only a positive CapacityNo changes the row; UpdateOutdoorModel copies
                        // just the type fields from newOutdoor.
                        if (newOutdoor.CapacityNo > 0)
                        {
                            this.UpdateOutdoorModel(parent, newOutdoor);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        /// <summary>
        /// 保持するドロップダウンリストを初期化
        /// </summary>
        private void InitializeDropDownList()
        {
            // Sets the dropdown height for every value list of the grid.
            this.Grid.SetAllValueListHeight();
        }

        /// <summary>
        /// ヘッダーを初期化
        /// </summary>
        private void InitializeHeaderCapction()
        {
            // The Address header caption comes from SetInterfaceHeaderCaption instead of the
            // designer text.
            this.SetInterfaceHeaderCaption("Address");
            this.AddNoHeaderLabel();
        }

        /// <summary>
        /// 入力制限を初期化
        /// </summary>
        private void InitializeInputLimitValue()
        {
            this.SetInputMaxLength("UnitName");
            // The LineAddress maximum of 28 from the designer is replaced by the limit from the
            // settings.
            this.Grid.GetColumn("LineAddress").SetMaxValueInt(this.Settings.GetMaxLineAddress());
        }

        /// <summary>
        /// Ties the base class grid to the designer-created OutdoorGrid.
        /// </summary>
        public override BasicGrid Grid => this.OutdoorGrid;

        /// <summary>
        /// データを初期化
        /// </summary>
        public override void Initialize(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, Parameter parameter, Midarel.Entity.Settings settings)
        {
            // The base call runs first because the helpers below read Settings through the base
            // class.
            base.Initialize(message, parameter, settings);
            this.InitializeDropDownList();
            this.InitializeHeaderCapction();
            this.InitializeInputLimitValue();
        }

        /// <summary>
        /// 設定の更新
        /// </summary>
        public override void SetValue()
        {
            // Dropdowns are refilled before the data source is rebuilt, and the operation mode
            // goes back to single-cell selection at the end.
            this.TryBeginUpdate(() =>
           {
               this.UpdateInterfaceDropDownItems("Address");
               this.UpdateChannelDropDownItems("PowerMeterChannel", IOFunctions.PowerMeter, true);
               this.UpdateDataSource();
               this.SetHiddenColumns();
               this.OnGridOperation(new GridOperationEventArgs(EnabledOperationType.GridSelectionCell));
           });
        }

        /// <summary>
        /// 表示列を開閉
        /// </summary>
        public void SetHiddenColumns()
        {
            this.TryBeginUpdate(() =>
           {
               // These are the columns that may be shown; LocalSerialNo is added to the list
               // depending on IsSecretMode.
               var tempKeys = new[] { "Address", "LineAddress", "CombinatedModel", "ModelName", "UnitName", "ModelNo", "PowerMeterChannel" }.ConcatOrSelf(this.IsSecretMode, "LocalSerialNo");
               var exclude = new string[] { };
               // For BACnet, multi-remote or SDCI settings the power meter column is hidden, and
               // for BNIF the Address column as well.
               if (this.Settings.IsBACnet() || this.Settings.IsMultiRemote() || this.Settings.IsSDCI())
               {
                   exclude = new[] { "PowerMeterChannel" };
                   exclude = exclude.ConcatOrSelf(this.Settings.IsBNIF(), "Address").ToArray();
               }
               var keys = tempKeys.Where(k => !k.IsKeyword(exclude)).ToArray();

               // Every column not in keys is hidden, which keeps ParentID, ModelID and IsParent
               // hidden.
               this.Grid.GetColumns(false).Iterate(c => c.Hidden = !c.Key.IsKeyword(keys));
               if (this.IsSecretMode)
               {
                   // In secret mode the serial number maximum from the settings replaces the
                   // designer value of 512.
                   this.Grid.GetColumn("LocalSerialNo").SetMaxValueInt(this.Settings.GetOutdoorMaxSerialNo());
               }
           });
        }

        /// <summary>
        /// 行操作追加
        /// </summary>
        public override void Add()
        {
            // The limit is checked before the update block, so a full list throws without any
            // change.
            this.ValidateMaxParentUnit();

            this.TryBeginUpdate(() =>
            {
                var outdoor = this.GetNewSetting();
                // The interface is set from the dropdown before the setting is stored, so the new
                // row starts with a listed interface or 0.
                this.UpdateInterfaceCurrent(outdoor);

                this.Settings.OutdoorSettings.Add(outdoor);
                // The new view model is appended to the current rows instead of rebuilding them,
                // then the rows are renumbered.
                this.Grid.DataSource = this.SourceItems.Concat(new[] { new OutdoorViewModel(outdoor, this.Settings) }).ToArray();
                this.UpdateRowEnabledAndModelID();

                this.SetActiveSettingRow(outdoor);
            });
        }

        /// <summary>
        /// 行操作作成
        /// </summary>
        /// <param name="count"></param>
        public override void Copy(int count = 1)
        {
            if (!this.HasSelectedRow) return;
            this.ValidateCopy();
            // The repeated check multiplies by count: maximum 20, 15 settings, 2 editable rows and
            // count 3 give 15+6 = 21 and are refused.
            if (this.MaxParentUnit < this.Settings.OutdoorSettings.Count + this.Grid.GetSelectedRows(false).Count(r => r.IsAllowEdit()) * count) throw new ApplicationException(this.GetMessage(MessageID.W_OutdoorOutOfMaxSetting, this.MaxParentUnit));

            this.TryBeginUpdate(() =>
            {
                this.Grid.GetSelectedRows(true).Where(r => r.IsAllowEdit()).Iterate(r =>
                   {
                       var model = this.SourceItems[r.Index];
                       // Each editable selected row is copied count times, and the copies are
                       // added at the end of the settings list.
                       this.Copy(model, count);
                   });
                this.UpdateDataSource();
                this.SetActiveSettingRow();
            });
        }

        /// <summary>
        /// 行操作複数作成
        /// </summary>
        /// <param name="count"></param>
        public override void MultiCopy(int count)
        {
            if (!this.HasSelectedRow) return;

            this.TryBeginUpdate(() =>
           {
               // Copies are based on the active row, not on all selected rows.
               var model = this.SourceItems[this.Grid.ActiveRow.Index];

               var nowCount = this.LinkNowConnectsFromActiveRow;
               var cationCount = this.GetOutdoorCautionCount(model.Address.GetValueOrDefault());
               // When the copies would pass the caution count and the user answers No, count is
               // cut to the free slots: caution 4, 2 connected, 5 asked gives 2.
               if (nowCount + count > cationCount)
               {
                   if (MessageBox.Show(this.GetPrefixMessageOutdoorCaution(model.Address.GetValueOrDefault(0)) + this.GetMessage(MessageID.Q_OutdoorConfirmable, this.GetMessage(Settings.InterfaceNoMessageID()), cationCount, cationCount + 1), this.Grid.FindForm()?.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                   {
                       count = cationCount - nowCount;
                       // When the interface is already at or past the caution count, declining
                       // copies nothing.
                       if (count <= 0) return;
                   }
               }

               var unitName = model.UnitName;
               var isWarning = false;
               // Only names ending in a digit are incremented per copy, so only they are checked
               // against the length limit.
               if (unitName.IsNotEmpty() && unitName.IsNumericLastChar())
               {
                   for(var i = 1; i <= count; i++)
                   {
                       if (this.IsOverIncrementStringLength("UnitName", unitName, false))
                       {
                           isWarning = true;
                           // The copy stops before the first name that would be too long: if the
                           // third increment overflows, count becomes 2.
                           count = i - 1;
                           break;
                       }

                       unitName = unitName.IncrementString();
                   }
               }

               this.Copy(model, count);
               this.UpdateDataSource();
               this.SetActiveSettingRow();

               // Thrown after the shortened copy is stored and shown, so the copies made so far
               // stay.
               if (isWarning) throw new ApplicationException(this.GetMessage(MessageID.NumberingError));
           });
        }

        /// <summary>
        /// 行操作挿入
        /// </summary>
        public override void Insert()
        {
            this.ValidateMaxParentUnit();

            this.TryBeginUpdate(() =>
            {
                var activeRow = this.Grid.GetSelectedRows(false).FirstOrDefault();
                // Only the first selected row is used as the insert position.
                if (activeRow is null) return;

                var outdoor = this.GetNewSetting();
                var model = this.SourceItems[activeRow.Index];
                this.UpdateInterfaceCurrent(outdoor);

                // The new setting goes in before the parent setting of the selected row, so a
                // combined model group is never split.
                var index = this.Settings.OutdoorSettings.IndexOf(model.GetParent());
                this.Settings.OutdoorSettings.Insert(index, outdoor);

                this.UpdateDataSource();
                this.SetActiveSettingRow(outdoor);
            });
        }

        /// <summary>
        /// 行操作削除
        /// </summary>
        public override void Remove()
        {
            if (!this.HasSelectedRow) return;
            // Nothing is removed unless the user confirms the delete.
            if (this.ShowConfirmMessage(MessageID.Q_DeleteLine, MessageBoxIcon.Question) != DialogResult.OK) return;

            this.TryBeginUpdate(() =>
            {
                // Indexes are taken before the rebuild; rows that are not parents are skipped, and
                // their parent is removed only when its own row is selected.
                var removes = this.Grid.GetSelectedRows(false).Select(r => new { Index = r.Index, Data = this.SourceItems[r.Index] }).Where(x => x.Data.IsParent).ToArray();
                removes.Iterate(x => this.Settings.OutdoorSettings.Remove(x.Data.GetParent()));
                this.UpdateDataSource();

                // After the rebuild the same indexes are selected again, so selection moves to the
                // rows that took the removed places, and the last one becomes active.
                this.Grid.GetDataRows(false).Where(r => removes.Any(x => x.Index == r.Index)).Iterate(r =>
                {
                    r.Selected = true;
                    this.Grid.ActiveRow = r;
                });
            });
        }

        /// <summary>
        /// 室外機設定(親機)の行[アドレス]のドロップダウンリストを更新
        /// </summary>
        public void UpdateInterfaceList()
        {
            this.TryBeginUpdate(() =>
           {
               this.UpdateInterfaceDropDownItems("Address");
               // After the dropdown is refilled, each parent setting's interface is checked again
               // so none points to an interface that is no longer listed.
               this.SourceItems.Where(v => v.IsParent).Iterate(v => this.UpdateInterfaceCurrent(v.GetParent()));
           });
        }

        /// <summary>
        /// 室外機設定(親機)の行[パワーメータチャンネル]のドロップダウンリストを更新
        /// </summary>
        public void UpdateChannelList()
        {
            this.TryBeginUpdate(() => this.UpdateChannelDropDownItems("PowerMeterChannel", IOFunctions.PowerMeter, true));
        }

        /// <summary>
        /// 室外機設定の[インターフェース番号]を一括変更
        /// </summary>
        public void UpdateInterfaceValue(int oldNo, int newNo)
        {
            this.TryBeginUpdate(() =>
            {
                // Rows on oldNo are moved to newNo, then the interface list is refreshed and
                // checked again before the rows are rebuilt.
                this.SourceItems.Where(s => s.Address.GetValueOrDefault() == oldNo).Iterate(s => s.Address = newNo);
                this.UpdateInterfaceList();
                this.UpdateDataSource();
            });
        }

        /// <summary>
        /// 行操作の環境設定が切り替わった時のコピー許可チェック
        /// </summary>
        public void ValidateBeforeMultiCopy()
        {
            // Runs the same checks as a copy but without the caution confirmation dialog.
            this.ValidateCopy(false);
        }

        /// <summary>
        /// 室外機の型式を変更
        /// </summary>
        /// <param name="outdoor"></param>
        /// <param name="newItem"></param>
        public void UpdateOutdoorModel(OutdoorSetting outdoor, OutdoorSetting newItem)
        {
            this.TryBeginUpdate(() =>
           {
               // Only type, capacity and TCC link type come from newItem; the names are worked out
               // again from the equipment data below.
               outdoor.UnitType = newItem.UnitType;
               outdoor.CapacityNo = newItem.CapacityNo;
               outdoor.TccLinkDecisionType = newItem.TccLinkDecisionType;

               // The control mode is recalculated after the type fields change, because it uses
               // the new unit type.
               this.Settings.ChangeControlMode(outdoor);

               if (this.Settings.IsSeemasII())
               {
                   // For SeemasII settings the demand control data is rebuilt for the new model.
                   outdoor.DemandControlOutdoor = outdoor.InitializeDemandControlOutdoorEntity(this.Parameter?.EquipmentEntity);
               }

               var outdoorCapacity = this.Parameter.EquipmentEntity.GetOutdoorCapacity(outdoor.UnitType, outdoor.CapacityNo);
               outdoor.CombinatedModel = outdoorCapacity?.Name;
               // ModelName is the first combined model name when the capacity has one, otherwise
               // the CombinatedModel name, which is null when no capacity was found.
               outdoor.ModelName = !(outdoorCapacity is null) && outdoorCapacity.CombinedModel.Any() ? outdoorCapacity.CombinedModel[0] : outdoor.CombinatedModel;
               // The line address is brought into the range allowed for the new TCC link type.
               outdoor.LineAddress = ConstUtility.WithInLineAddressMulti(outdoor.GetTccLinkType(this.Settings), outdoor.LineAddress, false);

               this.UpdateDataSource();
               this.SetActiveSettingRow(outdoor, "CombinatedModel");
               this.OnEdited(new EventArgs());
           });
        }

        /// <summary>
        /// 指定された行のビューモデルを取得
        /// </summary>
        public OutdoorViewModel GetRowModel(UltraGridRow row)
        {
            // The grid row index is also the index into the source array, so it must come from
            // this grid.
            return this.SourceItems[row.Index];
        }

        #region Private
        /// <summary>
        /// データソースを更新
        /// </summary>
        private void UpdateDataSource()
        {
            this.TryBeginUpdate(() =>
           {
               this.Grid.DataSource = this.Settings.OutdoorSettings.SelectMany(s =>
               {
                   // Without Parameter or equipment data, or without combined names, each setting
                   // gives one row.
                   var capacity = this.Parameter?.EquipmentEntity?.GetOutdoorCapacity(s.UnitType, s.CapacityNo);
                   if (!(capacity is null) && capacity.CombinedModel.Any())
                   {
                       // A capacity with three combined names gives three rows: index 0 uses the
                       // plain constructor, and indexes 1 and 2 carry their name and index.
                       return capacity.CombinedModel.Select((name, index) => index > 0 ? new OutdoorViewModel(s, this.Settings, name, index) : new OutdoorViewModel(s, this.Settings));
                   }
                   return new OutdoorViewModel[] { new OutdoorViewModel(s, this.Settings) };
               }).ToArray();
               this.UpdateRowEnabledAndModelID();
           });
        }

        /// <summary>
        /// 室外機設定の新規作成
        /// </summary>
        /// <returns></returns>
        private OutdoorSetting GetNewSetting()
        {
            // New settings belong to the current target server.
            var outdoor = new OutdoorSetting { Server = this.Settings.TargetServer().No };

            if(SystemDefault.AllowNewSettingFileFormat)
            {
                // The module address is set up only when the new settings file format is allowed.
                outdoor.SetInitializeModuleAddress();
            }

            return outdoor;
        }
        #endregion

        #region Dispose
        protected override void Dispose(bool disposing)
        {
            // Disposes the designer container, then lets the base class release the grid and other
            // controls.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }
        #endregion
    }
}
