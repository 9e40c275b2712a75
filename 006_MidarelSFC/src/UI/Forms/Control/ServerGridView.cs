/*
 * Shows one editable grid row per server setting and keeps those rows consistent with the shared
 * Settings object. SetValue wraps each entry of Settings.ServerSettings in a ServerViewModel,
 * binds the array, autosizes the editable visible columns and then picks the visible columns for
 * the product series. Cell edits pass through Grid_BeforeCellUpdate, which can cancel them, and
 * then Grid_AfterCellUpdate, which renumbers interface addresses, refreshes the enabled state of
 * the address cells and raises the count-changed events and OnEdited. Initialize sets captions,
 * the drop-down list and input limits from Settings.
 */
using Infragistics.Win.UltraWinGrid;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Manager;
using Midarel.SFC.Models;
using Midarel.SFC.Properties;

namespace Midarel.SFC.UI.Forms.Control
{
    public class ServerGridView : AbstractGridView
    {
        private IContainer components;

        private BasicGrid ServerSettingGrid;

        private BindingSource ServerSettingBindingSource;

        public override BasicGrid Grid => ServerSettingGrid;

        /// <summary>
        /// Rows are matched to this array by Row.Index. It falls back to an empty array while the
        /// grid is still bound to the designer's BindingSource instead of the array that SetValue
        /// assigns.
        /// </summary>
        private ServerViewModel[] SourceItems => (this.Grid.DataSource as ServerViewModel[]) ?? new ServerViewModel[0];

        /// <summary>
        /// Raised only after the new count is stored and the interface addresses have been
        /// renumbered.
        /// </summary>
        public event EventHandler TcsNetCountChanged;

        public event EventHandler DigitalIOCountChanged;

        public event EventHandler PulseCountChanged;

        public ServerGridView()
        {
            this.InitializeComponent();
            if (this.Grid != null)
            {
                this.Grid.InitializeRow += Grid_InitializeRow;
                this.Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
                this.Grid.AfterCellUpdate += Grid_AfterCellUpdate;
                // Leaving the grid ends the edit in progress, so a typed value still passes
                // through the Before/AfterCellUpdate handlers.
                this.Grid.LostFocus += delegate
                {
                    this.Grid.PerformAction(UltraGridAction.ExitEditMode);
                };
            }
        }

        private void OnTcsNetCountChanged()
        {
            this.TcsNetCountChanged?.Invoke(this, new EventArgs());
        }

        private void OnDigitalIOCountChanged()
        {
            this.DigitalIOCountChanged?.Invoke(this, new EventArgs());
        }

        private void OnPulseCountChanged()
        {
            this.PulseCountChanged?.Invoke(this, new EventArgs());
        }

        /// <summary>
        /// Runs only on a row's first initialization, not when ReInitialize is set. It copies
        /// IsHidden from the matching view model and sets which address cells are enabled.
        /// EndUpdate sits in finally so painting resumes even after an exception.
        /// </summary>
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                this.Grid.BeginUpdate();
                if (!e.ReInitialize)
                {
                    e.Row.Hidden = this.SourceItems[e.Row.Index].IsHidden;
                    this.SetCellEnabled(e.Row);
                }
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

        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                string key = e.Cell.Column.Key;
                // A new IP address is rejected if another server already has it. The check is
                // skipped while running, with fewer than two servers, or on the touch screen
                // series.
                if (key.IsKeyword("IPAddress"))
                {
                    if (this.IsRunning)
                    {
                        return;
                    }

                    if (base.Settings.ServerSettings.Count < 2 || base.Settings.IsTouchScreenSeries())
                    {
                        return;
                    }

                    if (!base.Settings.ServerSettings.Any((ServerSetting s)
                        => !string.Equals(e.Cell.Value?.ToString(), s.IPAddress) && string.Equals(e.NewValue?.ToString(), s.IPAddress)))
                    {
                        return;
                    }

                    this.ShowMessage(MessageID.CheckServerSameIPAddress, MessageBoxIcon.Exclamation);
                    e.Cancel = true;
                }
                else if (key.IsKeyword("TcsNetCount", "DigitalIOCount", "PulseCount"))
                {
                    // Lowering a count asks for confirmation and cancels unless the user answers
                    // OK. A new value that is not an int counts as 0. For example, changing 4 to 2
                    // prompts, while changing 2 to 4 goes through silently.
                    if ((e.Cell.GetValue(0) > (e.NewValue as int?).GetValueOrDefault()) && (this.ShowConfirmMessage(MessageID.CheckWarningDataLostForChanging, MessageBoxIcon.Question) != DialogResult.OK))
                    {
                        e.Cancel = true;
                        return;
                    }
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
        }

        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                this.Grid.BeginUpdate();
                string key = e.Cell.Column.Key;
                if (key.IsKeyword("TcsNetCount", "DigitalIOCount", "PulseCount"))
                {
                    // This runs after the grid has stored the new count, so the addresses follow
                    // the count as edited.
                    base.Settings.NumberingInterfaceAddress();
                }
                // Separate from the count check above, so a count edit both renumbers addresses
                // and raises its own event.
                if (key.IsKeyword("AddressSettingType"))
                {
                    this.SetCellEnabled(e.Cell.Row);
                }
                else if (key.IsKeyword("TcsNetCount"))
                {
                    this.OnTcsNetCountChanged();
                }
                else if (key.IsKeyword("DigitalIOCount"))
                {
                    this.OnDigitalIOCountChanged();
                }
                else if (key.IsKeyword("PulseCount"))
                {
                    this.OnPulseCountChanged();
                }
            }
            catch (Exception ex)
            {
                this.ShowException(ex);
            }
            finally
            {
                this.Grid.EndUpdate();
                // Raised in finally, so listeners hear about the edit even when a step above
                // threw.
                this.OnEdited(new EventArgs());
            }
        }

        /// <summary>
        /// Runs the base initialization first, then the setup steps that read base.Settings.
        /// </summary>
        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);
            this.InitializeDropDownList();
            this.InitializeHeaderCapction();
            this.InitializeInputLimitValue();
        }

        public override void SetValue()
        {
            base.TryBeginUpdate(delegate
            {
                // The target server's master name is refreshed from the system type before the
                // rows are built.
                base.Settings.TargetServer().MasterName = new CountrySettingManager().GetSystemName(base.Settings.SystemType);
                // Replaces the designer BindingSource with a new view-model array. Binding fires
                // InitializeRow for each row.
                this.Grid.DataSource = (from x in base.Settings.ServerSettings
                                        select new ServerViewModel(x, base.Settings)).ToArray();
                (from c in this.Grid.GetColumns()
                 where !c.Hidden && c.IsAllowEdit()
                 select c).Iterate(delegate (UltraGridColumn c)
                 {
                     // Only columns that are visible and editable at this point are autosized.
                     c.PerformAutoResize(PerformAutoSizeType.None);
                 });
                // Runs last, so the series-specific visibility overrides whatever was visible
                // during binding and resizing.
                this.SetHiddenColumns();
            });
        }

        public void SetHiddenColumns()
        {
            base.TryBeginUpdate(delegate
            {
                // The series tests are checked in this order and the first match wins: touch
                // screen, compliant, BACnet, chiller remote, multi remote, then SDCI. Any other
                // setting yields an empty list.
                IEnumerable<string> source = (!base.Settings.IsTouchScreenSeries()) ? (base.Settings.IsCompliantSeries() ? this.GetVisibleKeysForCompliant() : ((!base.Settings.IsBACnet()) ? (base.Settings.IsChillerRemote() ? this.GetVisibleKeysForChillerRemote() : ((!base.Settings.IsMultiRemote()) ? (base.Settings.IsSDCI() ? this.GetVisibleKeysForWifiControl() : Enumerable.Empty<string>()) : this.GetVisibleKeysForMultiRemote())) : this.GetVisibleKeysForBACnet())) : this.GetVisibleKeysForTouchScreen();
                string[] keys = source.ToArray();
                this.Grid.GetColumns().Iterate(delegate (UltraGridColumn c)
                {
                    // Every column's Hidden flag is overwritten, including the ones hidden in the
                    // designer. A column stays visible only if its key is in the list, so an empty
                    // list hides every column.
                    c.Hidden = !c.Key.IsKeyword(keys);
                });
            });
        }

        private void InitializeDropDownList()
        {
            this.Grid.SetAllValueListHeight();
            // AddressSettingType edits as a drop-down of SettingMethodType values.
            this.Grid.SetValueListType<SettingMethodType>("AddressSettingType");
        }

        private void InitializeHeaderCapction()
        {
            this.Grid.GetColumn("MasterName").Header.Caption = base.GetMessage(MessageID.MasterName);
            // The pulse header names the TCJC on touch screen series and the master otherwise.
            string message = base.Settings.IsTouchScreenSeries() ? base.GetMessage(MessageID.TCJC) : base.GetMessage(MessageID.Master);
            this.Grid.GetColumn("PulseCount").Header.Caption = base.GetMessage(MessageID.NumberOfUnitInfo, message);
            this.Grid.GetColumn("TcsNetCount").Header.Caption = base.GetMessage(MessageID.NumberOfUnitInfo, base.GetMessage(MessageID.Tcs));
            this.Grid.GetColumn("DigitalIOCount").Header.Caption = base.GetMessage(MessageID.NumberOfUnitInfo, base.GetMessage(MessageID.DigitalIO));
        }

        private void InitializeInputLimitValue()
        {
            // On the 512 touch screen, the Digital I/O and pulse counts may go up to 8 instead of
            // the designer limit of 4.
            if (base.Settings.Is512TouchScreen())
            {
                this.Grid.GetColumn("DigitalIOCount").MaxValue = 8;
                this.Grid.GetColumn("PulseCount").MaxValue = 8;
            }
        }

        private void SetCellEnabled(UltraGridRow row)
        {
            // Only applies while the AddressSettingType column is shown, which happens only in the
            // Wi-Fi control layout. During SetValue's rebinding, this reads the Hidden state left
            // by the designer or by the previous SetHiddenColumns.
            if (!this.Grid.GetColumn("AddressSettingType").Hidden)
            {
                // The four address cells are editable only when the address is set manually.
                bool enabled = this.SourceItems[row.Index].AddressSettingType == SettingMethodType.Manual;
                row.Cells["IPAddress"].SetEnabled(enabled);
                row.Cells["SubnetMask"].SetEnabled(enabled);
                row.Cells["DefaultGateway"].SetEnabled(enabled);
                row.Cells["Dns"].SetEnabled(enabled);
            }
        }

        private IEnumerable<string> GetVisibleKeysForTouchScreen()
        {
            IEnumerable<string> enumerable = Enumerable.Empty<string>();
            IEnumerable<string> withoutKeys = Enumerable.Empty<string>();
            enumerable = new string[7]
            {
                "MasterName",
                "IPAddress",
                "SubnetMask",
                "DefaultGateway",
                "TcsNetCount",
                "DigitalIOCount",
                "PulseCount"
            };
            // TcsNetCount is left out when SystemDefault.HideNumberOfRelayInterface holds, so the
            // touch screen layout can show six columns instead of seven.
            withoutKeys = withoutKeys.ConcatOrSelf(SystemDefault.HideNumberOfRelayInterface, "TcsNetCount");
            string[] without = withoutKeys.ToArray();
            // The fixed list is filtered against the excluded keys, keeping the order of the list.
            return enumerable.Where((string k) => !k.IsKeyword(without));
        }

        private IEnumerable<string> GetVisibleKeysForCompliant()
        {
            return new string[6]
            {
                "MasterName",
                "IPAddress",
                "SubnetMask",
                "DefaultGateway",
                "DigitalIOCount",
                "PulseCount"
            };
        }

        private IEnumerable<string> GetVisibleKeysForBACnet()
        {
            IEnumerable<string> enumerable = Enumerable.Empty<string>();
            IEnumerable<string> withoutKeys = Enumerable.Empty<string>();
            enumerable = new string[6]
            {
                "MasterName",
                "IPAddress",
                "SubnetMask",
                "DefaultGateway",
                "TcsNetCount",
                "DigitalIOCount"
            };
            // DigitalIOCount is dropped outside Japan, and TcsNetCount is dropped for BNIF.
            withoutKeys = withoutKeys.ConcatOrSelf(!base.Settings.CountryType.IsJapan(), "DigitalIOCount").ConcatOrSelf(base.Settings.IsBNIF(), "TcsNetCount");
            string[] without = withoutKeys.ToArray();
            return enumerable.Where((string k) => !k.IsKeyword(without));
        }

        private IEnumerable<string> GetVisibleKeysForChillerRemote()
        {
            return new string[4]
            {
                "MasterName",
                "IPAddress",
                "SubnetMask",
                "DefaultGateway"
            };
        }

        private IEnumerable<string> GetVisibleKeysForMultiRemote()
        {
            return new string[5]
            {
                "MasterName",
                "IPAddress",
                "SubnetMask",
                "DefaultGateway",
                "TcsNetCount"
            };
        }

        private IEnumerable<string> GetVisibleKeysForWifiControl()
        {
            // This is the only layout that shows the address-setting method and DNS columns, which
            // is what enables SetCellEnabled.
            return new string[6]
            {
                "MasterName",
                "AddressSettingType",
                "IPAddress",
                "SubnetMask",
                "DefaultGateway",
                "Dns"
            };
        }

        /// <summary>
        /// components owns the designer BindingSource, so disposing it releases that source as
        /// well.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout for the grid. IP-style columns use a masked dotted-quad input, and the
        /// count columns are spin editors limited to 1–12 for TcsNetCount and 0–4 for
        /// DigitalIOCount and PulseCount. The BindingSource, typed to ServerViewModel, provides the
        /// column schema until SetValue binds real data.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand = new Infragistics.Win.UltraWinGrid.UltraGridBand("ServerViewModel", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn = new Infragistics.Win.UltraWinGrid.UltraGridColumn("No");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MasterName");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Name");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AddressSettingType");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IPAddress");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SubnetMask");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DefaultGateway");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TcsNetInterface");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TcsNetCount");
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DigitalIOInterface");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn11 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DigitalIOCount");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn12 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulseInterface");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn13 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulseCount");
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn14 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("BuiltInIOInterface");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn15 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Proxy");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn16 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Dns");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn17 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IsHidden");
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            this.ServerSettingGrid = new Midarel.SFC.UI.Forms.Control.BasicGrid();
            this.ServerSettingBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.ServerSettingGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ServerSettingBindingSource)).BeginInit();
            this.SuspendLayout();
            this.ServerSettingGrid.DataSource = this.ServerSettingBindingSource;
            appearance.BackColor = System.Drawing.SystemColors.AppWorkspace;
            this.ServerSettingGrid.DisplayLayout.Appearance = appearance;
            ultraGridColumn.Header.Editor = null;
            ultraGridColumn.Header.VisiblePosition = 1;
            ultraGridColumn.Hidden = true;
            ultraGridColumn2.CellActivation = Infragistics.Win.UltraWinGrid.Activation.NoEdit;
            appearance2.BackColor = System.Drawing.SystemColors.Control;
            appearance2.BorderColor = System.Drawing.SystemColors.ControlDark;
            appearance2.ForeColorDisabled = System.Drawing.SystemColors.ControlText;
            appearance2.TextHAlignAsString = "Center";
            ultraGridColumn2.CellAppearance = appearance2;
            ultraGridColumn2.Header.Editor = null;
            ultraGridColumn2.Header.Fixed = true;
            ultraGridColumn2.Header.VisiblePosition = 0;
            ultraGridColumn2.MaxWidth = 250;
            ultraGridColumn2.MinWidth = 250;
            ultraGridColumn2.RowLayoutColumnInfo.AllowCellSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.None;
            ultraGridColumn2.RowLayoutColumnInfo.AllowLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.None;
            ultraGridColumn2.Width = 250;
            ultraGridColumn3.Header.Editor = null;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridColumn3.Hidden = true;
            ultraGridColumn4.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridColumn4.Header.Editor = null;
            ultraGridColumn4.Header.VisiblePosition = 3;
            ultraGridColumn4.MinWidth = 90;
            ultraGridColumn4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridColumn4.Width = 100;
            ultraGridColumn5.Header.Editor = null;
            ultraGridColumn5.Header.VisiblePosition = 4;
            ultraGridColumn5.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn5.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn5.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn5.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
            ultraGridColumn5.MinWidth = 90;
            ultraGridColumn5.NullText = "_._._._";
            ultraGridColumn5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn5.Width = 125;
            ultraGridColumn6.Header.Editor = null;
            ultraGridColumn6.Header.VisiblePosition = 5;
            ultraGridColumn6.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn6.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn6.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn6.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
            ultraGridColumn6.MinWidth = 90;
            ultraGridColumn6.NullText = "_._._._";
            ultraGridColumn6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn6.Width = 125;
            ultraGridColumn7.Header.Editor = null;
            ultraGridColumn7.Header.VisiblePosition = 6;
            ultraGridColumn7.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn7.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn7.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn7.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
            ultraGridColumn7.MinWidth = 90;
            ultraGridColumn7.NullText = "_._._._";
            ultraGridColumn7.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn7.Width = 125;
            ultraGridColumn8.Header.Editor = null;
            ultraGridColumn8.Header.VisiblePosition = 7;
            ultraGridColumn8.Hidden = true;
            appearance3.TextHAlignAsString = "Right";
            ultraGridColumn9.CellAppearance = appearance3;
            ultraGridColumn9.Header.Editor = null;
            ultraGridColumn9.Header.VisiblePosition = 8;
            ultraGridColumn9.MaskInput = "nn";
            appearance4.TextHAlignAsString = "Right";
            ultraGridColumn9.MaskLiteralsAppearance = appearance4;
            ultraGridColumn9.MaxValue = 12;
            ultraGridColumn9.MinValue = 1;
            ultraGridColumn9.MinWidth = 140;
            ultraGridColumn9.PromptChar = ' ';
            ultraGridColumn9.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
            ultraGridColumn9.Width = 200;
            ultraGridColumn10.Header.Editor = null;
            ultraGridColumn10.Header.VisiblePosition = 9;
            ultraGridColumn10.Hidden = true;
            appearance5.TextHAlignAsString = "Right";
            ultraGridColumn11.CellAppearance = appearance5;
            ultraGridColumn11.Header.Editor = null;
            ultraGridColumn11.Header.VisiblePosition = 10;
            ultraGridColumn11.MaskInput = "n";
            appearance6.TextHAlignAsString = "Right";
            ultraGridColumn11.MaskLiteralsAppearance = appearance6;
            ultraGridColumn11.MaxValue = 4;
            ultraGridColumn11.MinValue = 0;
            ultraGridColumn11.MinWidth = 140;
            ultraGridColumn11.PromptChar = ' ';
            ultraGridColumn11.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
            ultraGridColumn11.Width = 200;
            ultraGridColumn12.Header.Editor = null;
            ultraGridColumn12.Header.VisiblePosition = 11;
            ultraGridColumn12.Hidden = true;
            appearance7.TextHAlignAsString = "Right";
            ultraGridColumn13.CellAppearance = appearance7;
            ultraGridColumn13.Header.Editor = null;
            ultraGridColumn13.Header.VisiblePosition = 12;
            ultraGridColumn13.MaskInput = "n";
            appearance8.TextHAlignAsString = "Right";
            ultraGridColumn13.MaskLiteralsAppearance = appearance8;
            ultraGridColumn13.MaxValue = 4;
            ultraGridColumn13.MinValue = 0;
            ultraGridColumn13.MinWidth = 140;
            ultraGridColumn13.PromptChar = ' ';
            ultraGridColumn13.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerWithSpin;
            ultraGridColumn13.Width = 200;
            ultraGridColumn14.Header.Editor = null;
            ultraGridColumn14.Header.VisiblePosition = 13;
            ultraGridColumn14.Hidden = true;
            ultraGridColumn15.Header.Editor = null;
            ultraGridColumn15.Header.VisiblePosition = 14;
            ultraGridColumn15.MaxLength = 100;
            ultraGridColumn15.MinWidth = 90;
            ultraGridColumn15.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn15.Width = 120;
            ultraGridColumn16.Header.Editor = null;
            ultraGridColumn16.Header.VisiblePosition = 15;
            ultraGridColumn16.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn16.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn16.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            ultraGridColumn16.MaskInput = "nnn\\.nnn\\.nnn\\.nnn";
            ultraGridColumn16.MinWidth = 90;
            ultraGridColumn16.NullText = "_._._._";
            ultraGridColumn16.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            ultraGridColumn16.Width = 120;
            ultraGridColumn17.Header.Editor = null;
            ultraGridColumn17.Header.VisiblePosition = 16;
            ultraGridColumn17.Hidden = true;
            ultraGridBand.Columns.AddRange(new object[] {
            ultraGridColumn,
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
            ultraGridColumn17});
            ultraGridBand.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            ultraGridBand.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ultraGridBand.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            ultraGridBand.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.ServerSettingGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand);
            this.ServerSettingGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ServerSettingGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.ServerSettingGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.ServerSettingGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.ServerSettingGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance9.AlphaLevel = ((short)(240));
            appearance9.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.ServerSettingGrid.DisplayLayout.Override.ActiveCellAppearance = appearance9;
            this.ServerSettingGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.ServerSettingGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ServerSettingGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.Synchronized;
            this.ServerSettingGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ServerSettingGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance10.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.ServerSettingGrid.DisplayLayout.Override.CellAppearance = appearance10;
            appearance11.TextHAlignAsString = "Left";
            this.ServerSettingGrid.DisplayLayout.Override.EditCellAppearance = appearance11;
            this.ServerSettingGrid.DisplayLayout.Override.FixedHeaderIndicator = Infragistics.Win.UltraWinGrid.FixedHeaderIndicator.Button;
            this.ServerSettingGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.ServerSettingGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.ServerSettingGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.ServerSettingGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.ServerSettingGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ServerSettingGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.ServerSettingGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.ServerSettingGrid.DisplayLayout.RowSelectorImages.ActiveAndDataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ServerSettingGrid.DisplayLayout.RowSelectorImages.ActiveRowImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ServerSettingGrid.DisplayLayout.RowSelectorImages.DataChangedImage = global::Midarel.SFC.Properties.Resources.RowSelectorBlankImage;
            this.ServerSettingGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.ServerSettingGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.ServerSettingGrid.DisplayLayout.UseFixedHeaders = true;
            this.ServerSettingGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.ServerSettingGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.ServerSettingGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.ServerSettingGrid.Location = new System.Drawing.Point(0, 0);
            this.ServerSettingGrid.Name = "ServerSettingGrid";
            this.ServerSettingGrid.SheetKey = null;
            this.ServerSettingGrid.Size = new System.Drawing.Size(650, 245);
            this.ServerSettingGrid.TabIndex = 0;
            this.ServerSettingGrid.Text = "server";
            this.ServerSettingGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDIPlus;
            this.ServerSettingGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            this.ServerSettingBindingSource.DataSource = typeof(Midarel.SFC.Models.ServerViewModel);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.ServerSettingGrid);
            this.Name = "ServerGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.ServerSettingGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ServerSettingBindingSource)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
