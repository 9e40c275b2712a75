/*
 * Shows the digital I/O channel settings as an editable grid, with one row per channel of each
 * interface, and keeps the shared Settings consistent when a row's I/O function changes. SetValue
 * builds the rows as DigitalIOViewModel objects: built-in channels come first, and only on a 128
 * touch screen, followed by the target server's channels. Each grid row is matched to its model by
 * row index into that array. Initialize must run before SetValue, because each row copies the
 * column dropdown lists that InitializeDropDownList prepares when the row is initialized.
 * BeforeCellUpdate validates a function change, clears the channel's old assignment and stores the
 * old value in BeforeIoFunction. AfterCellUpdate reads that value to raise DemandChanged and
 * IOFunctionChanged, then resets it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;

namespace Midarel.SFC.UI.Forms.Control
{
    /// <summary>
    /// DIO設定の一覧表示を行います。
    /// </summary>
    public partial class DigitalIOGridView : AbstractGridView
    {
        #region 定数
        /// <summary>
        ///     SeemasII IO機能のコンボボックスのKey文字列
        /// </summary>
        private const string Key_Seemas2IOFunction = "SeemasII_IOFunction";
        
        /// <summary>
        ///     128TSC IO機能のコンボボックスのKey文字列
        /// </summary>
        private const string Key_128TscIOFunction = "128TSC_IOFunction";
        #endregion

        #region プロパティ
        /// <summary>
        ///     設定を一覧表示するUltraGrid
        /// </summary>
        public override BasicGrid Grid => InterfaceSettingDioGrid;

        /// <summary>
        ///     ソースの取得
        /// </summary>
        private DigitalIOViewModel[] SourceItems => Grid.DataSource as DigitalIOViewModel[] ?? new DigitalIOViewModel[0];

        /// <summary>
        /// The only I/O functions an output row may choose. The input rows' lists are built by
        /// removing every entry here except None.
        /// </summary>
        private IOFunctions[] DefaultOutputFunctions => new IOFunctions[] { IOFunctions.None, IOFunctions.SystemAlarmOutput };

        /// <summary>
        ///     直前に値が保持していたIO機能の値
        /// </summary>
        private IOFunctions BeforeIoFunction { get; set; } = (IOFunctions)(-1);
        #endregion

        #region 変更通知イベント

        /// <summary>
        ///     IO機能変更イベント
        /// </summary>
        public event EventHandler IOFunctionChanged;

        /// <summary>
        /// 手動発停信号、エラーリセット信号、遠隔制御用I/F利用設定が変わったことで、
        /// ディマンド設定に波及がある場合に、ディマンドを制御する画面に通知する為の
        /// イベントを発行する。
        /// </summary>
        public event EventHandler DemandChanged;
        #endregion

        #region コンストラクター

        /// <summary>
        /// インスタンスを生成します。
        /// </summary>
        public DigitalIOGridView()
        {
            // The designer code creates InterfaceSettingDioGrid, which the Grid property returns,
            // so the null check below only stops the handlers from being attached if that grid is
            // missing.
            InitializeComponent();

            if (this.Grid == null)
            {
                return;
            }

            // 行の初期化時にセルの設定を行う。
            this.Grid.InitializeRow += this.Grid_InitializeRow;
            // 一覧のセルの更新前にIO機能の値を保持する。
            this.Grid.BeforeCellUpdate += this.Grid_BeforeCellUpdate;
            // 機能の選択が変更されたた場合、外部へ伝える。
            this.Grid.AfterCellUpdate += this.Grid_AfterCellUpdate;
            // モデル側にセルの編集値の伝達を強制
            this.Grid.LostFocus += (_, __) => this.Grid.PerformAction(UltraGridAction.ExitEditMode);
        }

        #endregion

        #region 通知

        /// <summary>
        /// IO機能の変更を通知します。
        /// </summary>
        private void OnIOFunctionChanged()
        {
            this.IOFunctionChanged?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// 手動発停信号、エラーリセット信号、遠隔制御用I/F利用設定での、
        /// ディマンドへの影響があった変更について通知します。
        /// </summary>
        private void OnDemandChanged()
        {
            this.DemandChanged?.Invoke(this, new EventArgs());
        }
        #endregion

        #region イベントハンドラー
        /// <summary>
        ///    Before InitializrRow
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                // BeginUpdate sits inside the try, so EndUpdate in the finally block also runs on
                // the early return for re-initialized rows.
                this.Grid.BeginUpdate();

                // A re-initialized row already has its per-row value lists and enabled states, so
                // only the first initialization sets them up.
                if (e.ReInitialize)
                {
                    return;
                }

                this.InitializeRowCellsSetting(e.Row);
                this.SetColumnEnabled(e.Row);
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// 一覧のセルの更新前にIO機能の値を保持する。
        /// </summary>
        /// <param name="sender">イベント発行元</param>
        /// <param name="e">イベント引数</param>
        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                var key = e.Cell.Column.Key;
                // This works only while row indexes and the order of the data source array stay
                // the same. Hidden rows still keep their index.
                var source = SourceItems[e.Cell.Row.Index];

                if (key.IsKeyword(nameof(DigitalIOViewModel.IOFunction)))
                {
                    // The value before the edit, or None if the cell has none. e.NewValue below is
                    // the value the user picked.
                    var current = e.Cell.GetValue<IOFunctions>(IOFunctions.None);
                    var selected = (IOFunctions)e.NewValue;
                    // Finds the interface entry for this exact channel, matching interface number
                    // and channel number, among those assigned to the old function. It may be
                    // null.
                    var target = Settings.TargetInterfaces(current, false).FirstOrDefault(d =>
                        d.InterfaceNo == source.Index && d.ChannelNo == source.ChannelIndex);

                    // 入力の場合、intelliでは複数のIO機能で同時に使うことがあるため、
                    // 別のIO機能で既に使われていないか調べ、使われていた場合確認メッセージを表示する。
                    if (source.IsOutput && selected == IOFunctions.SystemAlarmOutput)
                    {
                        // 異常出力が空ではないとき
                        if (Settings.TargetInterfaces(selected, false).Any() && Settings.TargetInterfaces(selected, false).Skip(1).IsEmpty())
                        {
                            // 異常出力設定が選択されて、既に他のアラーム出力が選択されている場合に、メッセージを表示する。
                            if (ShowConfirmMessage(MessageID.SFC1270, MessageBoxIcon.Question) != DialogResult.OK)
                            {
                                // Cancelling stops before the old assignment is cleared and before
                                // BeforeIoFunction is set, so Settings stays unchanged.
                                e.Cancel = true;
                                return;
                            }
                        }

                    }
                    else if (source.IsOutput && selected == IOFunctions.OperationOutput)
                    {
                        // SFC装置運転信号が空ではないとき
                        if (Settings.TargetInterfaces(selected, false).Any())
                        {
                            // SFC装置運転信号設定が選択されて、既に他のSFC装置運転信号が選択されている場合に、警告画面を表示する。
                            ShowMessage(MessageID.SFC2005, MessageBoxIcon.Warning);
                            // Unlike the alarm case, any existing assignment blocks this choice
                            // without asking.
                            e.Cancel = true;
                            return;
                        }
                    }
                    else if (source.IsInput && current != IOFunctions.None)
                    {
                        // Only input rows that already had a function reach this check.
                        // HasUsedIOFunction decides whether the old assignment is in use, and only
                        // then is the user asked.
                        if (Settings.HasUsedIOFunction(current, target))
                        {
                            if (ShowConfirmMessage(MessageID.SFC1201, MessageBoxIcon.Question) != DialogResult.OK)
                            {
                                e.Cancel = true;
                                return;
                            }
                        }
                    }

                    // IO機能を使用しているDIO設定からIO機能をクリアします。
                    this.RemoveUsedIoFnuctions(target);
                    // Saved so AfterCellUpdate can tell whether the old value was Demand.
                    this.BeforeIoFunction = current;
                }
                else if (key.IsKeyword(nameof(DigitalIOViewModel.SignalLogic)) && source.IsOutput)
                {
                    // An output row's signal logic is fixed, so every edit to it is rejected.
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }


        /// <summary>
        /// 機能の選択が変更されたた場合、外部へ伝える。
        /// </summary>
        /// <param name="sender">イベント発行元</param>
        /// <param name="e">イベント引数</param>
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                this.Grid.BeginUpdate();

                var key = e.Cell.Column.Key;
                var current = SourceItems[e.Cell.Row.Index];

                // 外部I/O機能の選択が変更されたとき
                if (key.IsKeyword(nameof(DigitalIOViewModel.IOFunction)))
                {
                    // Demand changes are not reported while IsRunning is true.
                    if (!this.IsRunning)
                    {
                        // Reported when Demand is either the new or the old function, so moving
                        // away from Demand is also passed on.
                        if (current.IOFunction == IOFunctions.Demand
                            || this.BeforeIoFunction == IOFunctions.Demand)
                        {
                            // ディマンド設定に影響ある変更を通知する
                            this.OnDemandChanged();
                        }
                    }

                    // 出力は有効値表示の値が常に「-」なので、「-」をセットする。
                    if (current.IsOutput)
                    {
                        // Rewrites the row's signal-logic text to match the new function.
                        this.SetOutputChannelTextCell(e.Cell.Row, current);
                    }

                    // 汎用信号の有効化を行う
                    this.SetColumnEnabled(e.Cell.Row);

                    // Raised for every function change that got this far, even while running.
                    this.OnIOFunctionChanged();
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                this.Grid.EndUpdate();
                // Runs even if a handler above threw, so a stale old value cannot leak into the
                // next edit.
                this.BeforeIoFunction = (IOFunctions)(-1);
                // Raised after every cell update, for any column, not only I/O function edits.
                this.OnEdited(new EventArgs());
            }
        }
        #endregion

        #region メソッド

        /// <summary>
        /// 初期設定を行います。
        /// </summary>
        /// <param name="message">画面のメッセージ</param>
        /// <param name="parameter">パラメータ設定</param>
        /// <param name="settings">基本設定</param>
        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);
            // Must run before the data source is set, because each row clones these lists in
            // InitializeRowCellsSetting.
            this.InitializeDropDownList();
            this.InitializeHiddenColumns();
        }

        /// <summary>
        /// 値の設定を行います。
        /// </summary>
        public override void SetValue()
        {
            this.TryBeginUpdate(() =>
            {
                var builtName = GetMessage(MessageID.SFC0262);

                // The built-in rows get the name from message SFC0262, and each channel becomes
                // one row. For example, one built-in interface with 4 channels gives rows 0 to 3,
                // and the server rows start at index 4.
                var builtIN = SettingsExtensions.Is128TouchScreen(Settings)
                    ? Settings.ControllerBuildInSetting.IOInterface
                        .SelectMany((item, ri) => item.Channels
                            .Select((_, ci) => new DigitalIOViewModel(item, ri, ci, builtName)))
                    : Enumerable.Empty<DigitalIOViewModel>();
                //DIOの場合、DIO_IFがデータソースとなる
                var server = Settings.TargetServer().DigitalIOInterface
                    .SelectMany((item, ri) => item.Channels
                        .Select((_, ci) => new DigitalIOViewModel(item, ri, ci)));
                // Built-in rows go first, and their indexes are the ones SourceItems lookups rely
                // on.
                this.Grid.DataSource = builtIN.Concat(server).ToArray();
                // Hiding has to run after each rebind, because rows beyond the configured count
                // would otherwise keep their functions.
                this.SetHiddenRelays();
            });
        }

        /// <summary>
        /// リレースロットの差分ないDIO設定を非表示し、
        /// 非表示になるリレーの機能ををリセットします。
        /// </summary>
        public void SetHiddenRelays()
        {
            this.TryBeginUpdate(() =>
            {
                this.Grid.GetDataRows(false)
                    .Select(r => new
                    {
                        Row = r,
                        Data = this.SourceItems[r.Index]
                    })
                    .Iterate(x => 
                    {
                        // A standard row is hidden when its interface index is not below
                        // DigitalIOCount. For example, with a count of 2, interfaces 0 and 1 stay
                        // visible and interface 2 and above are hidden.
                        x.Row.Hidden = x.Data.IsStandard && !(x.Data.Index < Settings.TargetServer().DigitalIOCount);
                        // With BACnet, output rows are also hidden, on top of the count rule.
                        x.Row.Hidden = Settings.IsBACnet()
                            ? x.Row.Hidden || x.Data.IsOutput
                            : x.Row.Hidden;

                        if (!x.Row.Hidden)
                        {
                            // Visible rows keep their current values.
                            return;
                        }

                        if (x.Data.IOFunction != IOFunctions.None)
                        {
                            // This lookup passes true where BeforeCellUpdate passes false. It
                            // finds this channel's entry under its current function so the
                            // assignment can be cleared from Settings.
                            var target = Settings.TargetInterfaces(x.Data.IOFunction, true)
                                .FirstOrDefault(d => d.InterfaceNo == x.Data.Index && d.ChannelNo == x.Data.ChannelIndex);

                            this.RemoveUsedIoFnuctions(target);
                        }

                        // A hidden row is reset to no function and positive logic, so a hidden
                        // channel keeps no setting.
                        x.Data.IOFunction = IOFunctions.None;
                        x.Data.SignalLogic = SignalLogics.Positive;

                        if (Settings.IsBACnet())
                        {
                            x.Data.GeneralSignal = SignalLogics.Positive;
                        }

                        // Refreshes the GeneralSignal cell, which now becomes read-only because
                        // the function is None.
                        this.SetColumnEnabled(x.Row);
                    });
            });
        }

        /// <summary>
        ///     128TSCの内蔵I/Oを無効にする
        /// </summary>
        public void SetEnableBuiltInIO()
        {
            this.TryBeginUpdate(() =>
            {
                // Only a 128 touch screen has built-in rows.
                if (!Settings.Is128TouchScreen())
                {
                    return;
                }

                var builtIn = Settings.ControllerBuildInSetting;
                var sources = this.SourceItems;
                var interfaceIndex = 0;
                // Collects the channel positions of the first built-in pulse interface that have a
                // function. For example, if channels 0 and 2 are assigned, the built-in input rows
                // with ChannelIndex 0 and 2 are disabled and all other built-in input rows are
                // enabled.
                var usedIndexs = Enumerable.Range(0, builtIn.IOInterfacePulse[interfaceIndex].Channels.Length)
                    .Where(i => builtIn.IOInterfacePulse[interfaceIndex].Channels[i].IOFunction != IOFunctions.None)
                    .ToArray();
                this.Grid.GetDataRows(false)
                    .Where(r => sources[r.Index].IsBuiltIn && sources[r.Index].IsInput)
                    .Iterate(r =>
                    {
                        r.SetEnabled(!usedIndexs.Any(u => u == sources[r.Index].ChannelIndex));
                    });
            });
        }

        /// <summary>
        /// 入力にSFC装置運転、出力にヒーシンク冷却したが、同側のDIO設定に既に
        /// 有効なポート番号が設定されていた場合の検証
        /// </summary>
        public void CheckSameControlLinkFunction()
        {
            // The set of functions already used by control communication links, with None left
            // out.
            var usedFunctions = this.Settings.ControlCommunicationSetting.Links.Select(l => l.IOFunction)
                    .Where(f => f != IOFunctions.None)
                    .Distinct()
                    .ToArray();

            var row = this.Grid.GetDataRows(true)
                .FirstOrDefault(r => usedFunctions.Any(u => u == this.SourceItems[r.Index].IOFunction));

            // Throws for the first matching row, passing its visible index so the caller can point
            // at that row's I/O function cell.
            if (row != null)
            {
                throw new InadequateInputGridException(GetMessage(MessageID.SFC1216),
                    this.Grid, nameof(DigitalIOViewModel.IOFunction), row.VisibleIndex);
            }
        }

        /// <summary>
        /// チャンネル名を更新する。
        /// </summary>
        public void UpdateChannelName()
        {
            // Each model refreshes its own name; the grid is not rebound here.
            this.SourceItems.Iterate(m => m.UpdateChannelName());
        }
        #endregion

        #region privateメソッド
        /// <summary>
        /// ドロップダウンリストの初期設定を行う。The IO function list holds the digital IO
        /// functions only (the pulse functions are left out); the 128 touch screen and SEEMAS II
        /// lists hold the same choices.
        /// </summary>
        private void InitializeDropDownList()
        {
            this.Grid.SetAllValueListHeight();
            this.Grid.SetValueListType<DigitalIOViewModel.ChannelType>(nameof(DigitalIOViewModel.Type));
            this.Grid.SetValueListType<IOFunctions>(nameof(DigitalIOViewModel.IOFunction));
            this.Grid.SetValueListType<IOFunctions>(Key_Seemas2IOFunction);
            this.Grid.SetValueListType<IOFunctions>(Key_128TscIOFunction);
            this.Grid.SetValueListType<SignalLogics>(nameof(DigitalIOViewModel.SignalLogic));
            this.Grid.SetValueListType<SignalLogics>(nameof(DigitalIOViewModel.GeneralSignal));

            var pulseFunctions = new[] { IOFunctions.PowerMeter, IOFunctions.PowerMeterForTrade };
            // Columns without a ValueList are skipped by the null filter.
            new[] { nameof(DigitalIOViewModel.IOFunction), Key_Seemas2IOFunction, Key_128TscIOFunction }
                .Select(key => this.Grid.GetColumn(key).ValueList as ValueList)
                .Where(list => list != null)
                .Iterate(list => this.RemoveValueList(list, pulseFunctions));
        }

        /// <summary>
        /// 行のセルを初期設定する。An output channel offers only the output functions and shows
        /// its signal logic as a text of its own; an input channel offers every function but the
        /// outputs.
        /// </summary>
        /// <param name="row">行</param>
        private void InitializeRowCellsSetting(UltraGridRow row)
        {
            var current = this.SourceItems[row.Index];
            var functions = this.Grid.GetColumn(nameof(DigitalIOViewModel.IOFunction)).ValueList as ValueList;
            // An output row's signal-logic cell is read-only and centered, and it gets its own
            // list, whose text SetOutputChannelTextCell rewrites.
            if (current.IsOutput)
            {
                var signal = row.Cells[nameof(DigitalIOViewModel.SignalLogic)];
                signal.SetEnabled(false);
                signal.Appearance.TextHAlign = Infragistics.Win.HAlign.Center;
                // Each output row gets its own copy of the list, since its texts are rewritten for
                // the row.
                signal.ValueList = (this.Grid.GetColumn(nameof(DigitalIOViewModel.SignalLogic)).ValueList as ValueList)?.Clone();
                this.SetOutputChannelTextCell(row, current);

                if (functions != null)
                {
                    var list = functions.Clone();
                    // Keeps only None and the system alarm output.
                    this.FilterValueList(list, this.DefaultOutputFunctions);
                    row.Cells[nameof(DigitalIOViewModel.IOFunction)].ValueList = list;
                }
            }
            else if (functions != null)
            {
                var list = functions.Clone();
                // Removes the output functions but keeps None, so an input can still be cleared.
                this.RemoveValueList(list, this.DefaultOutputFunctions.Where(f => f != IOFunctions.None).ToArray());
                row.Cells[nameof(DigitalIOViewModel.IOFunction)].ValueList = list;
            }
        }

        /// <summary>
        /// 初期非表示の列を設定する。
        /// </summary>
        private void InitializeHiddenColumns()
        {
            this.TryBeginUpdate(() =>
            {
                // The GeneralSignal column is visible only for BACnet settings.
                this.Grid.GetColumn(nameof(DigitalIOViewModel.GeneralSignal)).Hidden = !Settings.IsBACnet();
            });
        }

        /// <summary>
        /// 汎用信号の有効化を行う。
        /// </summary>
        /// <param name="row">行</param>
        private void SetColumnEnabled(UltraGridRow row)
        {
            // The GeneralSignal cell is editable only when the row's function is General, whatever
            // the protocol.
            var isBACnet = this.SourceItems[row.Index].IOFunction == IOFunctions.General;
            row.Cells[nameof(DigitalIOViewModel.GeneralSignal)].SetEnabled(isBACnet);
        }

        /// <summary>
        /// ValueListからIOFunctionに含まれる値以外を削除する。
        /// </summary>
        /// <param name="valueList">Value List</param>
        /// <param name="functions">対象のIO機能の配列</param>
        private void FilterValueList(ValueList valueList, IReadOnlyList<IOFunctions> functions)
        {
            // Builds the list of items to remove with ToArray first, so the collection is not
            // changed while it is being enumerated. The same is done in RemoveValueList.
            valueList.ValueListItems
                .OfType<ValueListItem>()
                .Where(v => !functions.Any(i => i == (IOFunctions)v.DataValue))
                .ToArray()
                .Iterate(r =>
                {
                    valueList.ValueListItems.Remove(r);
                });
        }

        /// <summary>
        /// ValueListからIOFunctionに含まれる値を削除する。
        /// </summary>
        /// <param name="valueList">Value List</param>
        /// <param name="functions">対象のIO機能の配列</param>
        private void RemoveValueList(ValueList valueList, IReadOnlyList<IOFunctions> functions)
        {
            valueList.ValueListItems
                .OfType<ValueListItem>()
                .Where(v => functions.Any(i => i == (IOFunctions)v.DataValue))
                .ToArray()
                .Iterate(r =>
                {
                    valueList.ValueListItems.Remove(r);
                });
        }

        /// <summary>
        /// 出力のIO機能の値に応じて、「有効表示チャンネル番号」列にセットする値を設定する。
        /// </summary>
        /// <param name="row">編集されたグリッド行</param>
        /// <param name="current">編集されたグリッド行データ行データ</param>
        private void SetOutputChannelTextCell(UltraGridRow row, DigitalIOViewModel current)
        {
            // The alarm output shows the text of message SFC0269. Every other function shows "-".
            var setText = current.IOFunction == IOFunctions.SystemAlarmOutput
                ? GetMessage(MessageID.SFC0269)
                : "-";

            // A row that has no list of its own, such as an input row, is left alone.
            if (!(row.Cells[nameof(DigitalIOViewModel.SignalLogic)].ValueList is ValueList target))
            {
                return;
            }

            // Every item gets the same text, so the cell shows it whichever logic value is stored.
            // Only this row's cloned list is changed.
            target.ValueListItems.OfType<ValueListItem>().Iterate(v =>
            {
                v.DisplayText = setText;
            });
        }

        /// <summary>
        /// IO機能を使用しているDIO設定からIO機能をクリアする。
        /// </summary>
        /// <param name="detail">使用中のIO機能</param>
        private void RemoveUsedIoFnuctions(InterfaceDetail detail)
        {
            // Clears the channel from every indoor setting and from every DIO equipment setting,
            // so no other setting still refers to it.
            this.Settings.GetIndoors().Iterate(s => s.ClearChannel(detail));
            this.Settings.DigitalIOEquipmentSettings.Iterate(s => s.ClearChannel(detail));
        }
        #endregion

        #region Windows フォーム機械生成のコード
        /// <summary>
        /// 必要なデザイナー変数です。
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Returned by the Grid property that every other member uses.
        /// </summary>
        private BasicGrid InterfaceSettingDioGrid;

        private System.Windows.Forms.BindingSource DigitalIOViewModelBindingSource;

        /// <summary>
        /// 使用されているリソースに後処理を実行します。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を
        /// 指定します。</param>
        protected override void Dispose(bool disposing)
        {
            // components owns the BindingSource created in InitializeComponent.
            if (disposing && (components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容をコード エディターで
        /// 変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("DigitalIOViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UnitNo", -1, null, 31359789, 0, 0);
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", -1, null, 31359789, 1, 0);
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn18 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Type", -1, null, 31359789, 2, 0);
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn23 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ChannelNo", -1, null, 31359789, 3, 0);
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SeemasATAdrSettingCatetory = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IOFunction", -1, null, 31359790, 0, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SignalLogic", -1, null, 31359790, 1, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("GeneralSignal", -1, null, 31359790, 2, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Index");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ChannelIndex");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Category");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn19 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsStandard");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn20 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBuiltIn");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn21 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsInput");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn22 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsOutput");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn24 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_128TscIOFunction, 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn25 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_Seemas2IOFunction, 1);
            Infragistics.Win.UltraWinGrid.UltraGridGroup group1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Header", 31359789);
            Infragistics.Win.UltraWinGrid.UltraGridGroup group2 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("Group_Data", 31359790);
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            this.InterfaceSettingDioGrid = new BasicGrid();
            this.DigitalIOViewModelBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.InterfaceSettingDioGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.DigitalIOViewModelBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // InterfaceSettingDioGrid
            // 
            this.InterfaceSettingDioGrid.DataSource = this.DigitalIOViewModelBindingSource;
            appearance9.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.InterfaceSettingDioGrid.DisplayLayout.Appearance = appearance9;
            ultraGridColumn12.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance10.BackColor = System.Drawing.SystemColors.Control;
            appearance10.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance10.TextHAlignAsString = "Center";
            appearance10.TextVAlignAsString = "Middle";
            ultraGridColumn12.CellAppearance = appearance10;
            ultraGridColumn12.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.Header.Fixed = true;
            ultraGridColumn12.MaxWidth = 148;
            ultraGridColumn12.MergedCellEvaluationType = Infragistics.Win.UltraWinGrid.MergedCellEvaluationType.MergeSameText;
            ultraGridColumn12.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
            ultraGridColumn12.MinWidth = 148;
            ultraGridColumn15.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance11.BackColor = System.Drawing.SystemColors.Control;
            appearance11.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance11.TextHAlignAsString = "Center";
            appearance11.TextVAlignAsString = "Middle";
            ultraGridColumn15.CellAppearance = appearance11;
            ultraGridColumn15.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.Header.Fixed = true;
            ultraGridColumn15.MaxWidth = 110;
            ultraGridColumn15.MinWidth = 110;
            ultraGridColumn18.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance12.BackColor = System.Drawing.SystemColors.Control;
            appearance12.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance12.TextHAlignAsString = "Center";
            appearance12.TextVAlignAsString = "Middle";
            ultraGridColumn18.CellAppearance = appearance12;
            ultraGridColumn18.Header.Editor = null;
            ultraGridColumn18.Header.Fixed = true;
            ultraGridColumn18.MaxWidth = 70;
            ultraGridColumn18.MergedCellEvaluationType = Infragistics.Win.UltraWinGrid.MergedCellEvaluationType.MergeSameText;
            ultraGridColumn18.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
            ultraGridColumn18.MinWidth = 70;
            ultraGridColumn18.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn23.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance13.BackColor = System.Drawing.SystemColors.Control;
            appearance13.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance13.TextHAlignAsString = "Center";
            appearance13.TextVAlignAsString = "Middle";
            ultraGridColumn23.CellAppearance = appearance13;
            ultraGridColumn23.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridColumn23.Header.Caption = "";
            ultraGridColumn23.Header.Editor = null;
            ultraGridColumn23.Header.Fixed = true;
            ultraGridColumn23.MaxWidth = 30;
            ultraGridColumn23.MinWidth = 30;
            ultraGridColumn23.Width = 30;
            SeemasATAdrSettingCatetory.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditing;
            SeemasATAdrSettingCatetory.MinWidth = 50;
            SeemasATAdrSettingCatetory.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            SeemasATAdrSettingCatetory.Width = 150;
            ultraGridColumn11.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditing;
            ultraGridColumn11.MinWidth = 55;
            ultraGridColumn11.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn11.Width = 250;
            ultraGridColumn13.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FullEditing;
            ultraGridColumn13.MinWidth = 50;
            ultraGridColumn13.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn13.Width = 160;
            ultraGridColumn14.Header.Editor = null;
            ultraGridColumn14.Header.VisiblePosition = 7;
            ultraGridColumn14.Hidden = true;
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.Header.VisiblePosition = 8;
            ultraGridColumn16.Hidden = true;
            ultraGridColumn17.Header.Editor = null;
            ultraGridColumn17.Header.VisiblePosition = 9;
            ultraGridColumn17.Hidden = true;
            ultraGridColumn19.Header.Editor = null;
            ultraGridColumn19.Header.VisiblePosition = 10;
            ultraGridColumn19.Hidden = true;
            ultraGridColumn20.Header.Editor = null;
            ultraGridColumn20.Header.VisiblePosition = 11;
            ultraGridColumn20.Hidden = true;
            ultraGridColumn21.Header.Editor = null;
            ultraGridColumn21.Header.VisiblePosition = 12;
            ultraGridColumn21.Hidden = true;
            ultraGridColumn22.Header.Editor = null;
            ultraGridColumn22.Header.VisiblePosition = 13;
            ultraGridColumn22.Hidden = true;
            ultraGridColumn24.Header.Editor = null;
            ultraGridColumn24.Header.VisiblePosition = 14;
            ultraGridColumn24.Hidden = true;
            ultraGridColumn24.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn25.Header.Editor = null;
            ultraGridColumn25.Header.VisiblePosition = 15;
            ultraGridColumn25.Hidden = true;
            ultraGridColumn25.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn12,
            ultraGridColumn15,
            ultraGridColumn18,
            ultraGridColumn23,
            SeemasATAdrSettingCatetory,
            ultraGridColumn11,
            ultraGridColumn13,
            ultraGridColumn14,
            ultraGridColumn16,
            ultraGridColumn17,
            ultraGridColumn19,
            ultraGridColumn20,
            ultraGridColumn21,
            ultraGridColumn22,
            ultraGridColumn24,
            ultraGridColumn25});
            group1.Header.Editor = null;
            group1.Header.Fixed = true;
            group1.Key = "Group_Header";
            group2.Key = "Group_Data";
            ultraGridBand2.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            group1,
            group2});
            ultraGridBand2.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand2.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand2.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand2.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.InterfaceSettingDioGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.InterfaceSettingDioGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.InterfaceSettingDioGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.InterfaceSettingDioGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.InterfaceSettingDioGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.InterfaceSettingDioGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance14.AlphaLevel = ((short)(240));
            appearance14.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.ActiveCellAppearance = appearance14;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Free;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance15.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.CellAppearance = appearance15;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.InterfaceSettingDioGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.InterfaceSettingDioGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.InterfaceSettingDioGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.InterfaceSettingDioGrid.DisplayLayout.UseFixedHeaders = true;
            this.InterfaceSettingDioGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.InterfaceSettingDioGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.InterfaceSettingDioGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.InterfaceSettingDioGrid.Location = new System.Drawing.Point(0, 0);
            this.InterfaceSettingDioGrid.Name = "InterfaceSettingDioGrid";
            this.InterfaceSettingDioGrid.SheetKey = null;
            this.InterfaceSettingDioGrid.Size = new System.Drawing.Size(650, 245);
            this.InterfaceSettingDioGrid.TabIndex = 0;
            this.InterfaceSettingDioGrid.Text = "pulse";
            this.InterfaceSettingDioGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.InterfaceSettingDioGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // DigitalIOViewModelBindingSource
            // 
            this.DigitalIOViewModelBindingSource.DataSource = typeof(Midarel.SFC.Models.DigitalIOViewModel);
            // 
            // DigitalIOGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.InterfaceSettingDioGrid);
            this.Name = "DigitalIOGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.InterfaceSettingDioGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.DigitalIOViewModelBindingSource)).EndInit();
            this.ResumeLayout(false);

        }
        #endregion
    }
}
