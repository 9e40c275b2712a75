/*
 * Shows the target server's interface relay addresses in a grid where only the Address cell can be
 * edited. SetValue joins the TCS-NET, pulse and digital I/O interface lists, in that order, into
 * one AddressViewModel array and uses it as the grid's data source. SetHiddenRelays then hides
 * rows past each type's count. While a row is initialized its Address cell gets a numeric editor
 * chosen by type. An address edit is checked for a duplicate within the same type, then triggers
 * renumbering and a type-specific change event, with BeforeAddress carrying the old value from the
 * before-update handler to the after-update handler.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class AddressGridView : AbstractGridView
    {
        public override BasicGrid Grid => InterfaceAddressGrid;

        /// <summary>
        /// Grid row indexes map straight onto this array because the array is the data source; any
        /// other data source yields an empty array, so indexing it throws and the handlers' catch
        /// blocks report the error.
        /// </summary>
        private AddressViewModel[] SourceItems => Grid.DataSource as AddressViewModel[] ?? new AddressViewModel[] { };

        /// <summary>
        /// Set in Grid_BeforeCellUpdate, read in Grid_AfterCellUpdate to build the TCS-NET change
        /// arguments, and reset to 0 in that handler's finally block.
        /// </summary>
        private int BeforeAddress { get; set; }

        /// <summary>
        /// Carries the old and new address; the digital I/O and pulse events carry no data.
        /// </summary>
        public event DataChangedHandler<int> TcsNetAddressChanged;

        public event EventHandler DigitalIOAddressChanged;

        public event EventHandler PulseAddressChanged;

        private void OnTcsNetAddressChanged(DataChangedEventArgs<int> e)
        {
            TcsNetAddressChanged?.Invoke(this, e);
        }

        private void OnDigitalIOAddressChanged()
        {
            DigitalIOAddressChanged?.Invoke(this, new EventArgs());
        }

        private void OnPulseAddressChanged()
        {
            PulseAddressChanged?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public AddressGridView()
        {
            InitializeComponent();
            if (Grid == null)
            {
                return;
            }

            Grid.InitializeRow += Grid_InitializeRow;
            Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
            Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            // Leaving edit mode on focus loss keeps a cell from staying in edit mode after the
            // user moves to another control.
            Grid.LostFocus += (_, __) => Grid.PerformAction(UltraGridAction.ExitEditMode);
        }

        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                Grid.BeginUpdate();

                // Only the first initialization assigns the editor; the finally block still calls
                // EndUpdate, so the BeginUpdate above stays balanced.
                if (e.ReInitialize) { return; }

                var item = SourceItems[e.Row.Index];
                // Digital I/O rows accept 1–4, pulse rows 1–4, and all other rows 1–12, with 8
                // replacing 4 on the 512 touch screen; the cast gives the conditional chain a
                // common type.
                e.Row.Cells[nameof(item.Address)].EditorComponent = item.IsDigitalIO ? DigitalIoNumericEditor : // 接点ユニット入力
                                                                    item.IsPulse ? PulseNumericEditor : // パルスユニット入力
                                                                    (Component)TscNetNumericEditor; // TCS-NET用統一操作卓入力
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }

        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                if (!e.Cell.Column.Key.IsKeyword(nameof(AddressViewModel.Address))) { return; }

                // 値変更前のアドレスを記録
                BeforeAddress = Convert.ToInt32(e.Cell.Value);

                // A value that is not an int, or 0, skips the duplicate check, so several rows may
                // hold 0.
                if (!(e.NewValue is int newAddress) || newAddress == 0) { return; }

                // If a TCS-NET row already has 3, setting another TCS-NET row to 3 is cancelled,
                // while setting a pulse row to 3 passes because the types differ.
                var item = SourceItems[e.Cell.Row.Index];
                // 同区分同アドレス設定済みチェック
                if (Grid.GetDataRows(true)
                        .Select(r => new { Row = r, Data = SourceItems[r.Index] })
                        .Any(x => !x.Row.Equals(e.Cell.Row) && x.Data.Type == item.Type && x.Data.Address == newAddress))
                {
                    ShowMessage(MessageID.頭文字操作卓遠隔リレー制御装置の同区分_同アドレスは設定済みです, MessageBoxIcon.Warning);
                    // Cancelling keeps the old cell value, and the after-update handler then does
                    // not run for this edit.
                    e.Cancel = true;
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
        }

        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                Grid.BeginUpdate();

                if (!e.Cell.Column.Key.IsKeyword(nameof(AddressViewModel.Address))) { return; }

                // Hidden rows skip renumbering and events, but the finally block still raises
                // Edited and clears BeforeAddress.
                if (e.Cell.Row.HiddenResolved) { return; }

                // アドレス採番を実行
                Settings.NumberingInterfaceAddress();

                // When IsRunning is set, renumbering still happens but no change event is raised.
                if (IsRunning) { return; }

                var item = SourceItems[e.Cell.Row.Index];
                // The flags are tested in order, so the first matching flag decides which event is
                // raised.
                if (item.IsTcsNet)
                {
                    // TCS-NET用統一操作卓アドレス採番
                    OnTcsNetAddressChanged(new DataChangedEventArgs<int>(BeforeAddress, item.Address));
                }
                else if (item.IsDigitalIO)
                {
                    // 接点ユニットアドレス採番
                    OnDigitalIOAddressChanged();
                }
                else if (item.IsPulse)
                {
                    // パルスユニットアドレス採番
                    OnPulseAddressChanged();
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
                // Raised after every cell update, including edits to columns other than Address.
                OnEdited(new EventArgs());
                BeforeAddress = 0;
            }
        }

        public override void Initialize(VALRIVIA.Framework.UI.Forms.Control.MessageManager message, Entity.Parameter parameter, Midarel.Entity.Settings settings)
        {
            base.Initialize(message, parameter, settings);
            InitializeDropDownList();
            InitializeInputLimitValue();
        }

        public override void SetValue()
        {
            TryBeginUpdate(() =>
            {
                // Each view model receives its index within its own list, not within the combined
                // array: with 2 TCS-NET and 3 pulse interfaces, the pulse rows have indexes 0–2 at
                // array positions 2–4.
                var server = Settings.TargetServer();
                // リレーINTFのインスタンスを変換
                // Tcs-Net、パルスのリストの次に接点のリストが連結する
                Grid.DataSource = server.TcsNetInterface
                                        .Select((r, i) => new AddressViewModel(r, AddressViewModel.InterfaceType.TcsNet, i, server.MasterName))
                                        .Concat(Settings.ServerPulseInterface()
                                                        .Select((r, i) => new AddressViewModel(r, AddressViewModel.InterfaceType.Pulse, i, server.MasterName)))
                                        .Concat(server.DigitalIOInterface
                                                        .Select((r, i) => new AddressViewModel(r, AddressViewModel.InterfaceType.DigitalIO, i, server.MasterName)))
                                        .ToArray();
                // Must follow the data-source assignment, because the visible rows depend on the
                // new items.
                SetHiddenRelays();
            });
        }

        public void SetHiddenRelays()
        {
            TryBeginUpdate(() =>
            {
                // 使用しないリレーの非表示を設定
                Grid.GetDataRows(false)
                    .Select(r => new { Row = r, Data = SourceItems[r.Index] })
                    .Iterate(x =>
                    {
                        // A row stays visible while its per-type index is below its type's count;
                        // with PulseCount 2, pulse indexes 0 and 1 show and 2 is hidden.
                        var limit = (x.Data.IsDigitalIO) ? Settings.TargetServer().DigitalIOCount :
                                    (x.Data.IsPulse) ? Settings.TargetServer().PulseCount :
                                                       Settings.TargetServer().TcsNetCount;
                        // In secret mode with BNIF selected, every pulse row is hidden.
                        if (IsSecretMode && Settings.IsBNIF() && x.Data.IsPulse)
                        {
                            // BNIF選択時はパルスの採番不要(表示もなし)
                            limit = 0;
                        }

                        if (x.Data.IsTcsNet)
                        {
                            // Every TCS-NET row is hidden for the 128 touch screen or the
                            // compliant series.
                            if (Settings.Is128TouchScreen() || Settings.IsCompliantSeries())
                            {
                                limit = 0;
                            }
                        }

                        x.Row.Hidden = (x.Data.Index >= limit);
                    });
            });
        }

        private void InitializeDropDownList()
        {
            Grid.SetAllValueListHeight();
            Grid.SetValueListType<AddressViewModel.InterfaceType>(nameof(AddressViewModel.Type));
            // The Pulse entry of the Type drop-down is renamed to the touch screen or image
            // monitor label, depending on the series.
            var name = (Settings.IsTouchScreenSeries()) ? GetMessage(MessageID.タッチスクリーン) : GetMessage(MessageID.画像モニタ);
            ((Grid.GetColumn(nameof(AddressViewModel.Type))
                    .ValueList as ValueList).ValueListItems.OfType<ValueListItem>()
                    .FirstOrDefault(v => (AddressViewModel.InterfaceType)v.DataValue == AddressViewModel.InterfaceType.Pulse))
                    .DisplayText = name;
        }

        private void InitializeInputLimitValue()
        {
            if (Settings.Is512TouchScreen())
            {
                // Only the digital I/O and pulse editors change; the TCS-NET editor keeps its
                // maximum of 12.
                DigitalIoNumericEditor.MaxValue = PulseNumericEditor.MaxValue = 8;
            }
        }
    }
}
