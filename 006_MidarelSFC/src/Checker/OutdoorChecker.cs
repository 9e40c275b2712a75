/*
 * Validates the outdoor-unit grid and, as a side effect, fills in missing local serial numbers.
 * InputCheck picks a sequence of checks by system type. Each sequence first numbers units whose
 * LocalSerialNo is 0, then runs count limits and per-row checks. Every check reports a problem by
 * throwing InadequateInputGridException with the grid, a column and a row, so the first failure
 * ends the run. Row data comes from the grid view's row models; limits come from ConstUtility and
 * SystemDefault, and counts from Settings.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Infragistics.Win.UltraWinGrid;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Checker
{
    /// <summary>
    /// 屋外機入力チェッククラス
    /// </summary>
    public class OutdoorChecker : AbstractChecker
    {
        /// <summary>
        /// Model catalogue that CheckAllOutdoor uses to confirm each unit's type and capacity
        /// number resolve to an outdoor capacity.
        /// </summary>
        protected EquipmentEntity Equipment { get; }
        /// <summary>
        /// Hides the base property with a cast, so a checker built with any other grid view type
        /// throws InvalidCastException on every access.
        /// </summary>
        protected new OutdoorGridView GridView => (OutdoorGridView)base.GridView;

        /// <summary>自設定</summary>
        private int MainServerNo => Settings.TargetServer().No;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="gridView"></param>
        /// <param name="settings"></param>
        public OutdoorChecker(AbstractGridView gridView, Settings settings, EquipmentEntity equipment) : base(gridView, settings)
        {
            Equipment = equipment;
        }

        /// <summary>
        /// 入力チェック
        /// </summary>
        public override void InputCheck()
        {
            // Every branch runs numbering first, so units still at LocalSerialNo 0 get numbers
            // before CheckAllOutdoor compares them. Two units left at 0 on one server would be
            // reported as duplicates (E00292). A system type that matches no branch gets no check.
            if (Settings.IsTouchScreenSeries())
            {
                NumberingSerialNoMissing();
                CheckInterfaceCount();
                CheckOutdoorCount();
                CheckAllOutdoor();
            }
            else if (Settings.IsCompliantSeries())
            {
                NumberingSerialNoMissing();
                CheckOutdoorCount();
                CheckAllOutdoor();
            }
            else if (Settings.IsBACnet())
            {
                NumberingSerialNoMissing();
                // BACnet checks the interface limit only when T2c link support is on.
                if (SystemDefault.SupportT2cLink)
                {
                    CheckInterfaceCount();
                }
                CheckOutdoorCount();
                CheckAllOutdoor();
            }
            else if (Settings.IsMultiRemote())
            {
                NumberingSerialNoMissing();
                CheckOutdoorCount();
                CheckAllOutdoor();
                // Only the multi-remote type adds the combined limit, which also counts other
                // units from the zone setting.
                CheckOutdoorCountWithcustom();
            }
            else if (Settings.IsSDCI())
            {
                NumberingSerialNoMissing();
                CheckOutdoorCount();
                CheckAllOutdoor();
            }
        }

        /// <summary>
        /// T10対応 周辺機器接続可能ユニット数をこえていないかチェック
        /// </summary>
        private void CheckInterfaceCount()
        {
            // 屋外機のつながっている伝送線名称ごとに分ける
            Grid.GetDataRows(false).Select(r => new
            {
                SelectIndex = r.Index,
                Address = GridView.GetRowModel(r).Address.GetValueOrDefault()
            })
            .GroupBy(x => x.Address)
            .Iterate(x =>
            {
                // Rows are grouped by address, and a blank address counts as 0. Each distinct
                // address is then used as the interface number whose connected units on the main
                // server are counted. Example: with a limit of 2 and three units on interface 1,
                // the exception points at the first row of interface 1.
                var connectedOutdoorCount = Settings.OutdoorSettings.GetOutdoorListToInterface(MainServerNo, x.Key).Count;
                var interfaceCount = ConstUtility.GetOutdoorLimitedMaxConnectLine(Settings, x.Key, GridView.IsSecretMode);
                if (connectedOutdoorCount > interfaceCount)
                {
                    var message = GetPrefixMessageOutdoorCaution(x.Key) + GetMessage(MessageID.I00263, GetMessage(Settings.InterfaceNoMessageID()), interfaceCount);
                    // The reported row is the group's first row. An empty group would fall back
                    // to 0.
                    var selectIndex = x.FirstOrDefault().GetOrDefault(y => y.SelectIndex, 0);
                    throw new InadequateInputGridException(message, Grid, ColumnAddress.AddressKey, selectIndex);
                }
            });
        }

        /// <summary>
        /// 系統番号抜けのナンバリング
        /// </summary>
        private void NumberingSerialNoMissing()
        {
            // Touch-screen and compliant types keep one numbering sequence; other types keep one
            // per configured server.
            var serverCount = Settings.IsTouchScreenSeries() || Settings.IsCompliantSeries()
                                ? 1
                                : Settings.ServerSettings.Count;
            var maxSerialNo = ConstUtility.GetOutdoorMaxSerialNo(Settings);

            // 前回系統番号の取得
            var lastSerialNos = Settings.OptionSetting.LastOutdoorUnitNo.Split(',');
            // Stored last numbers are reused only when the comma list has exactly one entry per
            // server, keyed by position; any other length restarts every sequence at 0. Example:
            // with two servers, "12,3" gives {0:12, 1:3} and "12" gives {0:0, 1:0}. The final
            // values are written back in the same form.
            var serialNoDic = lastSerialNos.Length == serverCount
                                ? lastSerialNos
                                    .Select((n, i) => new { index = i, no = n })
                                    .ToDictionary(x => x.index, x => Convert.ToInt32(x.no))
                                : Enumerable
                                    .Range(0, serverCount)
                                    .ToDictionary(i => i, _ => 0);

            // 使用中の系統番号取得
            var usedSerialNos = new Dictionary<int, List<int>>();
            Settings.OutdoorSettings.Iterate(item =>
            {
                // The indexer on the next line needs a list for this server to exist.
                usedSerialNos.AddWithContains(item.Server, new List<int>());
                usedSerialNos[item.Server].AddWithContains(item.LocalSerialNo);
                // The out-of-range number was recorded as used just above, before it is cleared.
                // This is harmless because the search never goes past maxSerialNo, and the cleared
                // unit is renumbered below.
                if (item.LocalSerialNo > maxSerialNo)
                {
                    item.LocalSerialNo = 0;
                }
            });
            // Custom and generic indoor units also hold outdoor unit numbers, so those numbers are
            // blocked too.
            Settings.GetIndoors().Where(s => s.IsCustom || s.IsGeneric).Iterate(s =>
            {
                usedSerialNos.AddWithContains(s.Server, new List<int>());
                usedSerialNos[s.Server].AddWithContains(s.OutdoorUnitNo);
            });
            usedSerialNos.Values.Iterate(v => v.AddRange(ConstUtility.GetCustomOutdoorNos(Settings)));

            // 抜けている系統番号を補完
            Settings.OutdoorSettings.Where(x => x.LocalSerialNo == 0).Iterate(x =>
            {
                // 前回登録番号から次の番号で未使用のものに登録する。
                var lastSerialNo = serialNoDic[x.Server];
                // Resetting keeps the count maxSerialNo - lastSerialNo from going negative, which
                // would make Enumerable.Range throw.
                if (lastSerialNo >= maxSerialNo)
                {
                    lastSerialNo = 0;
                }
                // Searches forward from the number after the last one and wraps to 1. Example: max
                // 50 and last 48 try 49, 50, then 1 to 48; a last of 50 is reset to 0 and tries 1
                // to 50. FirstOrDefault yields 0 when every number is used.
                var newUnitNo = Enumerable.Range(lastSerialNo + 1, maxSerialNo - lastSerialNo)
                                          .Concat(Enumerable.Range(1, lastSerialNo))
                                          .FirstOrDefault(i => !usedSerialNos[x.Server].Any(u => u == i));
                // When no number is free, the unit stays at 0 and the last number is unchanged.
                // Otherwise the sequence advances, so the next unit on this server searches after
                // the new number.
                if (newUnitNo != 0)
                {
                    x.LocalSerialNo = newUnitNo;
                    serialNoDic[x.Server] = newUnitNo;
                }
            });

            // オプション設定に前回登録済み番号を記憶
            Settings.OptionSetting.LastOutdoorUnitNo = string.Join(",", serialNoDic.Select(x => x.Value));
        }

        /// <summary>
        /// 屋外機登録台数チェック
        /// </summary>
        private void CheckOutdoorCount()
        {
            // Counts every outdoor setting on all servers, not just grid rows, and reports row 0.
            if (Settings.OutdoorSettings.Count > ConstUtility.GetOutdoorMaxParentUnit(Settings))
            {
                throw new InadequateInputGridException(
                    GetMessage(MessageID.E00288, ConstUtility.GetOutdoorMaxParentUnit(Settings)),
                    Grid,
                    ColumnAddress.AddressKey,
                    0);
            }
        }

        /// <summary>
        /// Adds the grid's visible rows to the zone setting's other units for the main server and
        /// compares the sum with the system-wide maximum. Example: 40 rows plus 15 others against a
        /// maximum of 50 fails.
        /// </summary>
        private void CheckOutdoorCountWithcustom()
        {
            if (GridView.VisibleRowCount + Settings.ZoneSetting.GetOtherList(MainServerNo).Count > SystemDefault.MaximumAllOutdoorCount)
            {
                throw new InadequateInputGridException(
                    GetMessage(MessageID.I02003, SystemDefault.MaximumAllOutdoorCount),
                    Grid,
                    ColumnAddress.AddressKey,
                    0);
            }
        }

        private void CheckAllOutdoor()
        {
            // Only editable rows are checked, each through its row model and the outdoor setting
            // behind it. The checks run in a fixed order and the first failure throws, so one
            // error is shown per run.
            Grid.GetDataRows(false)
                .Where(r => r.IsAllowEdit())
                .Iterate(r =>
                {
                    var viewModel = GridView.GetRowModel(r);

                    var outdoorSetting = viewModel.GetParent();

                    // アドレス
                    if (!viewModel.Address.HasValue)
                    {
                        // Messages show the 1-based row number r.Index + 1, while the exception
                        // carries the 0-based index.
                        throw new InadequateInputGridException(GetMessage(MessageID.I00214, Grid.GetColumn(ColumnAddress.AddressKey).Header.Caption, r.Index + 1), Grid, ColumnAddress.AddressKey, r.Index);
                    }

                    // 伝送線アドレス
                    if (!viewModel.LineAddress.HasValue)
                    {
                        throw new InadequateInputGridException(GetMessage(MessageID.I00229), Grid, "LineAddress", r.Index);
                    }

                    // 接続機器名
                    if (string.IsNullOrEmpty(viewModel.UnitName))
                    {
                        throw new InadequateInputGridException(GetMessage(MessageID.I00214, Grid.GetColumn(ColumnAddress.UnitNameKey).Header.Caption, r.Index + 1),
                            Grid, ColumnAddress.UnitNameKey, r.Index);
                    }
                    // 特殊文字チェック
                    if (StringUtility.HasExclusionCharacter(SystemDefault.ExclusionString, viewModel.UnitName, Settings.SystemType))
                    {
                        var columnName = $"{Grid.GetColumn(ColumnAddress.UnitNameKey).Header.Caption} No{r.Index + 1}";
                        throw new InadequateInputGridException(GetMessage(MessageID.E00208, columnName), Grid, ColumnAddress.UnitNameKey, r.Index);
                    }

                    // 形式
                    if (Equipment.GetOutdoorCapacity(outdoorSetting.UnitType, outdoorSetting.CapacityNo) == null)
                    {
                        // A null lookup means the pair of type and capacity number is not in the
                        // equipment catalogue.
                        throw new InadequateInputGridException(GetMessage(MessageID.E00284), Grid, ColumnAddress.ModelNameKey, r.Index); //E00284 型名が取得できませんでした
                    }

                    // 屋外機とグループを組む室内機が未登録であればエラー
                    var connectedIndoorList = Settings.ZoneSetting.GetConnectedIndoorList(outdoorSetting, false);
                    // Each outdoor unit needs at least one connected indoor unit, and a multi
                    // outdoor unit accepts only multi indoor units.
                    if (connectedIndoorList.IsEmpty())
                    {
                        throw new InadequateInputGridException(GetMessage(MessageID.I00293), Grid, "LineAddress", r.Index);
                    }
                    foreach (var indoorSetting in connectedIndoorList)
                    {
                        // マルチの屋外機に単系統の室内機が接続されている場合はエラー
                        if (outdoorSetting.IsMulti && !indoorSetting.IsMulti)
                        {
                            throw new InadequateInputGridException(GetMessage(MessageID.I00297), Grid, "LineAddress", r.Index);
                        }
                    }

                    // 重複チェック
                    foreach (var x in Settings.OutdoorSettings)
                    {
                        // The scan covers all outdoor settings, including ones not in editable
                        // rows, and skips the row's own setting. Sharing server, interface and
                        // line address is one duplicate rule (I00234).
                        if (x != outdoorSetting)
                        {
                            if (x.Server == outdoorSetting.Server
                                && x.InterfaceNo == outdoorSetting.InterfaceNo
                                && x.LineAddress == outdoorSetting.LineAddress)
                            {
                                throw new InadequateInputGridException(GetMessage(MessageID.I00234), Grid, ColumnAddress.AddressKey, r.Index);
                            }
                            // Local numbers run per server, so they are compared within one
                            // server only.
                            if (x.Server == outdoorSetting.Server
                                && x.LocalSerialNo == outdoorSetting.LocalSerialNo)
                            {
                                throw new InadequateInputGridException(GetMessage(MessageID.E00292), Grid, "LocalSerialNo", r.Index);
                            }
                        }
                    }
                });
        }

        /// <summary>
        /// 提示メッセージの配備
        /// </summary>
        /// <param name="interfaceNo"></param>
        /// <returns></returns>
        /// <remarks>
        /// ・T10はメッセージを考慮する対象としているため、処理を分けている
        /// </remarks>
        private string GetPrefixMessageOutdoorCaution(int interfaceNo)
        {
            // Returns an empty prefix when T2c link support is off, or when the limiting factor is
            // neither outdoor nor indoor. Otherwise the message quotes the limit value.
            if (SystemDefault.SupportT2cLink == false)
            {
                return string.Empty;
            }

            var pair = ConstUtility.GetLegacyUnitCountLimitFactor(Settings, interfaceNo);
            if (pair.Key.IsOutdoor())
            {
                return GetMessage(MessageID.I02018, pair.Value);
            }
            else if (pair.Key.IsIndoor())
            {
                return GetMessage(MessageID.I02019, pair.Value);
            }
            else
            {
                return string.Empty;
            }
        }
    }
}
