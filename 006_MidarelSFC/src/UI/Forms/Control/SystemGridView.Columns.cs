/*
 * Sets up the columns of the system-settings grid: combo value lists from enums and language
 * codes, captions, input limits, which cells can be edited, and per-product lists of visible
 * column keys. InitializeDropDownList builds the language lists first, then attaches the enum
 * lists, then trims or swaps lists depending on the BACnet, new-file-format and prohibit-request
 * flags. UpdateEnabledColumns reads SourceItem and can also write back into it, forcing both
 * Together permissions to NotAllowed. Each GetVisibleKeysFor method returns a candidate key list
 * minus an exclusion list. UpdateDisplayLanguage and ChangeLanguageComboItems both read or write
 * the cells of grid row 0, so that row must exist when they run.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Midarel.SFC;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;
using static System.Linq.Enumerable;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class SystemGridView : AbstractGridView
    {
        /// <summary>
        /// Combo系の選択肢を設定する。
        /// </summary>
        private void InitializeDropDownList()
        {
            // The three language columns get their lists here, before any enum list is attached in
            // the calls below.
            InitializeLanguageLists();
            Grid.SetAllValueListHeight();
            // Each call attaches a value list of the given enum type to the named column.
            // Permissions is shared by many columns. DateTimeFormats is attached to both
            // DateTimeFormat and Key_DayMonthYearFormatPatternType2, which the new-file-format
            // step below relies on.
            Grid.SetValueListType<Midarel.Permissions>("ControllerBuiltInIO");
            Grid.SetValueListType<Midarel.CentralizedControlTypes>("LinkageLockCentralizedControl");
            Grid.SetValueListType<Midarel.DateTimeFormats>("DateTimeFormat");
            Grid.SetValueListType<Midarel.FirstDayOfWeeks>("FirstDayOfWeek");
            Grid.SetValueListType<Midarel.Permissions>("SimpleSettingMode");
            Grid.SetValueListType<Midarel.GroupSettingType>("TouchController128GroupSetting");
            Grid.SetValueListType<Midarel.EnergyMonitorings>("EnergyMonitoring");
            Grid.SetValueListType<Midarel.DivideTypes>("DivideType");
            Grid.SetValueListType<Midarel.Permissions>("FilterSignView");
            Grid.SetValueListType<Midarel.TemperatureIntervals>("TemperatureInterval");
            Grid.SetValueListType<Midarel.TemperatureUnits>("TemperatureUnit");
            Grid.SetValueListType<Midarel.ProcessFunction>("ProcessFireAlarm");
            Grid.SetValueListType<Midarel.ProcessFunction>("ProcessPowerOutage");
            Grid.SetValueListType<Midarel.ProcessFunction>("ProcessPrivatePowerGeneration");
            Grid.SetValueListType<Midarel.ProcessFunction>("ProcessSecurity");
            Grid.SetValueListType<Midarel.ProcessFunction>("ProcessGeneral");
            Grid.SetValueListType<Midarel.ProcessFunction>("ProcessDemand");
            Grid.SetValueListType<Midarel.ReturnMethod>("ReturnMethodFireAlarm");
            Grid.SetValueListType<Midarel.ReturnMethod>("ReturnMethodPowerOutage");
            Grid.SetValueListType<Midarel.Permissions>("TogetherSmartManager");
            Grid.SetValueListType<Midarel.Permissions>("TogetherTouchController");
            Grid.SetValueListType<Midarel.Permissions>("TogetherRemoteMonitoring");
            Grid.SetValueListType<Midarel.TogetherSystemType>("TogetherRemoteMonitoringType");
            Grid.SetValueListType<Midarel.Permissions>("AllowedSchedule");
            Grid.SetValueListType<Midarel.Permissions>("AllowedCalendar");
            Grid.SetValueListType<Midarel.Permissions>("AllowedTrendLogReadRange");
            Grid.SetValueListType<Midarel.Permissions>("AllowedAccumulator");
            Grid.SetValueListType<Midarel.Permissions>("AllowedSubscribeCOV");
            Grid.SetValueListType<Midarel.Permissions>("AllowedCommandFailuerNotice");
            Grid.SetValueListType<Midarel.DecimalSeparator>("DecimalSeparator");
            Grid.SetValueListType<Midarel.Permissions>("AssignAllFlapInGroup");
            Grid.SetValueListType<Midarel.Permissions>("MemoryRefresh");
            Grid.SetValueListType<Midarel.Permissions>("AllowedRefrigerantLeakage");
            Grid.SetValueListType<Midarel.StartModeTypes>("SwitchStartMode");
            Grid.SetValueListType<Midarel.CentralAddressTypes>("SwitchCentralAddress");
            Grid.SetValueListType<Midarel.IndoorConnectionCommandTypes>("SwitchCommandIndoorConnection");
            Grid.SetValueListType<Midarel.AllowedOutputTypes>("AllowedOutputAlertHistory");
            Grid.SetValueListType<Midarel.SettingModeType>("DetailSettingMode");
            Grid.SetValueListType<Midarel.SiteRegionType>("ConnectionSiteRegion");
            Grid.SetValueListType<Midarel.UsageCloudType>("UsageCloud");
            Grid.SetValueListType<Midarel.Permissions>("AllowedDualSetPointSchedule");
            Grid.SetValueListType<Midarel.Permissions>("AllowedMiddleEastESMA");
            Grid.SetValueListType<Midarel.PeakcutConditionType>("PowerPeakcutCondition");
            Grid.SetValueListType<Midarel.PowerMeasurementType>("PowerPeakcutMeasurement");
            Grid.SetValueListType<Midarel.CentralIDType>("CentralID");
            Grid.SetValueListType<Midarel.DeviceInstanceNumberTypes>(Key_BACnetDeviceInstanceNumber);
            Grid.SetValueListType<Midarel.MultiTenantUnitChargeType>("CalcTargetMultiTenantSetting");
            Grid.SetValueListType<Midarel.DateTimeFormats>(Key_DayMonthYearFormatPatternType2);
            Grid.SetValueListType<Midarel.ProhibitRequestTypes>("ProhibitRequest");
            Grid.SetValueListType<Midarel.WhohasService>("WhohasService");
            Grid.SetValueListType<Midarel.Visibility>("DisplayOfSettingGridConnectedDefrost");
            Grid.SetValueListType<Midarel.Permissions>("AllowedDualSetPointSetting");
            Grid.SetValueListType<Midarel.Permissions>("AllowedReliabilityProperty");
            Grid.SetValueListType<Midarel.ViewSetting>("EnergymonitorUnitgraphExtendDisplaySetting");
            Grid.SetValueListType<Midarel.DisplayScope>("EstimatedEerCopDisplayScopeSetting");

            // Only BACnet products trim the temperature-unit choices. Every other product keeps
            // the full enum list.
            if (Settings.IsBACnet())
            {
                // The pattern match skips the step when the column's list is not a ValueList. The
                // filtered items are copied to an array first, because removing items while
                // enumerating the same collection would fail.
                if (Grid.GetColumn("TemperatureUnit").ValueList is ValueList valueList)
                {
                    // BACnet offers Celsius and Fahrenheit only.
                    valueList.ValueListItems.OfType<ValueListItem>()
                        .Where(v => !Equals(v.DataValue, Midarel.TemperatureUnits.Celsius) && !Equals(v.DataValue, Midarel.TemperatureUnits.Fahrenheit))
                        .ToArray()
                        .Iterate(v => valueList.ValueListItems.Remove(v));
                }
            }

            // Under the new setting-file format, the DateTimeFormat column takes its choices from
            // the Key_DayMonthYearFormatPatternType2 column instead of its own enum list.
            if (SystemDefault.AllowNewSettingFileFormat)
            {
                if (Grid.GetColumn(Key_DayMonthYearFormatPatternType2).ValueList is ValueList valuelist2)
                {
                    // The same ValueList instance is assigned, not a copy, so both columns share
                    // one list from now on. Any later change to its items shows in both.
                    Grid.GetColumn("DateTimeFormat").ValueList = valuelist2;
                }
            }

            // 中国・シンガポール工場出荷時は、
            // プロヒビットリクエストに使用するセントラルIDの選択肢を「なし」、「ユニークID」、「シーケンス」に限定する
            if (SystemDefault.AllowProhibitRequest)
            {
                // Only the prohibit-request setup narrows CentralID. Otherwise the column keeps
                // every CentralIDType value.
                if (Grid.GetColumn("CentralID").ValueList is ValueList valueList)
                {
                    // Items are picked from the list built from Midarel.CentralIDType: the first
                    // ("none"), UniqueId and Sequence. They must be read before Clear.
                    var listItem1 = valueList.ValueListItems[0];
                    // First throws InvalidOperationException if UniqueId or Sequence is not in the
                    // list. Index 0 also requires the list to be non-empty.
                    var listItem2 = valueList.ValueListItems.OfType<ValueListItem>().First(v => Equals(v.DataValue, Midarel.CentralIDType.UniqueId));
                    var listItem3 = valueList.ValueListItems.OfType<ValueListItem>().First(v => Equals(v.DataValue, Midarel.CentralIDType.Sequence));
                    // After Clear, the same three item objects are added back in a fixed order:
                    // the first item, then UniqueId, then Sequence. Any other CentralIDType
                    // choices are dropped.
                    valueList.ValueListItems.Clear();
                    valueList.ValueListItems.Add(listItem1);
                    valueList.ValueListItems.Add(listItem2);
                    valueList.ValueListItems.Add(listItem3);
                }
            }
        }

        /// <summary>
        /// The language lists. The designers hold none, so the code file languages (two-letter
        /// codes) and the display languages (culture names) are listed here: Japanese, English and
        /// the languages the settings hold, each shown by the language's English name, so that a
        /// display language and its code file language show the same text.
        /// </summary>
        private void InitializeLanguageLists()
        {
            // Builds one list item per code. The data value is the code, and the display text is
            // the English name of the culture named by the part before the first hyphen. Empty
            // codes are skipped, and duplicates that differ only in case keep their first
            // occurrence.
            ValueList languages(params string[] codes)
            {
                var list = new ValueList();
                // Example: the codes "ja-JP", "en-US", "en-us" become items ("ja-JP", "Japanese")
                // and ("en-US", "English"). GetCultureInfo throws CultureNotFoundException if a
                // saved language is not a known culture name.
                list.ValueListItems.AddRange(codes.Where(c => c.IsNotEmpty()).Distinct(StringComparer.OrdinalIgnoreCase)
                    .Select(c => new ValueListItem(c, CultureInfo.GetCultureInfo(c.Split('-')[0]).EnglishName))
                    .ToArray());
                return list;
            }

            // Display languages are culture names, such as "en-US". The saved display language is
            // added as a third choice when it is not already present.
            Grid.GetColumn("DisplayLanguage").ValueList = languages("ja-JP", "en-US", Settings.SystemSetting.DisplayLanguage);
            // Code file languages are two-letter codes. Because the display text comes from the
            // language part only, "en" and "en-US" both show "English". UpdateDisplayLanguage
            // relies on this to match the two.
            Grid.GetColumn("CodeFileLanguage").ValueList = languages("ja", "en", Settings.SystemSetting.CodeFileLanguage);
            // This column gets its own ValueList instance, with the same items as
            // CodeFileLanguage, so pruning one list later does not change the other.
            Grid.GetColumn(Key_CodeFileAndTreeLanguage).ValueList = languages("ja", "en", Settings.SystemSetting.CodeFileLanguage);
        }

        /// <summary>
        /// 各タッチパネル・BACnetでのみ有効な値。
        /// </summary>
        private void InitializeHeaderCapction()
        {
            // コードファイル使用言語（ツリー表示は連動）
            if (Settings.Is512TouchScreen() || Settings.IsSDCI())
            {
                // On these touch screens, the combined code-file-and-tree column takes over the
                // CodeFileLanguage heading.
                Grid.GetColumn(Key_CodeFileAndTreeLanguage).Header.Caption
                    = Grid.GetColumn("CodeFileLanguage").Header.Caption;
            }

            // ダブルセットポイントスケジュール　表示変更
            if (Settings.Is128TouchScreen())
            {
                // The variable holds the column header, not the column. The suffix is appended
                // with +=, so running this twice would append it twice.
                var column = Grid.GetColumn("AllowedDualSetPointSchedule").Header;
                column.Caption += GetMessage(SFC.MessageID.ParenthesizedInverterOnly);
            }

            // エネルギー量集計
            Grid.GetColumn("EnergyMonitoring").Header.Caption = GetMessage(SFC.MessageID.EnergyMonitoring);

            // コントローラ内蔵IO
            if (Settings.IsCompliantSeries())
            {
                // Replaces the ControllerBuiltInIO heading with a message text, for the compliant
                // series only.
                Grid.GetColumn("ControllerBuiltInIO").Header.Caption
                = GetMessage(SFC.MessageID.brefore001aCheckDigit);
            }
        }

        /// <summary>
        /// itemsサイズが変化したため、最大室内機接続台数を再設定。
        /// 他入力エディタの上限値の設定。
        /// </summary>
        private void InitializeInputLimitValue()
        {
            // The indoor-unit limit is recomputed from the current Settings on every call, so it
            // follows changes to the settings.
            Grid.GetColumn("IndoorUnitCount").MaxValue = ConstUtility.GetMaxIndoor(Settings, false);

            // Summer-time correction is capped by the product default. No minimum is set here.
            Grid.GetColumn("CorrectSummerTime").MaxValue = SystemDefault.MaxSummerTime;
            if (Settings.IsTouchScreenSeries())
            {
                // Only touch-screen products raise the backlight-save minimum to 1. Other products
                // keep whatever minimum the column already has.
                Grid.GetColumn("BackLightSaveCount").MinValue = 1;
            }
        }

        /// <summary>
        /// 各種内容に合わせて有効かどうかを設定する。
        /// </summary>
        private void UpdateEnabledColumns()
        {
            // 簡易設定モードに合わせてエネルギー量集計を更新
            Grid.GetColumn("EnergyMonitoring").SetEnabled(SourceItem.SimpleSettingMode.IsNotAllow());

            // 温度表示単位に合わせて温度呈示間隔・温度小数点表示を更新
            var enabled = (SourceItem.TemperatureUnit != Settings.GetFahrenheit());

            // Both columns are editable only while the unit differs from Settings.GetFahrenheit().
            // Choosing Fahrenheit locks the interval and decimal separator.
            Grid.GetColumn("TemperatureInterval").SetEnabled(enabled);
            Grid.GetColumn("DecimalSeparator").SetEnabled(enabled);

            // TogetherSmartManager={無効／有効} にあわせて
            // TogetherTouchControllerを更新
            // TogetherTouchController={無効／有効} にあわせて
            // TogetherSmartManagerを更新
            Grid.GetColumn("TogetherTouchController").SetEnabled(SourceItem.TogetherSmartManager.IsNotAllow());
            // The two Together columns lock each other. Each one is editable only while the other
            // is not allowed, so if both are allowed, both are locked.
            Grid.GetColumn("TogetherSmartManager").SetEnabled(SourceItem.TogetherTouchController.IsNotAllow());

            // TRタイプ配線方式{無効}にあわせて
            // TR配線時ピーク値測定方法を更新
            Grid.GetColumn("PowerPeakcutMeasurement").SetEnabled(false);

            // エネルギーモニタ機能画面にて、「エネルギー使用料金表示」= {表示しない} の場合、
            // エネルギーモニタ機能、右側ペイン、電力に関するグラフの推定期間EER/推定期間COPの
            // 表示の有無{表示しない/表示する}
            // プロパティを入力不可にする。
            Grid.GetColumn("EstimatedEerCopDisplayScopeSetting")
                .SetEnabled(SourceItem.EnergymonitorUnitgraphExtendDisplaySetting.IsDisplay());

            // デバイスインスタンス番号(※1)が、[{Instance番号設定}にて指定]の場合のみ
            // インスタンス番号を入力可能とする
            Grid.GetColumn(Key_BACnetInstanceNumberSetting)
                .SetEnabled(Settings.BACnetSetting.DeviceInstanceNumber == Midarel.DeviceInstanceNumberTypes.UserSetting);

            // 中国・シンガポール以外で工場出荷時、「コントローラ識別番号」が「ユニークID」以外の場合、
            // Together連携機能の「スマートマネージャ」「タッチコントローラ」
            // →「スマートマネージャ」=「無効」、「タッチコントローラ」=「無効」を設定する
            // 且つ選択肢を無効にする
            if (SystemDefault.AllowCentralID
                && (SourceItem.CentralID != Midarel.CentralIDType.UniqueId))
            {
                // Writes into SourceItem, overriding the user's values. This comes after the
                // mutual-lock lines above, so the later SetEnabled(false) calls decide the final
                // state of both columns.
                SourceItem.TogetherSmartManager = Midarel.Permissions.NotAllowed;
                SourceItem.TogetherTouchController = Midarel.Permissions.NotAllowed;
                Grid.GetColumn("TogetherTouchController").SetEnabled(false);
                Grid.GetColumn("TogetherSmartManager").SetEnabled(false);
            }

            // イベントマネージャ機能
            // 隠し設定モードではない場合、詳細設定モードで
            // 「詳細設定モード」設定に従う。
            if (!IsSecretMode && SystemDefault.DetailSettingMode)
            {
                // Reads the saved Settings value, not SourceItem. EventPriority is editable only
                // when the saved mode is Detail.
                var value = Settings.SystemSetting.DetailSettingMode == Midarel.SettingModeType.Detail;
                Grid.GetColumn("EventPriority").SetEnabled(value);

                // Hidden columns are refreshed only on this path, that is, outside secret mode
                // when the product offers a detail setting mode.
                SetHiddenColumns();
            }
        }

        /// <summary>
        /// コードファイルと表示言語を対応させる。
        /// </summary>
        private void UpdateDisplayLanguage()
        {
            // Only a blank display language is filled in. A language that is already saved is
            // never replaced here.
            if (Settings.SystemSetting.DisplayLanguage.IsNotEmpty())
            {
                return;
            }

            // Despite its name, this variable holds the items of the DisplayLanguage column, whose
            // data values are culture names.
            var codeFileLanguageComboItems = Grid.GetColumn("DisplayLanguage").ValueList as ValueList;
            // Reads the shown text, an English language name, from the first grid row. The grid
            // must have at least one row.
            var selectedLanguageName = Grid.Rows[0].Cells[Key_CodeFileAndTreeLanguage].Text;
            // Takes the first display-language item whose text matches the selected name under
            // IsKeyword, or whose culture name starts with the code file language under
            // IsKeyStart. For example, code "en" matches "en-US". If nothing matches, the current
            // blank value is kept.
            Settings.SystemSetting.DisplayLanguage = codeFileLanguageComboItems.ValueListItems.OfType<Infragistics.Win.ValueListItem>()
                        .FirstOrDefault(v => v.DisplayText.IsKeyword(selectedLanguageName) || ((object)v.DataValue).ToString().IsKeyStart(Settings.SystemSetting.CodeFileLanguage))
                        .GetOrDefault(x => x.DataValue.ToString(), Settings.SystemSetting.DisplayLanguage);
        }

        /// <summary>
        /// 表示列の一覧を返却する
        /// </summary>
        /// <returns>
        /// </returns>
        /// <remarks>
        /// * 専ハタ（DEのみ）用。
        /// </remarks>
        private IEnumerable<string> GetVisibleKeysForTouchScreen()
        {
            // Starts from empty sequences. The touch-screen key list below always replaces keys,
            // and excepts is built up by appending.
            var keys = Empty<string>();
            var excepts = Empty<string>();

            // FilterSignView stays in the visible list but is always read-only on touch screens.
            Grid.GetColumn("FilterSignView").SetEnabled(false);

            // The order of this array is the order in which the keys are returned, because the
            // filter at the end keeps order.
            keys = new[]
                {
                    "BuildingName",
                    "IndoorUnitCount",
                    "DailyReport",
                    "MonthlyReport",
                    "LinkageLockCentralizedControl",
                    "DateTimeFormat",
                    "FirstDayOfWeek",
                    "SimpleSettingMode",
                    "TouchController128GroupSetting",
                    "EnergyMonitoring",
                    "DivideType",
                    "CalcTargetMultiTenantSetting",
                    "FilterSignView",
                    "BackLightSaveCount",
                    "DisplayLanguage",
                    Key_CodeFileAndTreeLanguage,
                    "TemperatureInterval",
                    "TemperatureUnit",
                    "TemperatureGraphDisplayMinimum",
                    "TemperatureGraphDisplayMaximum",
                    "EnergymonitorUnitgraphExtendDisplaySetting",
                    "EstimatedEerCopDisplayScopeSetting",
                    "AllowedDualSetPointSchedule",
                    "DecimalSeparator",
                    "CorrectSummerTime",
                    "AssignAllFlapInGroup",
                    "MemoryRefresh",
                    "AllowedRefrigerantLeakage",
                    "WebRebootTime",
                    "AllowedMiddleEastESMA",
                    "PowerPeakcutCondition",
                    "PowerPeakcutMeasurement",
                    "DisplayOfSettingGridConnectedDefrost",
                    Key_GroupContacts,
                };

            // ConcatOrSelf appends the given keys only when its condition is true. Here, Japan
            // hides the date-format and first-day-of-week columns.
            excepts = excepts.ConcatOrSelf(Settings.CountryType.IsJapan(),
                    "DateTimeFormat",
                    "FirstDayOfWeek");

            // Each link adds keys to hide for one product flag. A key can appear more than once in
            // excepts without changing the result.
            excepts = excepts
                    .ConcatOrSelf(!SystemDefault.AllowSettingGraph, "TemperatureGraphDisplayMinimum", "TemperatureGraphDisplayMaximum")
                    .ConcatOrSelf(!SystemDefault.NeedWebReboot, "WebRebootTime")
                    .ConcatOrSelf(!SystemDefault.AllowMiddleEastESMA, "AllowedMiddleEastESMA")
                    .ConcatOrSelf(!SystemDefault.AllowRefrigerantLeakage, "AllowedRefrigerantLeakage")
                    .ConcatOrSelf(SystemDefault.HideNumberOfIndoor, "IndoorUnitCount")
                    .ConcatOrSelf(SystemDefault.HideBackLightSaveCount, "BackLightSaveCount")
                    .ConcatOrSelf(SystemDefault.HideCodeFileLanguage, Key_CodeFileAndTreeLanguage)
                    .ConcatOrSelf(!SystemDefault.AllowSimpleSettingMode, "SimpleSettingMode")
                    .ConcatOrSelf(!SystemDefault.TccLinkSettingAvailable, "TouchController128GroupSetting")
                    .ConcatOrSelf(!SystemDefault.AllowDualSetPointSchedule, "AllowedDualSetPointSchedule")
                    .ConcatOrSelf(!SystemDefault.AllowDecimalSeparator, "DecimalSeparator")
                    .ConcatOrSelf(SystemDefault.HideReportSettings, "DailyReport", "MonthlyReport")
                    .ConcatOrSelf(!SystemDefault.AllowPeakcutSettings, "PowerPeakcutCondition", "PowerPeakcutMeasurement")
                    .ConcatOrSelf(!SystemDefault.AllowDisplayOfSettingGridConnectedDefrost, "DisplayOfSettingGridConnectedDefrost")
                    .ConcatOrSelf(!IsSecretMode || !SystemDefault.AllowNewSettingFileFormat, "CalcTargetMultiTenantSetting")
                    .ConcatOrSelf(!SystemDefault.AllowEnergymonitorUnitgraphExtendDisplaySetting, "EnergymonitorUnitgraphExtendDisplaySetting", "EstimatedEerCopDisplayScopeSetting");

            // Copies the chained exclusions into an array once, so the lazy filter below does not
            // rebuild the ConcatOrSelf chain for every key.
            var without = excepts.ToArray();  // for extensions-lazy-keepvalue
            // Returns a lazy filter. It is evaluated when the caller enumerates it, against the
            // fixed exclusion array.
            return keys.Where(k => !k.IsKeyword(without));
        }

        /// <summary>
        /// コンプライアンス用の表示列の一覧を返却する
        /// </summary>
        /// <returns>
        /// </returns>
        /// <remarks>
        /// * コンプライアンス,SMS,Seemasのみ用。
        /// </remarks>
        private IEnumerable<string> GetVisibleKeysForCompliant()
        {
            var keys = Empty<string>();
            var except = Empty<string>();

            // Exactly one of the three product branches sets keys. If none applies, keys stays
            // empty and the result is empty.
            if (Settings.IsCompliant())
            {
                // The compliant product lists CodeFileLanguage here, while the other two branches
                // list the combined code-file-and-tree column.
                keys = new[]
                {
                    "BuildingName",
                    "IndoorUnitCount",
                    "DailyReport",
                    "MonthlyReport",
                    "LinkageLockCentralizedControl",
                    "EnergyMonitoring",
                    "DivideType",
                    "CodeFileLanguage",
                    "TemperatureInterval",
                    "TemperatureUnit",
                    Key_GroupContacts,
                };
            }
            else if (Settings.IsSmartBmsManager())
            {
                // This array and the Seemas array below hold the same keys. They differ only in
                // the exclusion each branch adds afterwards.
                keys = new[]
                {
                    "BuildingName",
                    "ControllerBuiltInIO",
                    "IndoorUnitCount",
                    "DailyReport",
                    "MonthlyReport",
                    "LinkageLockCentralizedControl",
                    "DateTimeFormat",
                    "FirstDayOfWeek",
                    "EnergyMonitoring",
                    "DivideType",
                    Key_CodeFileAndTreeLanguage,
                    "TemperatureInterval",
                    "TemperatureUnit",
                    "CorrectSummerTime",
                    "AllowedDualSetPointSchedule",
                    "AllowedMiddleEastESMA",
                    Key_GroupContacts,
                };

                // North America hides ControllerBuiltInIO for this product only.
                except = except.ConcatOrSelf(Settings.CountryType.IsNorthAmerica(),
                    "ControllerBuiltInIO");
            }
            else if (Settings.IsSeemasSeries())
            {
                keys = new[]
                {
                    "BuildingName",
                    "ControllerBuiltInIO",
                    "IndoorUnitCount",
                    "DailyReport",
                    "MonthlyReport",
                    "LinkageLockCentralizedControl",
                    "DateTimeFormat",
                    "FirstDayOfWeek",
                    "EnergyMonitoring",
                    "DivideType",
                    Key_CodeFileAndTreeLanguage,
                    "TemperatureInterval",
                    "TemperatureUnit",
                    "CorrectSummerTime",
                    "AllowedDualSetPointSchedule",
                    "AllowedMiddleEastESMA",
                    Key_GroupContacts,
                };

                // For Seemas, Japan hides the date-format and first-day-of-week columns, as on
                // touch screens.
                except = except.ConcatOrSelf(Settings.CountryType.IsJapan(),
                    "DateTimeFormat",
                    "FirstDayOfWeek");
            }

            // These three exclusions apply whichever branch set the keys. They have no effect on
            // keys that are not in the list.
            except = except.ConcatOrSelf(!SystemDefault.AllowDualSetPointSchedule, "AllowedDualSetPointSchedule");
            except = except.ConcatOrSelf(!SystemDefault.AllowMiddleEastESMA, "AllowedMiddleEastESMA");
            except = except.ConcatOrSelf(!SystemDefault.CorrectSummerTime, "CorrectSummerTime");
            // Fixes the exclusion set before the lazy filter is returned.
            var without = except.ToArray();  // for extensions-lazy-keepvalue
            return keys.Where(k => !k.IsKeyword(without));
        }

        /// <summary>
        /// BACnet用の表示列の一覧を返却する
        /// </summary>
        /// <returns>
        /// </returns>
        private IEnumerable<string> GetVisibleKeysForBACnet()
        {
            // keys stays empty unless one of the two BACnet product checks below holds. Even then,
            // the flag-driven keys added afterwards can still appear.
            var keys = Empty<string>();
            var excepts = Empty<string>();

            // The local server shows the process and return-method columns plus the full set of
            // BACnet service permissions.
            if (Settings.IsBACLocalServer())
            {
                keys = new[]
                {
                    "BuildingName",
                    "IndoorUnitCount",
                    "TemperatureInterval",
                    "TemperatureUnit",
                    "ProcessFireAlarm",
                    "ProcessPowerOutage",
                    "ProcessPrivatePowerGeneration",
                    "ProcessSecurity",
                    "ProcessGeneral",
                    "ProcessDemand",
                    "ReturnMethodFireAlarm",
                    "ReturnMethodPowerOutage",
                    "EventPriority",
                    "TogetherSmartManager",
                    "AllowedSchedule",
                    "AllowedCalendar",
                    "AllowedTrendLogReadRange",
                    "AllowedAccumulator",
                    "AllowedReliabilityProperty",
                    "AllowedSubscribeCOV",
                    "WhohasService",
                    "AllowedCommandFailuerNotice",
                    "DefaultPresentValue",
                    Key_BACnetDeviceInstanceNumber,
                    Key_BACnetInstanceNumberSetting,
                };
            }
            else if (Settings.IsBNIF())
            {
                // Secret mode adds command-failure notice, default present value, central address,
                // indoor-connection command and alert-history output to the normal list.
                if (IsSecretMode)
                {
                    keys = new[]
                    {
                        "BuildingName",
                        "TemperatureInterval",
                        "TemperatureUnit",
                        "AllowedDualSetPointSetting",
                        "EventPriority",
                        "TogetherSmartManager",
                        "TogetherTouchController",
                        "AllowedCommandFailuerNotice",
                        "DefaultPresentValue",
                        Key_BACnetListeningPort,
                        Key_BACnetBroadcastPort,
                        Key_BACnetDeviceInstanceNumber,
                        Key_BACnetInstanceNumberSetting,
                        "DeviceObjectNameSetting",
                        "SwitchStartMode",
                        "SwitchCentralAddress",
                        "SwitchCommandIndoorConnection",
                        "AllowedOutputAlertHistory",
                        "EnabledWindVelocity5Speed",
                        "DetailSettingMode",
                    };
                }
                else
                {
                    // The normal list leaves out the secret-mode-only columns, and its wind-speed
                    // column may be dropped again just below.
                    keys = new[]
                    {
                        "BuildingName",
                        "TemperatureInterval",
                        "TemperatureUnit",
                        "AllowedDualSetPointSetting",
                        "EventPriority",
                        "TogetherSmartManager",
                        "TogetherTouchController",
                        Key_BACnetListeningPort,
                        Key_BACnetBroadcastPort,
                        Key_BACnetDeviceInstanceNumber,
                        Key_BACnetInstanceNumberSetting,
                        "DeviceObjectNameSetting",
                        "SwitchStartMode",
                        "EnabledWindVelocity5Speed",
                        "DetailSettingMode",
                    };

                    // In Simple setting mode, the wind-speed column is removed from the normal
                    // list only. Secret mode always keeps it.
                    if (SourceItem.DetailSettingMode == Midarel.SettingModeType.Simple)
                    {
                        keys = keys.Where(k => !k.IsKeyword("EnabledWindVelocity5Speed"));
                    }
                }
            }

            // These keys are appended after the product branch, so they come last and can appear
            // even when no branch above set any keys.
            keys = keys.ConcatOrSelf(SystemDefault.AllowCentralID,
                "CentralID",
                "BACnetProtocolVersion");
            // ProhibitRequest is appended after the CentralID keys whenever the product allows
            // prohibit requests.
            keys = keys.ConcatOrSelf(SystemDefault.AllowProhibitRequest,
                "ProhibitRequest");
            // WhohasService is appended only for this product. The local server already has it in
            // its fixed list.
            if (Settings.IsBNIF())
            {
                keys = keys.ConcatOrSelf(SystemDefault.AllowWhohasServiceEnabled,
                    "WhohasService");
            }
            if (IsSecretMode)
            {
                // Secret mode makes EventPriority editable whenever this list is built.
                Grid.GetColumn("EventPriority").SetEnabled(true);
            }
            // The protocol version can be shown but is always read-only here.
            Grid.GetColumn("BACnetProtocolVersion").SetEnabled(false);

            // The exclusions are checked after all appends, so an appended key would also be
            // removed if it were listed here.
            excepts = excepts.ConcatOrSelf(!SystemDefault.AllowDualSetpointSetting, "AllowedDualSetPointSetting");
            excepts = excepts.ConcatOrSelf(!SystemDefault.AllowDeviceObjectNameSetting, "DeviceObjectNameSetting");
            var without = excepts.ToArray();  // for extensions-lazy-keepvalue
            return keys.Where(k => !k.IsKeyword(without));
        }

        /// <summary>
        /// チラー盤遠方用の表示列の一覧を返却する
        /// </summary>
        /// <returns>
        /// </returns>
        private IEnumerable<string> GetVisibleKeysForChillerRemote()
        {
            // Chiller remote products show only these two columns, with no exclusions.
            return new[]
            {
                "BuildingName",
                "LocalID",
            };
        }

        /// <summary>
        /// マルチ専用リモコン用の表示列の一覧を返却する
        /// </summary>
        /// <returns>
        /// </returns>
        private IEnumerable<string> GetVisibleKeysForMultiRemote()
        {
            // Multi remote products show a fixed list of five columns, with no flag-driven
            // exclusions.
            return new[]
            {
                "BuildingName",
                "IndoorUnitCount",
                "TogetherSmartManager",
                "TogetherTouchController",
                "LocalID",
            };
        }

        /// <summary>
        /// WiFi遠隔機用の表示列の一覧を返却する
        /// </summary>
        /// <returns>
        /// </returns>
        private IEnumerable<string> GetVisibleKeysForWifiControl()
        {
            // WiFi products show a fixed list of five columns, including the region and cloud
            // choices.
            return new[]
            {
                "BuildingName",
                "IndoorUnitCount",
                Key_CodeFileAndTreeLanguage,
                "ConnectionSiteRegion",
                "UsageCloud",
            };
        }

        /// <summary>
        /// 言語用のコンボの項目を変更する
        /// </summary>
        private void ChangeLanguageComboItems()
        {
            //言語の変更が許可されていない場合は無効
            if (!SystemDefault.AllowChangingLanguage)
            {
                // When language changes are not allowed, all three language lists keep every item
                // built in InitializeLanguageLists.
                return;
            }

            //表示言語のコンボアイテムを変更する
            ChangeLanguageComboItems("DisplayLanguage", Settings.SystemSetting.DisplayLanguage);
            //ツリー表示言語のコンボアイテムを変更する
            ChangeLanguageComboItems("CodeFileLanguage", Settings.SystemSetting.CodeFileLanguage);
            //コードファイル用の言語のコンボアイテムを変更する
            ChangeLanguageComboItems(Key_CodeFileAndTreeLanguage, Settings.SystemSetting.CodeFileLanguage);
        }

        /// <summary>
        /// Prunes one language column's choices to the supported languages, writes the current
        /// language into row 0, and enables the column only when a real choice remains.
        /// </summary>
        private void ChangeLanguageComboItems(string columnKey, string currentLanguage)
        {
            var column = Grid.GetColumn(columnKey);
            // Hidden columns are left untouched, so their lists keep every item.
            if (column.HiddenResolved)
            {
                return; // 不要
            }

            // The DisplayLanguage column is checked against display-language support. The other
            // two columns are checked against code-file language support.
            var comboItems = column.ValueList as ValueList;
            var isDisplay = columnKey.IsKeyword("DisplayLanguage");

            // Items are filtered by the string form of their data value. The copy to an array is
            // needed because the same collection is cleared on the next line.
            var supportedLanguageItems = comboItems.ValueListItems.OfType<Infragistics.Win.ValueListItem>()
                .Where(v => isDisplay ? SystemDefault.IsSupportedDisplayLanguage(((object)v.DataValue).ToString())
                                      : SystemDefault.IsSupportedLanguage(((object)v.DataValue).ToString()))
                .ToArray();   // immediate, operate on ValueList and ValueListItem
            // Clear and re-add keep the surviving items in their original order.
            comboItems.ValueListItems.Clear();
            comboItems.ValueListItems.AddRange(supportedLanguageItems);

            // Sets the cell to the saved language even if that language was pruned from the list.
            Grid.Rows[0].Cells[column].Value = currentLanguage;
            // One or zero remaining choices leave nothing to pick, so the column is enabled only
            // when at least two remain.
            column.SetEnabled(supportedLanguageItems.Length > 1);
        }
    }
}
