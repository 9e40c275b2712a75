/*
 * Presents one system-settings record as a single-row Infragistics grid and keeps that record, the
 * wider Settings object and other screens in step while cells are edited. SetValue binds a
 * one-element array around Settings.SystemSetting, so every later read through SourceItem reaches
 * that same object. InitializeRow copies BACnet and contact values from Settings into unbound
 * cells. BeforeCellUpdate asks for confirmation or rejects input. AfterCellUpdate writes the
 * accepted value back, updates dependent columns and raises the change events that other views
 * subscribe to. Parameter.IsRunning is raised around programmatic cell writes, and most handlers
 * return early on IsRunning.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using ColumnStyle = Infragistics.Win.UltraWinGrid.ColumnStyle;
using Infragistics.Win.UltraWinMaskedEdit;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Manager;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class SystemGridView : AbstractGridView
    {
        /// <summary>
        /// Allowed BACnet port ranges: 47808–47823 and 49152–65535. Port edits outside them are
        /// clamped in AfterCellUpdate.
        /// </summary>
        private const int PortNoMin1 = 47808, PortNoMax1 = 47823, PortNoMin2 = 49152, PortNoMax2 = 65535;
        private const string Key_CodeFileAndTreeLanguage = "CodeFileAndTreeLanguage";
        private const string Key_BACnetListeningPort = "BACnet_ListeningPort";
        private const string Key_BACnetBroadcastPort = "BACnet_BroadcastPort";
        private const string Key_BACnetDeviceInstanceNumber = "BACnet_DeviceInstanceNumber";
        private const string Key_BACnetInstanceNumberSetting = "BACnet_InstanceNumberSetting";
        private const string Key_DayMonthYearFormatPatternType2 = "DayMonthYearFormatPattern_Type2";
        private const string Key_GroupContacts = "Group_Contacts";
        #region Fields
        private BasicGrid SystemGrid;
        /// <summary>
        /// Grid column keys for the ten contact cells. Position i maps to SourceItem.Contacts[i],
        /// so Contact1 is Contacts[0].
        /// </summary>
        private readonly string[] SetContactKeys = new string[] { "Contact1", "Contact2", "Contact3", "Contact4", "Contact5", "Contact6", "Contact7", "Contact8", "Contact9", "Contact10" };
        #endregion

        #region Properties
        public override BasicGrid Grid
        {
            get { return this.SystemGrid; }
        }
        /// <summary>
        /// Row 0 of the bound array. If DataSource is not a SystemSetting array, the fallback
        /// one-element array gives null, so callers need SetValue to have run first.
        /// </summary>
        private SystemSetting SourceItem
        {
            get { return (this.Grid.DataSource as SystemSetting[] ?? new SystemSetting[1])[0]; }
        }
        /// <summary>
        /// Cell text captured when editing starts. BeforeExitEditMode uses it to restore a rejected
        /// device object name, and it is cleared after each cell update.
        /// </summary>
        private string OldActiveCellValue
        {
            get; set;
        }
        #endregion

        #region Constructors
        public SystemGridView()
        {
            this.InitializeComponent();

            // When InitializeComponent produced no grid, no handlers are attached and the control
            // stays inert.
            if (this.Grid == null) return;

            this.Grid.InitializeRow += Grid_InitializeRow;
            this.Grid.BeforeCellUpdate += Grid_BeforeCellUpdate;
            this.Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            this.Grid.BeforeExitEditMode += this.SystemGrid_BeforeExitEditMode;
            this.Grid.AfterExitEditMode += Grid_AfterExitEditMode;
            // Non-string values are stored as an empty string, so a later restore never writes
            // null.
            this.Grid.BeforeEnterEditMode += (sender, e) => { this.OldActiveCellValue = this.Grid.ActiveCell?.Value as string ?? string.Empty; };
            // Leaving the grid forces the active editor out of edit mode, so typed text is
            // committed instead of being left pending.
            this.Grid.LostFocus += (sender, e) => { if (Grid.EditCell is UltraGridCell cell) cell.EditorResolved.PerformAction(UltraGridAction.ExitEditMode); };
        }
        #endregion

        #region Events
        /// <summary>
        /// Raised from AfterCellUpdate so containing forms can rebuild tabs, server settings, group
        /// names, unit displays and similar views.
        /// </summary>
        public event EventHandler VisibleTabPageChanged;
        public event EventHandler ServerSettingChanged;
        public event EventHandler SimpleModeChanged;
        public event EventHandler GroupNameChanged;
        public event EventHandler TemperatureUnitChanged;
        public event EventHandler DetailModeChanged;
        public event EventHandler CentralIDChanged;

        private void OnVisibleTabPageChanged()
        {
            this.VisibleTabPageChanged?.Invoke(this, new EventArgs());
        }
        private void OnServerSettingChanged()
        {
            this.ServerSettingChanged?.Invoke(this, new EventArgs());
        }
        private void OnSimpleModeChanged()
        {
            this.SimpleModeChanged?.Invoke(this, new EventArgs());
        }
        private void OnGroupNameChanged()
        {
            this.GroupNameChanged?.Invoke(this, new EventArgs());
        }
        private void OnTemperatureUnitChanged()
        {
            this.TemperatureUnitChanged?.Invoke(this, new EventArgs());
        }
        private void OnDetailModeChangedChanged()
        {
            this.DetailModeChanged?.Invoke(this, new EventArgs());
        }
        private void OnCentralIDChanged()
        {
            this.CentralIDChanged?.Invoke(this, new EventArgs());
        }
        #endregion



        #region Grid Events
        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                // BeginUpdate comes before the ReInitialize check so the outer finally's EndUpdate
                // is always balanced.
                this.Grid.BeginUpdate();

                // 繰り返し初期化の場合は処理しない
                if (e.ReInitialize) return;

                // The prior flag is kept so nested calls get back their original state rather than
                // a forced false.
                var runningBackup = Parameter.IsRunning;
                try
                {
                    this.UpdateEnabledColumns();
                    // Written before the flag is raised, together with the summer-time clamp,
                    // which caps CorrectSummerTime against SystemDefault.MaxSummerTime.
                    e.Row.Cells[Key_BACnetDeviceInstanceNumber].Value = Settings.BACnetSetting.DeviceInstanceNumber;

                    this.SourceItem.CorrectSummerTime = this.SourceItem.CorrectSummerTime.WithInUpper(this.SystemDefault.MaxSummerTime);
                    Parameter.IsRunning = true;
                    e.Row.Cells[Key_BACnetListeningPort].Value = Settings.BACnetSetting.ListeningPort;
                    e.Row.Cells[Key_BACnetBroadcastPort].Value = Settings.BACnetSetting.BroadcastPort;
                    e.Row.Cells[Key_BACnetInstanceNumberSetting].Value = Settings.BACnetSetting.InstanceNumberSetting;
                    e.Row.Cells[Key_CodeFileAndTreeLanguage].Value = this.SourceItem.CodeFileLanguage;
                    // These cells have no bound property here, so BACnet and contact values are
                    // pushed in from Settings and the source item.
                    this.SetContactKeys.Iterate((key, i) => { e.Row.Cells[key].Value = this.SourceItem.Contacts[i]; });
                }
                finally
                {
                    Parameter.IsRunning = runningBackup;
                }
            }
            catch (Exception err)
            {
                this.ShowException(err);
            }
            finally
            {
                this.Grid.EndUpdate();
            }
        }

        /// <summary>
        /// Runs before a value reaches the source item. Setting e.Cancel keeps the old value, and
        /// branches that return without cancelling accept the edit.
        /// </summary>
        private void Grid_BeforeCellUpdate(object sender, BeforeCellUpdateEventArgs e)
        {
            try
            {
                if (IsRunning) return;

                var key = e.Cell.Column.Key;

                if (key.IsKeyword("BuildingName"))
                {
                    // A null or empty building name is accepted. Only text made entirely of
                    // whitespace, such as "  ", triggers the warning and cancel.
                    if (String.IsNullOrEmpty(e.NewValue?.ToString())) return;
                    if (String.IsNullOrWhiteSpace(e.NewValue?.ToString()))
                    {
                        this.ShowMessage(MessageID.Confirm_ObjectNameNotset, MessageBoxIcon.Warning, e.Cell.Column.Header.Caption);
                        e.Cancel = true;
                        return;
                    }
                }
                else if (key.IsKeyword("SimpleSettingMode"))
                {
                    // The source item still holds the pre-edit mode, so the prompt is chosen from
                    // the value being left.
                    var confirmMessageID = this.SourceItem.SimpleSettingMode.IsAllow() ? MessageID.Confirm_SimpleSettingSave : MessageID.Confirm_SimpleSettingRelease;
                    if (ShowConfirmMessage(confirmMessageID, MessageBoxIcon.Question) != DialogResult.OK)
                    {
                        e.Cancel = true;
                    }
                }
                else if (key.IsKeyword("TouchController128GroupSetting"))
                {
                    if (ShowConfirmMessage(MessageID.Confirm_TouchController128GroupSetting, MessageBoxIcon.Question) != DialogResult.OK)
                    {
                        e.Cancel = true;
                    }
                }
                else if (key.IsKeyword("DisplayLanguage"))
                {
                    if (Settings.IsTouchScreenSeries())
                    {
                        // When CheckZoneName returns true the change goes through without a
                        // prompt.
                        if (new DefineManager().CheckZoneName(this.Settings)) return;

                        if (ShowConfirmMessage(MessageID.Confirm_ChangeEntryLanguage, MessageBoxIcon.Question) != DialogResult.OK)　// 本当にグループ名変更の国語データを使用するか
                        {
                            e.Cancel = true;
                        }
                    }
                }
                else if (key.IsKeyword(Key_CodeFileAndTreeLanguage))
                {
                    if (Settings.IsSmartManagerSeries())
                    {
                        if (new DefineManager().CheckZoneName(this.Settings)) return;

                        if (ShowConfirmMessage(MessageID.Confirm_ChangeEntryLanguage, MessageBoxIcon.Question) != DialogResult.OK)　// 本当にグループ名変更の国語データを使用するか
                        {
                            e.Cancel = true;
                        }
                    }
                }
                else if (key.IsKeyword("DetailSettingMode"))
                {
                    // Prompts only for a Simple to Detail change. If either value is not a
                    // SettingModeType, the skip checks do not apply and the prompt is shown.
                    if (IsSecretMode) return;
                    if (e.NewValue is SettingModeType && (SettingModeType)e.NewValue != SettingModeType.Detail) return;
                    if (e.Cell.Value is SettingModeType && (SettingModeType)e.Cell.Value != SettingModeType.Simple) return;

                    if (ShowConfirmMessage(MessageID.Confirm_DetailSettingSave, MessageBoxIcon.Question) != DialogResult.OK)
                    {
                        e.Cancel = true;
                    }
                }
                else if (key.IsKeyword("PowerPeakcutCondition"))
                {
                    // A missing value reads as Calendar, so the prompt appears only when the
                    // condition currently being left is Demand.
                    if (e.Cell.GetValue(PeakcutConditionType.Calendar) == PeakcutConditionType.Demand
                        && ShowConfirmMessage(MessageID.Confirm_PeakcutConditionChange, MessageBoxIcon.Question) != DialogResult.OK)
                    {
                        e.Cancel = true;
                    }
                }
            }
            catch (Exception err)
            {
                this.ShowException(err);
            }
        }

        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                // Every branch runs inside BeginUpdate/EndUpdate, and the finally also clears the
                // saved old value and raises OnEdited, even when a branch returns early or throws.
                this.Grid.BeginUpdate();

                var key = e.Cell.Column.Key;
                if (key.IsKeyword("BuildingName"))　// ビル名変更時、ゾーン名も変更する
                {
                    // The zone name follows the building name by copying the committed source
                    // value.
                    this.Settings.ZoneSetting.Name = this.SourceItem.BuildingName;
                }
                else if (key.IsKeyword("ControllerBuiltInIO"))
                {
                    this.OnServerSettingChanged();
                }
                else if (key.IsKeyword("SimpleSettingMode"))
                {
                    // Column enablement is recalculated first so the disabled check below sees the
                    // new mode.
                    this.UpdateEnabledColumns();

                    // 保存時も簡易設定值で使われる電力会社設定は使用不可なので、早期に使用不可にする
                    if (Grid.GetColumn("EnergyMonitoring").IsDisabled())
                    {
                        this.SourceItem.EnergyMonitoring = EnergyMonitorings.Void;
                    }

                    this.OnSimpleModeChanged();
                }
                else if (key.IsKeyword("TouchController128GroupSetting"))
                {
                    // Replaces the whole TCC link setting with the default for the chosen group
                    // setting.
                    this.Settings.TccLinkSetting = this.SystemDefault.GetTccLinkSetting(SourceItem.TouchController128GroupSetting);
                }
                else if (key.IsKeyword("DisplayLanguage"))
                {
                    if (IsRunning) return;
                    if (Settings.IsTouchScreenSeries())
                    {
                        this.OnGroupNameChanged();
                        this.ChangeSameLanguage();
                    }
                }
                else if (key.IsKeyword(Key_CodeFileAndTreeLanguage))
                {
                    if (IsRunning) return;
                    // The cell is unbound, so the chosen value is copied into the source item by
                    // hand.
                    this.SourceItem.CodeFileLanguage = e.Cell.Value.ToString();

                    if (Settings.IsSmartManagerSeries())
                    {
                        this.OnGroupNameChanged();
                    }
                }
                else if (key.IsKeyword("TemperatureUnit"))
                {
                    this.UpdateEnabledColumns();
                    // Fahrenheit forces a one-degree interval and a comma separator before
                    // listeners are notified.
                    if (this.SourceItem.TemperatureUnit == Settings.GetFahrenheit())
                    {
                        this.SourceItem.TemperatureInterval = TemperatureIntervals.One;
                        this.SourceItem.DecimalSeparator = DecimalSeparator.Comma;
                    }
                    this.OnTemperatureUnitChanged();

                    // グラフ表示温度範囲自動切替は設定許可がある場合に適用
                    if (this.SystemDefault.AllowSettingGraph && !IsRunning)
                    {
                        this.SourceItem.TemperatureGraphDisplayMinimum = TemperatureUtility.GetGraphDisplayMinimum(this.SourceItem.TemperatureUnit, this.SystemDefault);
                        this.SourceItem.TemperatureGraphDisplayMaximum = TemperatureUtility.GetGraphDisplayMaximum(this.SourceItem.TemperatureUnit, this.SystemDefault);
                    }
                }
                else if (key.IsKeyword("EventPriority"))
                {
                    if (IsRunning) return;
                    if (ShowConfirmMessage(MessageID.Confirm_EventPriorityChange, MessageBoxIcon.Question) == DialogResult.OK)
                    {
                        // On OK the new priority is copied to every object in
                        // ControlCommunicationSetting. On cancel only the system value changes.
                        this.Settings.ControlCommunicationSetting.Objects.Iterate(obj => obj.EventPriority = this.SourceItem.EventPriority);
                    }
                }
                else if (key.IsKeyword("CentralID"))
                {
                    this.UpdateEnabledColumns();
                    this.OnCentralIDChanged();
                }
                else if (key.IsKeyword(new[] { Key_BACnetListeningPort, Key_BACnetBroadcastPort }))
                {
                    if (IsRunning) return;
                    // Raw mask text is parsed, and a parse failure leaves 0, which the clamp below
                    // lifts to 47808 outside secret mode.
                    int.TryParse(e.Cell.GetText(MaskMode.Raw), out int number);
                    // シークレット設定は範囲外入力チェックを行わない。通信試験で実機と同様のものを作るときに邪魔になる
                    if (!IsSecretMode)
                    {
                        // Example: 48000 lies in the gap; 48000-47823=177 and 49152-48000=1152, so
                        // it snaps to 47823, while 49000 (1177 vs 152) snaps to 49152. Ties go to
                        // 47823.
                        if (number < PortNoMin1)
                        {
                            number = PortNoMin1;
                        }
                        else if (PortNoMax1 <= number && number <= PortNoMin2)
                        {
                            number = (number - PortNoMax1 <= PortNoMin2 - number) ? PortNoMax1 : PortNoMin2;
                        }
                        else if (PortNoMax2 < number)
                        {
                            number = PortNoMax2;
                        }
                        // The clamped number is written back with Parameter.IsRunning raised and
                        // reset to false afterwards, even on exception.
                        try
                        {
                            Parameter.IsRunning = true;
                            e.Cell.Value = number;
                        }
                        finally
                        {
                            Parameter.IsRunning = false;
                        }
                    }
                    // The column key suffix decides which BACnet port property receives the
                    // number.
                    if (e.Cell.Column.Key.IsKeyEnd("ListeningPort"))
                    {
                        Settings.BACnetSetting.ListeningPort = number;
                    }
                    else
                    {
                        Settings.BACnetSetting.BroadcastPort = number;
                    }
                }
                else if (key.IsKeyword(Key_BACnetInstanceNumberSetting))
                {
                    if (IsRunning) return;
                    int.TryParse(e.Cell.GetText(MaskMode.Raw), out int number);
                    Settings.BACnetSetting.InstanceNumberSetting = number;
                }
                else if (key.IsKeyword(Key_BACnetDeviceInstanceNumber))
                {
                    if (IsRunning) return;
                    // An unparsable value leaves the enum's default and stores it.
                    Enum.TryParse(e.Cell.GetValue<string>(null), out DeviceInstanceNumberTypes deviceInstanceNumberType);
                    Settings.BACnetSetting.DeviceInstanceNumber = deviceInstanceNumberType;
                    this.UpdateEnabledColumns();

                    // The enabled state is read after UpdateEnabledColumns, so a now-disabled
                    // instance number is reset to 0 in both Settings and the cell.
                    var column = this.Grid.GetColumn(Key_BACnetInstanceNumberSetting);
                    if (column.IsDisabled())
                    {
                        Settings.BACnetSetting.InstanceNumberSetting = 0;
                        e.Cell.Row.Cells[column].Value = 0;
                    }
                }
                else if (key.IsKeyword("DetailSettingMode"))
                {
                    if (IsRunning) return;
                    // Follow-up only when the product default allows detail mode and secret mode
                    // is off. Otherwise the new value is kept without a refresh.
                    if (this.SystemDefault.DetailSettingMode && !IsSecretMode)
                    {
                        this.UpdateEnabledColumns();
                        this.OnDetailModeChangedChanged();
                    }
                }
                else if (key.IsKeyword("PowerPeakcutCondition")) // タブ表示設定が変わるタイミングでタブの表示/非表示切替を通知
                {
                    this.UpdateEnabledColumns();
                    // Peakcut settings are re-initialised before the tab-visibility event so
                    // listeners see the rebuilt state.
                    this.Settings.InitializePeakcutSetting();
                    this.OnVisibleTabPageChanged();
                }
                else if (key.IsKeywords("TogetherSmartManager", "TogetherTouchController", "EnergymonitorUnitgraphExtendDisplaySetting")) // 紐付け選択：紐付け先によってグループの表示項目が変わるため再構成
                {
                    this.UpdateEnabledColumns();
                }
                else if (key.IsKeyword(this.SetContactKeys))
                {
                    if (IsRunning) return;
                    // The number is taken from the key, e.g. "Contact10" gives 10 and slot
                    // Contacts[9].
                    int.TryParse(key.Replace("Contact", ""), out int index);
                    this.SourceItem.Contacts[index - 1] = e.Cell.Value?.ToString();
                }
            }
            catch (Exception err)
            {
                this.ShowException(err);
            }
            finally
            {
                this.Grid.EndUpdate();
                this.OldActiveCellValue = string.Empty;
                // Raised after every update, including failed ones, so the host can mark the
                // settings as edited.
                this.OnEdited(new EventArgs());
            }
        }

        /// <summary>
        /// Only DeviceObjectNameSetting is validated here. Every other column is passed to
        /// Grid_BeforeExitEditMode.
        /// </summary>
        private void SystemGrid_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
        {
            try
            {
                var key = this.Grid.ActiveCell.Column.Key;
                if (!key.IsKeyword("DeviceObjectNameSetting"))
                {
                    Grid_BeforeExitEditMode(sender, e);
                    return;
                }

                if (!StringUtility.ValidateDeviceObjectNameSettingCharacter(this.Grid.ActiveCell?.Text))
                {
                    // OK cancels the exit so the user keeps editing. Any other answer swaps the
                    // editor text back to the value captured when editing began.
                    if (ShowConfirmMessage(MessageID.Confirm_DeviceObjectDefaultUse, MessageBoxIcon.Question) == DialogResult.OK)
                    {
                        // 全角文字あり > 編集キャンセル
                        e.Cancel = true;
                    }
                    else
                    {
                        // 全角文字あり > 元の値に戻す
                        this.Grid.ActiveCell.EditorResolved.Value = this.OldActiveCellValue;
                    }
                }
            }
            catch (Exception err)
            {
                this.ShowException(err);
            }
        }

        private void Grid_AfterExitEditMode(object sender, EventArgs e)
        {
            try
            {
                var cell = Grid.ActiveCell;
                // Length correction applies only to plain edit-style cells. Other styles and a
                // missing active cell are skipped.
                if (cell?.StyleResolved != ColumnStyle.Edit) return;

                // 編集完了時に入力文字数制限数を超えている場合はパターンに合わせて補正する
                Grid.CorrectTextLength();
            }
            catch (Exception err)
            {
                this.ShowException(err);
            }
        }
        #endregion

        #region Initialize
        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            // Base initialisation runs first, which supplies the Settings and SystemDefault used
            // by the setup steps below.
            base.Initialize(message, parameter, settings);

            this.InitializeDropDownList();
            this.InitializeHeaderCapction();
            this.InitializeInputLimitValue();

            // The LocalID mask is replaced only when the product default supplies a non-empty
            // pattern.
            if (StringExtensions.IsNotEmpty(this.SystemDefault.LocalIDMaskPattern, false))
            {
                Grid.GetColumn("LocalID").MaskInput = this.SystemDefault.LocalIDMaskPattern;
            }
        }
        #endregion

        #region SetValue
        public override void SetValue()
        {
            TryBeginUpdate(() =>
            {
                // The grid binds to a one-element array holding the live SystemSetting, which is
                // why SourceItem reads index 0.
                this.Grid.DataSource = new SystemSetting[] { this.Settings.SystemSetting };
                this.UpdateDisplayLanguage();
                this.ChangeLanguageComboItems();

                this.SetInputMaxLength("BuildingName");
                this.SetInputMaxLength("DeviceObjectNameSetting");
                // All contact cells share the single "Contacts" length limit.
                this.SetContactKeys.Iterate(key => { this.SetInputMaxLength(key, "Contacts"); });
                // Column visibility runs last, after the data source and combos are in place.
                this.SetHiddenColumns();
            });
        }
        #endregion
        public void SetHiddenColumns()
        {
            TryBeginUpdate(() =>
            {
                // The first matching series wins, in this order. If none match, the list is empty
                // and only the contact columns stay visible.
                IEnumerable<string> visibleKeys = Settings.IsTouchScreenSeries() ? GetVisibleKeysForTouchScreen()
                    : Settings.IsCompliantSeries() ? GetVisibleKeysForCompliant()
                    : Settings.IsBACnet() ? GetVisibleKeysForBACnet()
                    : Settings.IsChillerRemote() ? GetVisibleKeysForChillerRemote()
                    : Settings.IsMultiRemote() ? GetVisibleKeysForMultiRemote()
                    : Settings.IsSDCI() ? GetVisibleKeysForWifiControl()
                    : Enumerable.Empty<string>();
                // Contact keys are always added, so contact columns are never hidden by the step
                // below.
                var keys = visibleKeys.Concat(this.SetContactKeys).ToArray();

                Grid.GetColumns().Iterate(c => c.Hidden = !c.Key.IsKeyword(keys));
                // The contacts group is shown only when a series list contains the group key
                // itself.
                Grid.GetGroup(Key_GroupContacts).Hidden = !Key_GroupContacts.IsKeyword(keys);
                // Visible columns are stacked two layout units apart below the header, e.g. the
                // third key gets OriginY 2+2*2=6. The group key is skipped because it is not a
                // column.
                visibleKeys.Where(x => !x.IsKeyword(Key_GroupContacts)).Iterate((x, i) => { Grid.GetColumn(x).RowLayoutColumnInfo.OriginY = 2 + i * 2; }); // 2 is header line
            });
        }

        public void ChangeSameLanguage()
        {
            // Reads the display text of the chosen language, not its stored value, to match it
            // against the other combo's captions.
            var selectedLanguageName = this.Grid.Rows[0].Cells["DisplayLanguage"].Text;
            var valueList = this.Grid.GetColumn(Key_CodeFileAndTreeLanguage).ValueList as ValueList;
            // Takes the value of the first code-file language item whose caption matches. When
            // none matches, the current CodeFileLanguage is kept.
            this.Settings.SystemSetting.CodeFileLanguage = valueList.ValueListItems.OfType<ValueListItem>().FirstOrDefault(v => v.DisplayText.IsKeyword(selectedLanguageName)).GetOrDefault(x => x.DataValue.ToString(), this.Settings.SystemSetting.CodeFileLanguage);
            // Writes the result to the unbound cell so the grid shows what was stored in Settings.
            this.Grid.Rows[0].Cells[Key_CodeFileAndTreeLanguage].Value = this.Settings.SystemSetting.CodeFileLanguage;
        }
    }
}
