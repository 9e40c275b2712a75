/*
 * Validates the indoor-unit grid before saving and throws InadequateInputGridException pointing at
 * the offending column and row on the first failure. InputCheck picks one check sequence by system
 * series, and each sequence runs its count, interface, line-address and per-zone checks in a fixed
 * order. The per-zone checks fill in missing local serial numbers through
 * NumberingSerialNoMissing, so validation also edits the settings: it writes LocalSerialNo values
 * and the stored last-serial string. Limits come from ConstUtility, some depending on
 * GridView.IsSecretMode and SystemDefault.SupportT2cLink, and Equipment supplies the capacity and
 * model-name lookups.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Midarel.Entity;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Checker
{
    /// <summary>
    /// インドア形画面の入力チェックを提供します。
    /// </summary>
    public class IndoorChecker : AbstractChecker
    {
        /// <summary>
        /// 機器マスタエンティティを取得します。
        /// </summary>
        protected EquipmentEntity Equipment { get; }

        #region Helpers       

        /// <summary>
        /// 対象のGridViewを取得します。
        /// </summary>
        protected new IndoorGridView GridView => (IndoorGridView)base.GridView;

        #endregion Helpers

        #region CTOR

        /// <summary>
        /// 新しいインスタンスを初期化します。
        /// </summary>
        /// <param name="gridView">対象のグリッドビュー</param>
        /// <param name="settings">セッティング情報</param>
        /// <param name="equipment">機器マスタエンティティ</param>
        public IndoorChecker(AbstractGridView gridView, Settings settings, EquipmentEntity equipment)
            : base(gridView, settings)
        {
            // Kept for the per-row lookups in CheckIndoorSettingBeforeNumbering and for model
            // names in messages; it is assigned once here and only read afterwards.
            this.Equipment = equipment;
        }

        #endregion CTOR

        #region Methods [AbstractChecker]

        /// <summary>
        /// 入力チェックを行います。
        /// </summary>
        /// <exception cref="InadequateInputGridException">適切な値が入力されていない場合</exception>
        /// <exception cref="Exception">予期せぬ例外が発生した場合</exception>
        public override void InputCheck()
        {
            // タッチパネル形
            if (this.Settings.IsTouchScreenSeries())
            {
                // Only the first matching series predicate runs, so the order of these branches
                // decides which sequence applies if more than one predicate is true; when none
                // match, nothing is checked and no exception is raised.
                this.InputCheckForTouchScreen();
            }
            // コンプライアント形
            else if (this.Settings.IsCompliantSeries())
            {
                this.InputCheckForCompliant();
            }
            // Bacnet
            else if (this.Settings.IsBACnet())
            {
                this.InputCheckForBACnet();
            }
            // マルチ端末
            else if (this.Settings.IsMultiRemote())
            {
                this.InputCheckForMultiRemote();
            }
            // Wi-Fi制御
            else if (this.Settings.IsSDCI())
            {
                this.InputCheckForWifiControl();
            }
        }
        #endregion Methods [AbstractChecker]

        #region Methods

        /// <summary>
        /// タッチパネル形のチェックを行います。
        /// </summary>
        private void InputCheckForTouchScreen()
        {
            // Inside each sequence the checks run in order and the first failure throws, so this
            // order decides which message the user sees first; the server-wide count check is
            // skipped when the indoor count is hidden by system default.
            var targetServer = this.Settings.TargetServer();
            if (SystemDefault.HideNumberOfIndoor == false)
            {
                this.CheckConnectServer(targetServer);   // サーバ
            }
            this.CheckConnectInterface(targetServer); // インターフェース
            this.CheckConnectLineAddress();           // 系統アドレス
            this.CheckAllIndoor();                    // インドア形
        }

        /// <summary>
        /// コンプライアント形のチェックを行います。
        /// </summary>
        private void InputCheckForCompliant()
        {
            // Unlike the touch-screen sequence, this one always checks the server count and has no
            // line-address check.
            var targetServer = this.Settings.TargetServer();
            this.CheckConnectServer(targetServer); // サーバ
            this.CheckConnectInterface(targetServer); // インターフェース
            this.CheckAllIndoor(); // インドア形
        }

        /// <summary>
        /// Bacnetのチェックを行います。
        /// </summary>
        private void InputCheckForBACnet()
        {
            // Only this sequence requires at least one indoor unit and runs the remote-controller
            // model check; the last two checks return immediately unless SupportT2cLink is set.
            var targetServer = this.Settings.TargetServer();
            this.CheckConnectServer(targetServer);    // サーバ
            this.CheckConnectInterface(targetServer); // インターフェース
            this.CheckIndoorCountForBACnet(); // インドア
            this.CheckConnectLineAddress();   // 系統アドレス
            this.CheckConnectAtwModel();      // エアコン遠隔コントローラー対応機種
            this.CheckAllIndoor();            // インドア形

        }

        /// <summary>
        /// マルチ端末のチェックを行います。
        /// </summary>
        private void InputCheckForMultiRemote()
        {
            // Same as the compliant sequence: server count, per-interface count, then the per-zone
            // and unique ID checks.
            var targetServer = this.Settings.TargetServer();
            this.CheckConnectServer(targetServer);    // サーバ
            this.CheckConnectInterface(targetServer); // インターフェース
            this.CheckAllIndoor();            // インドア形
        }

        /// <summary>
        /// Wi-Fi制御のチェックを行います。
        /// </summary>
        private void InputCheckForWifiControl()
        {
            // Wi-Fi control skips the per-interface check, so only the server total and the
            // per-zone and unique ID checks apply.
            var targetServer = this.Settings.TargetServer();
            this.CheckConnectServer(targetServer);    // サーバ

            this.CheckAllIndoor();            // インドア形
        }

        /// <summary>
        /// サーバの台数チェックを行います。
        /// </summary>
        /// <param name="server">サーバー設定</param>
        private void CheckConnectServer(ServerSetting server)
        {
            // Compares the server-wide indoor total against the series limit; when it is exceeded,
            // the error is anchored to row 0 of the Address column because no single row is at
            // fault.
            int maxIndoor = ConstUtility.GetMaxIndoor(Settings, false);
            if (this.Settings.GetIndoorCount(false) > maxIndoor)
            {
                throw new InadequateInputGridException(this.GetMessage(MessageID.WNG249, maxIndoor, server.MasterName),
                    base.Grid, "Address", 0);
            }
        }

        /// <summary>
        /// インターフェースのチェックを行います。
        /// </summary>
        /// <param name="server">サーバー設定</param>
        private void CheckConnectInterface(ServerSetting server)
        {
            // Goes through the first TcsNetCount interfaces and stops at the first interface whose
            // indoor count is over its limit; interfaces within the limit produce no message.
            for (var i = 0; i < server.TcsNetCount; i++)
            {
                var relay = server.TcsNetInterface[i];
                var maxLine = ConstUtility.GetIndoorLimitedMaxConnectLine(Settings, relay.InterfaceNo, GridView.IsSecretMode);

                var lineCount = Settings.GetIndoorCount(relay.InterfaceNo, false);
                // Equal counts pass, for example maxLine 64 with 64 units continues, while 65
                // units builds an error.
                if (maxLine >= lineCount)
                {
                    continue;
                }

                // With TCC-link internationalization the message depends on whether every unit on
                // the interface is legacy; the mixed case also reports the legacy count excluding
                // multi units. Otherwise compliant and touch-screen series use WNG298 and the
                // other series use WNG250, both with server name and interface number.
                string message = string.Empty;
                // TCCリンク国際化
                if (SystemDefault.SupportT2cLink)
                {
                    // 系統上がすべてレガシー形の場合
                    bool isAllLegacy = Settings.HasAllLegacyUnitForTccLink(relay.InterfaceNo);

                    // すべてレガシー形の場合
                    if (isAllLegacy)
                    {
                        message = this.GetMessage(MessageID.WNG2028, maxLine, relay.InterfaceNo);
                    }
                    // 標準形とレガシー形が混在してて、レガシー形が系統上限以上。
                    else
                    {
                        message = this.GetMessage(MessageID.WNG2022,
                                Settings.GetLegacyUnitCountWithoutMulti(relay.InterfaceNo),
                                maxLine,
                                relay.InterfaceNo);
                    }
                }
                else
                {
                    MessageID messageId;
                    if (this.Settings.IsCompliantSeries())
                    {
                        messageId = MessageID.WNG298;
                    }
                    else if (this.Settings.IsTouchScreenSeries())
                    {
                        messageId = MessageID.WNG298;
                    }
                    else
                    {
                        messageId = MessageID.WNG250;
                    }
                    message = this.GetMessage(messageId, maxLine, server.MasterName, relay.InterfaceNo);
                }

                // The error row is the visible index of the first grid row whose Address equals
                // the interface number; when no row matches, GetOrDefault supplies 0.
                var firstRow = base.Grid.GetDataRows(true)
                    .FirstOrDefault(x => GridView.GetRowModel(x).Address == relay.InterfaceNo)
                    .GetOrDefault(x => x.VisibleIndex, 0);
                throw new InadequateInputGridException(message,
                    base.Grid, "Address", firstRow);
            }
        }

        /// <summary>
        /// （TCCリンク国際化専用）系統アドレスのチェックを行います。
        /// </summary>
        private void CheckConnectLineAddress()
        {
            if (!SystemDefault.SupportT2cLink)
            {
                return;
            }

            // インターフェース番号 + 系統アドレスでインドア形設定をグループ化。
            this.Settings.GetIndoors()
                // IndoorSetting.ToString()に影響を受けないように、KeyとIndoorSettingインスタンスをペアで管理。
                .Select(i => new { Key = $"{i.InterfaceNo}_{i.LineAddress}", Item = i })
                .GroupBy(x => x.Key, x => x.Item)
                .Iterate(g =>
                {
                    // TCCリンク連絡可能台数
                    var outdoor = this.Settings.OutdoorSettings.GetConnectedOutdoorSetting(g.FirstOrDefault());
                    // A group with no connected outdoor setting is treated as standard TCC link
                    // for the outdoor-based limit.
                    bool outdoorStandard = outdoor == null ? true : outdoor.IsStandardTccLink(Settings);
                    // iMax follows the outdoor unit's type, while jMax below is the standard limit
                    // only when every unit in the group is standard TCC link.
                    int iMax = ConstUtility.GetIndoorMaxSameAddress(outdoorStandard, this.Settings, GridView.IsSecretMode);

                    // 標準形TCCリンク
                    int jMax = ConstUtility.GetIndoorMaxSameAddress(g.All(x => x.IsStandardTccLink(Settings)), Settings, GridView.IsSecretMode);

                    // 系統によって設定の上限があるので、最小値をとる。
                    var maxIndoor = Math.Min(iMax, jMax);

                    // Example: iMax 16 and jMax 8 give a limit of 8, so a group of 9 fails with
                    // WNG2020; when both limits are equal, WNG2020 is also chosen, and WNG2021 is
                    // used only when iMax is strictly smaller.
                    if (g.Count() > maxIndoor)
                    {
                        var interfaceNo = g.FirstOrDefault().InterfaceNo;
                        var address = g.FirstOrDefault().LineAddress;
                        var message = this.GetMessage((maxIndoor == jMax ? MessageID.WNG2020 : MessageID.WNG2021), maxIndoor);
                        message += "\n" + this.GetMessage(MessageID.WNG2017, this.GetMessage(this.Settings.InterfaceNoMessageID()), interfaceNo, address);

                        // The error points at the first visible row matching both the interface
                        // number and the line address, or at row 0 when none matches.
                        var firstRow = base.Grid.GetDataRows(true)
                            .FirstOrDefault(x => GridView.GetRowModel(x).Address == interfaceNo
                            && GridView.GetRowModel(x).LineAddress == address)
                            .GetOrDefault(x => x.VisibleIndex, 0);
                        throw new InadequateInputGridException(message,
                            base.Grid, "LineAddress", firstRow);
                    }
                });
        }

        /// <summary>
        /// （TCCリンク国際化専用）エアコン遠隔コントローラー対応機種のチェックを行います。
        /// </summary>
        private void CheckConnectAtwModel()
        {
            // Runs only with TCC-link internationalization and when the central ID type is All;
            // the first grid row whose model type is only new TCC link throws WNG2024 on its
            // ModelName cell.
            if (!SystemDefault.SupportT2cLink)
            {
                return;
            }

            // 全身
            if (this.Settings.SystemSetting.CentralID != CentralIDType.All)
            {
                return;
            }

            // 新TCCリンク形の場合光信号が接続できないため対応外エラー。
            base.Grid.GetDataRows(true)
                       .FirstOrDefault(x => GridView.GetRowModel(x).GetSetting().ModelType.IsOnlyNewTccLink())
                       .ExistAction(x => { throw new InadequateInputGridException(MessageID.WNG2024, base.Grid, "ModelName", x.VisibleIndex); });
        }

        /// <summary>
        /// インドアのチェック
        /// </summary>
        private void CheckAllIndoor()
        {
            // ゾーン単位の処理
            foreach (var zoneComposite in Settings.ZoneSetting.GetZoneList())
            {
                // Every zone is checked in turn, and the first zone that fails stops the rest;
                // unique IDs are then checked across all indoor settings, not per zone.
                CheckZoneComposite(zoneComposite);
            }

            // 設定ファイル全体
            this.ValidateUniqueID(); // ユニークIDの重複チェック
        }

        /// <summary>
        /// （個別）インドアチェック
        /// </summary>
        /// <param name="zone">名称設定のパラメーター</param>
        private void CheckZoneComposite(ZoneComposite zone)
        {
            // The zone list supplies the rows reported in errors, and the full list is what each
            // row is compared against, so duplicates across zones are found as well.
            var zoneIndoorList = zone.GetIndoorList(false);      // ゾーン配下のインドア
            var allIndoorList = Settings.ZoneSetting.GetIndoorList();    // すべてのインドア

            // The order matters: the second call assigns missing local serial numbers, which
            // assumes the required fields and family limits already passed.
            CheckIndoorSettingBeforeNumbering(zoneIndoorList, allIndoorList);
            CheckIndoorSettingWithNumbering(zoneIndoorList, allIndoorList);
        }

        /// <summary>
        /// ローカルシリアル番号の自動採番を行う前のインドアのチェック
        /// </summary>
        /// <param name="zoneIndoorList">ゾーン内のインドアリスト</param>
        /// <param name="allIndoorList">すべてのインドアリスト</param>
        private void CheckIndoorSettingBeforeNumbering(List<IndoorSetting> zoneIndoorList, List<IndoorSetting> allIndoorList)
        {
            // Refreshes child settings from their parents before any field is read, so child rows
            // are checked with current parent values.
            GridView.UpdateChildSetting();

            // The flag is reused below to mean that a family spanning different line addresses was
            // found; starting it true for BACnet skips that detection entirely.
            bool isBACnet = this.Settings.IsBACnet(); // BACnetの場合は子機同士の系統アドレスの違いチェックは行わない。
            // Position in the zone list of the first mixed-line family child; it stays 0 if none
            // is found.
            int zoneFirstIndex = 0;

            for (var i = 0; i <= zoneIndoorList.Count - 1; i++)
            {
                var indoor = zoneIndoorList[i];
                // Each missing required value throws WNG214 with the column caption and the
                // 1-based row number, for example row index 2 is reported as row 3; the grid row
                // passed is the index within the zone list.
                if (indoor.InterfaceNo == 0)
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG214, base.Grid.GetColumn("Address").Header.Caption, i + 1),
                        base.Grid, "Address", i);
                }
                // The central address is required only when the system default says so; otherwise
                // 0 is accepted.
                if (SystemDefault.RequiredCentralAddress && indoor.CentralAddress == 0)
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG214, base.Grid.GetColumn("CentralAddress").Header.Caption, i + 1),
                        base.Grid, "CentralAddress", i);
                }
                if (indoor.LineAddress == 0)
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG214, base.Grid.GetColumn("LineAddress").Header.Caption, i + 1),
                        base.Grid, "LineAddress", i);
                }
                if (indoor.ModelNo == 0)
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG214, base.Grid.GetColumn("ModelNo").Header.Caption, i + 1),
                        base.Grid, "ModelNo", i);
                }
                if (string.IsNullOrEmpty(indoor.ModelName))
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG214, base.Grid.GetColumn("ModelName").Header.Caption, i + 1),
                        base.Grid, "ModelName", i);
                }
                // Characters excluded for the current system type are rejected in model names with
                // WNG208, which does not include a row number.
                if (SystemDefault.ExclusionString.HasExclusionCharacter(indoor.ModelName, Settings.SystemType))
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG208, base.Grid.GetColumn("ModelName").Header.Caption),
                        base.Grid, "ModelName", i);
                }
                if (string.IsNullOrEmpty(indoor.UnitName))
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG214, base.Grid.GetColumn("UnitName").Header.Caption, i + 1),
                        base.Grid, "UnitName", i);
                }
                if (SystemDefault.ExclusionString.HasExclusionCharacter(indoor.UnitName, Settings.SystemType))
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG208, base.Grid.GetColumn("UnitName").Header.Caption),
                        base.Grid, "UnitName", i);
                }

                // Floor, tenant and area are checked only after the basic fields, so a missing
                // address is reported before a missing floor.
                CheckIndoorZoneItem(indoor, i);

                // 機器エンティティに接続関係設定上の定数があるか確認
                var connCapacity = Equipment.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo);
                // A model and capacity combination with no entry in the equipment master cannot be
                // validated further, so it fails here with WNG284.
                if (connCapacity == null)
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG284), base.Grid, "ModelName", i);
                }

                //【チェック】マスタマルチが接続可能なシステム標準室外機の機器名称設定に一致するか。
                if (indoor.IsMulti && Settings.SystemSetting.SimpleSettingMode.IsNotAllow())
                {
                    // Only multi units are checked, and only when the simple setting mode reports
                    // IsNotAllow; a multi unit with no connected outdoor setting fails with
                    // WNG219.
                    var outdoor = Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor);
                    if (outdoor == null)
                    {
                        throw new InadequateInputGridException(this.GetMessage(MessageID.WNG219), base.Grid, "Address", i);
                    }
                    else
                    {
                        // For a water-cooled engine outdoor, the indoor capacity type must carry
                        // the ModelingMultiV or WaterCooledEngine flag; for any other outdoor, the
                        // row fails when HasNotFlag reports the outdoor's type missing from the
                        // indoor capacity type.
                        if (outdoor.UnitType == UnitTypes.WaterCooledEngine ? !(connCapacity.UnitType.HasFlag(UnitTypes.ModelingMultiV) || connCapacity.UnitType.HasFlag(UnitTypes.WaterCooledEngine))
                           : connCapacity.UnitType.HasNotFlag(outdoor.UnitType))
                        {
                            // Display names come from the equipment master, falling back to the
                            // enum's text when the model is not found, so the message can always
                            // be built.
                            var indoorModelTypeName = Equipment.GetIndoorModel(indoor.ModelType).GetOrDefault(x => x.Name, indoor.ModelType.ToString());
                            var outdoorModelTypeName = Equipment.GetOutdoorModel(outdoor.UnitType).GetOrDefault(x => x.Name, outdoor.UnitType.ToString());
                            throw new InadequateInputGridException(this.GetMessage(MessageID.WNG241, outdoorModelTypeName, outdoor.ModelName, indoorModelTypeName, indoor.ModelName),
                                base.Grid, "ModelName", i);
                        }
                    }
                }

                // 【チェック】親機と子機の系統アドレスが一致していない場合でも、親子関係なら同じ通信ブロックとする。
                bool isStandard = indoor.IsStandardTccLink(Settings);
                // The count starts at 1 for the unit itself and grows by one for each other unit
                // whose ParentID equals this parent's ModelID.
                int blockCount = 1; // 家族の数

                foreach (var indoorSetting in allIndoorList)
                {
                    // Comparing a unit with itself would match its own line and model, so it is
                    // skipped before any duplicate test.
                    if (indoorSetting == indoor)
                    {
                        continue;
                    }
                    // Two parent units on the same interface may not share a non-zero central
                    // address when central address checking is enabled; units with address 0 are
                    // not compared.
                    if (indoorSetting != indoor
                        && this.Settings.OptionSetting.CentralAddresCheck
                        && indoor.IsSameInterface(indoorSetting)
                        && indoor.IsParent
                        && indoorSetting.IsParent
                        && indoor.CentralAddress > 0
                        && indoorSetting.CentralAddress > 0
                        && indoor.CentralAddress == indoorSetting.CentralAddress)
                    {
                        throw new InadequateInputGridException(this.GetMessage(MessageID.WNG278), base.Grid, "CentralAddress", i);
                    }
                    // On the same line address, a second unit with the same ModelNo fails with
                    // WNG235, and a multi unit next to a custom unit fails with WNG281.
                    if (indoor.IsSameLineAddress(indoorSetting))
                    {
                        // 【チェック】同じ系統で同じ機器の場合はエラー
                        if (indoor.ModelNo == indoorSetting.ModelNo)
                        {
                            throw new InadequateInputGridException(this.GetMessage(MessageID.WNG235), base.Grid, "ModelNo", i);
                        }

                        // 【チェック】同じ系統にマルチとオーダーがある場合はエラー
                        if (indoor.IsMulti && indoorSetting.IsCustom || indoor.IsCustom && indoorSetting.IsMulti)
                        {
                            // マルチとオーダーの混在による通信エラーの解消
                            throw new InadequateInputGridException(this.GetMessage(MessageID.WNG281), base.Grid, "Address", i);
                        }
                    }

                    // 【チェック】家族の数を数える
                    if (indoor.IsParent && indoor.ModelID == indoorSetting.ParentID)
                    {
                        // 「indoor」の家族に含まれる場合
                        blockCount++;
                        // One non-standard child makes the whole family non-standard, which can
                        // lower the family limit used below.
                        isStandard &= indoorSetting.IsStandardTccLink(Settings);
                    }

                    // 違う系統が混在しているかチェック
                    if (!isBACnet
                        && Settings.ZoneSetting.GetFamilyGroup(indoorSetting).Count != Settings.ZoneSetting.GetFamilyGroupAll(indoorSetting).Count)
                    {
                        // A unit whose family group within its line has fewer members than its
                        // whole family belongs to a family spanning line addresses; only the first
                        // such case is recorded, because the flag turns true.
                        isBACnet = true;
                        var firstIndoor = Settings.GetIndoorFamilyChildren(indoorSetting, true).FirstOrDefault(x => !indoorSetting.IsSameLineAddress(x));
                        zoneFirstIndex = zoneIndoorList.IndexOf(firstIndoor).WithInLower(0);
                    }
                }

                // 【チェック】家族内の台数が上限以下であること
                var maxFamily = ConstUtility.GetMaxFamily(isStandard, SystemDefault.SupportT2cLink, GridView.IsSecretMode);
                // Example: with a limit of 8, a parent with 8 children counts 9 and fails, and the
                // message receives 7, the limit minus one.
                if (blockCount > maxFamily)
                {
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG246, (maxFamily - 1)), base.Grid, "ParentID", i);
                }

                // For BACnet, pending window messages are processed once every
                // GetIndoorMaxSameLine rows, for example at rows 0, 64 and 128 if that limit is
                // 64, so the UI stays responsive during long scans.
                if (this.Settings.IsBACnet()
                    && i % ConstUtility.GetIndoorMaxSameLine(Settings) == 0)
                {
                    Application.DoEvents();
                }
            }

            // BACnetは処理なし
            if (this.Settings.IsBACnet())
            {
                // The BACnet return comes before the mixed-line decision, so the flag that started
                // true for BACnet never leads to the prompt or the error.
                return;
            }

            // 違う系統のファミリーチェック
            if (isBACnet)
            {
                // システム設定：26の場合の処理
                if (SystemDefault.AllowOtherLineIndoorFamily)
                {
                    // When other-line families are allowed, the user confirms with OK; any other
                    // answer throws OperationCanceledException, which stops the save instead of
                    // reporting an input error.
                    if (ShowMessage(MessageID.QST279, MessageBoxButtons.OKCancel, MessageBoxIcon.Asterisk) != DialogResult.OK)
                    {
                        // No
                        throw new OperationCanceledException(); // 保存処理を中止
                    }
                }
                else
                {
                    // When other-line families are not allowed, the error points at the ParentID
                    // cell of the recorded first child, or at row 0.
                    throw new InadequateInputGridException(MessageID.WNG2029, this.Grid, "ParentID", zoneFirstIndex); // 同一ゾーン内で違う系統のインドアファミリーの場合は登録できませんでした。
                }
            }
        }

        /// <summary>
        /// ローカルシリアル番号の自動採番を行った後のインドアのチェック
        /// </summary>
        /// <param name="zoneIndoorList">ゾーン内のインドアリスト</param>
        /// <param name="allIndoorList">すべてのインドアリスト</param>
        private void CheckIndoorSettingWithNumbering(List<IndoorSetting> zoneIndoorList, List<IndoorSetting> allIndoorList)
        {
            // Rows whose serial is still 0 are skipped here, since they have not been numbered
            // yet; child units are left out of this duplicate test on both sides.
            for (var i = 0; i <= zoneIndoorList.Count - 1; i++)
            {
                var indoor = zoneIndoorList[i];

                // シリアルNo.が0の場合はチェックしない。
                if (indoor.LocalSerialNo == 0)
                {
                    continue;
                }

                // 1Grid内の中でのLocalSerialNoのチェック
                foreach (var indoorSetting in allIndoorList)
                {
                    // 同じSerialNo.が入力されていないかチェック
                    if (indoor != indoorSetting
                        && indoorSetting.LocalSerialNo != 0
                        // 子機は除くチェック
                        && indoor.IsChild() == false
                        && indoorSetting.IsChild() == false
                        && indoor.IsSameSerialNo(indoorSetting))
                    {
                        throw new InadequateInputGridException(this.GetMessage(MessageID.WNG294),
                            base.Grid, "LocalSerialNo", i);
                    }
                }
            }

            // Fills missing serial numbers across all indoor settings, not only this zone, so the
            // lists passed in already show the new values in the pass below.
            NumberingSerialNoMissing();

            // After numbering, only parent pairs are compared: an equal LocalSerialNo on the same
            // line address fails with WNG294, and any pair that IsSameSerialNo matches fails with
            // WNG290. Rows left at 0 by numbering are not skipped here.
            for (var i = 0; i <= zoneIndoorList.Count - 1; i++)
            {
                var indoor = zoneIndoorList[i];

                // 1Grid内の中でのLocalSerialNoのチェック
                foreach (var indoorSetting in allIndoorList)
                {
                    if (indoor != indoorSetting)
                    {
                        // 系統アドレスが同じでシリアルNo.の重複は不可
                        if (indoor.IsSameLineAddress(indoorSetting)
                            && indoor.IsParent && indoorSetting.IsParent      // 親機のみ
                            && indoor.LocalSerialNo == indoorSetting.LocalSerialNo)
                        {
                            throw new InadequateInputGridException(this.GetMessage(MessageID.WNG294),
                                base.Grid, "LocalSerialNo", i);
                        }

                        // 同じSerialNo.が入力されていないかチェック
                        if (indoor.IsParent && indoorSetting.IsParent    // 親機のみ
                            // ローカルメモリNo.の重複は不可とする。
                            && indoor.IsSameSerialNo(indoorSetting))
                        {
                            throw new InadequateInputGridException(this.GetMessage(MessageID.WNG290),
                                base.Grid, "LocalSerialNo", i);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// （チェック専用）インドア機器１つずつ行うチェック
        /// </summary>
        /// <param name="indoor">インドア機器設定</param>
        /// <param name="index">行インデックス</param>
        private void CheckIndoorZoneItem(IndoorSetting indoor, int index)
        {
            // Reads the floor, tenant or area number for the given item; a value of 0 counts as
            // missing, and the property name doubles as the grid column name for the caption and
            // the cell reference.
            void checker(ZoneNameItems type)
            {
                var value = 0;
                switch (type)
                {
                    case ZoneNameItems.Floor:
                        value = indoor.FloorNo;
                        break;
                    case ZoneNameItems.Tenant:
                        value = indoor.TenantNo;
                        break;
                    case ZoneNameItems.Area:
                        value = indoor.AreaNo;
                        break;
                    default:
                        throw new ArgumentException("対象外のZoneNameItemsです。");
                }
                if (value == 0)
                {
                    string propName;
                    switch (type)
                    {
                        case ZoneNameItems.Floor:
                            propName = nameof(indoor.FloorNo);
                            break;
                        case ZoneNameItems.Tenant:
                            propName = nameof(indoor.TenantNo);
                            break;
                        case ZoneNameItems.Area:
                            propName = nameof(indoor.AreaNo);
                            break;
                        default:
                            throw new ArgumentException("対象外のZoneNameItemsです。");
                    }

                    // Example: a missing tenant on zone row index 4 reports the TenantNo column
                    // caption with row 5 and focuses TenantNo at index 4.
                    throw new InadequateInputGridException(this.GetMessage(MessageID.WNG214, base.Grid.GetColumn(propName).Header.Caption, index + 1),
                        base.Grid, propName, index);
                }
            }

            // System types not listed here skip the floor, tenant and area checks; the Wi-Fi
            // control requires only the floor (as ZoneNameChecker checks only its floor names).
            switch (Settings.SystemType)
            {
                case SystemTypes.Compliant:
                case SystemTypes.Compliant0Series:
                case SystemTypes.Compliant1Series:
                case SystemTypes.Seemas:
                case SystemTypes.SeemasII:
                    checker(ZoneNameItems.Floor);
                    checker(ZoneNameItems.Tenant);
                    checker(ZoneNameItems.Area);

                    break;

                case SystemTypes.TouchScreen:
                case SystemTypes.TouchScreen0Series:
                case SystemTypes.TouchScreen1Series:
                case SystemTypes.TouchScreen128:
                    checker(ZoneNameItems.Floor);
                    checker(ZoneNameItems.Tenant);
                    checker(ZoneNameItems.Area);

                    break;

                case SystemTypes.WifiControl:
                    checker(ZoneNameItems.Floor);

                    break;
            }
        }

        /// <summary>
        /// シリアルNo.の不足を採番するメソッド
        /// </summary>
        private void NumberingSerialNoMissing()
        {
            // 機器ごとのシリアルNo.の上限値数
            var serverCount = this.Settings.IsTouchScreenSeries() || this.Settings.IsCompliantSeries() ? 1 : this.Settings.ServerSettings.Count;
            // One serial counter is kept for touch-screen and compliant series, otherwise one per
            // server; maxIndoor is both the highest serial number and the wrap point of the
            // search.
            var maxIndoor = ConstUtility.GetMaxIndoor(Settings, false);

            //自動採番可能な条件
            var isMax = this.Settings.IsCompliantSeries() || this.Settings.IsSDCI(); //コンプライアント形　Wi-Fi制御
            // This flag is set to true and not changed in this method, so the numbering conditions
            // below reduce to whether the unit is a parent.
            var isExistInput = true; //重複している場合は柔軟に対応する引数
            // 前回値がサーバ数と一致しない場合は、シリアルNo.を全て０としてラストシリアルNo.を補正する
            var lastLocalSerialNoSplit = Settings.OptionSetting.LastLocalIndoorSerialNo.Split(',');
            // The stored value is a comma-separated list of one last serial per server, for
            // example "12,5" becomes {0:12, 1:5}; when the part count differs from serverCount,
            // every server restarts at 0.
            Dictionary<int, int> lastLocalSerialNo = lastLocalSerialNoSplit.Length == serverCount ?
                                                                lastLocalSerialNoSplit.Select((n, i) => new { no = n, index = i })
                                                                                      .ToDictionary(x => x.index, x => Convert.ToInt32(x.no))
                                                                :
                                                                Enumerable.Range(0, serverCount).ToDictionary(i => i, _ => 0);
            // allLocalSerialNo holds the serials used per server; lastSystemLocalSerialNo holds
            // the highest serial per server for each "interface-line" key, for example "1-3".
            var allLocalSerialNo = new Dictionary<int, List<int>>();              // 使われているシリアルNo
            var lastSystemLocalSerialNo = new Dictionary<int, Dictionary<string, int>>(); //[サーバ][インターフェース番号_系統アドレスの連番] => 最後に使われたローカルシリアルNo

            // 既存ローカルシリアル番号の収集
            // ※既存ラストシリアルローカル番号の収集も同ループで行いたいところだが、その番号が使われているか確認するまで不明なため2ループに分けて実施している。
            var indoors = this.Settings.GetIndoors();
            // Non-zero serials are recorded as used, the highest per line key is kept, and each
            // server's last serial is raised to at least the highest serial actually in use.
            foreach (var indoor in indoors)
            {
                allLocalSerialNo.AddWithContains(indoor.Server, new List<int>());
                lastSystemLocalSerialNo.AddWithContains(indoor.Server, new Dictionary<string, int>());

                if (indoor.LocalSerialNo != 0)
                {
                    allLocalSerialNo[indoor.Server].AddWithContains(indoor.LocalSerialNo);

                    var key = $"{indoor.InterfaceNo}-{indoor.LineAddress}";
                    if (lastSystemLocalSerialNo[indoor.Server].ContainsKey(key))
                    {
                        if (lastSystemLocalSerialNo[indoor.Server][key] < indoor.LocalSerialNo)
                        {
                            lastSystemLocalSerialNo[indoor.Server][key] = indoor.LocalSerialNo;
                        }
                    }
                    else
                    {
                        lastSystemLocalSerialNo[indoor.Server].Add(key, indoor.LocalSerialNo);
                    }

                    if (lastLocalSerialNo[indoor.Server] < indoor.LocalSerialNo)
                    {
                        lastLocalSerialNo[indoor.Server] = indoor.LocalSerialNo;
                    }
                }
            }
            //画面にもシリアルNo.がない場合は
            if (!indoors.Any(s => s.LocalSerialNo != 0))
            {
                // When no unit has a serial number, the stored last values are discarded, so
                // numbering starts again from 1.
                lastLocalSerialNo.Clear();
                lastLocalSerialNo = Enumerable.Range(0, serverCount).ToDictionary(i => i, _ => 0);
            }

            // ローカル編集用の抜き取りデータを作成
            var indoorList = Settings.ZoneSetting.GetIndoorList();
            // BACnet,タッチパネル,マルチ端末形は機種名称で昇順
            if (this.Settings.IsTouchScreenSeries() || this.Settings.IsBACnet() || this.Settings.IsMultiRemote())
            {
                // The list order decides which parent receives the lower numbers first; series
                // outside these two groups keep the zone setting's own order.
                indoorList.Sort(new CompareNo());
            }

            // コンプライアント形,Wi-Fi制御形はオーダーどおりでソート
            else if (this.Settings.IsCompliantSeries() || this.Settings.IsSDCI())
            {
                indoorList.Sort(new CompareLocalSerialNo());
            }

            // The trial numbering below changes lastLocalSerialNo and allLocalSerialNo, so these
            // copies keep the state from before the trial for the fallback pass.
            var lastLocalSerialNoCopy = new Dictionary<int, int>();
            
            //SDCIがサーバー番号に対してインデックスで値を取ってくるためDictionaryをClonする
            foreach (var item in lastLocalSerialNo)
            {
                lastLocalSerialNoCopy.Add(item.Key,item.Value);
            }

            //Dictionaryのディープコピー
            var allLocalSerialNoCopy = new Dictionary<int, List<int>>();
            
            foreach (var item in allLocalSerialNo)
            {
                allLocalSerialNoCopy.Add(item.Key, new List<int>());
                allLocalSerialNoCopy[item.Key].AddRange(item.Value.ToArray());
            }

            //親機のモデルと採番する番号(ローカル編集)
            var indoorLocalSerialNo = new Dictionary<int,int>();

            //採番
            foreach (var indoor in indoorList)
            {
                // Only compliant and Wi-Fi control series run the trial; for the other series
                // isMax is already false, so the loop ends at once and every parent is numbered by
                // the fallback pass.
                if (!isMax) { break; } //コンプライアント・Wi-Fi以外、または採番不可になった場合はここでブレーク
                if (indoor.LocalSerialNo == 0)
                {
                    // The trial numbers only parents still at 0. A line that already has a serial
                    // continues from that line's highest serial; a new line starts after the
                    // server's last serial.
                    if( !isExistInput || indoor.IsParent)
                    { 
                        // 最上部の機器インデックスを見つける
                        int lastLocalRow = lastLocalSerialNo[indoor.Server];
                        // 所属インターフェースで終了したシリアルNo.
                        var excellLocalSerialNo = string.Format("{0}-{1}", indoor.InterfaceNo, indoor.LineAddress);

                        if (lastSystemLocalSerialNo[indoor.Server].ContainsKey(excellLocalSerialNo))
                        {
                            // 系統で最終で終了したシリアルno、シリアルno最大値を求める
                            var lastFreeSerialNo = lastSystemLocalSerialNo[indoor.Server][excellLocalSerialNo];
                            // Searches upward from the line's highest serial and wraps at
                            // maxIndoor; 0 means the search came back to its start and this unit
                            // is skipped.
                            var setSerialNo = GetFreeSerialNo(lastFreeSerialNo, maxIndoor, allLocalSerialNo[indoor.Server]);

                            // 採番不可
                            if (setSerialNo == 0)
                            {

                                // A result at or below the line's last serial means the search
                                // wrapped, so the whole trial is abandoned and the fallback pass
                                // numbers everything.
                                continue;
                            }
                            else if (setSerialNo <= lastFreeSerialNo)
                            {
                                // 採番不可
                                // 以降は補完処理で採番する
                                isMax = false;

                                continue;
                            }
                            else
                            {
                                // Trial numbers are kept apart from the settings until the trial
                                // succeeds; ModelID is the key, so a repeated ModelID would make
                                // Dictionary.Add throw.
                                indoorLocalSerialNo.Add(indoor.ModelID,setSerialNo);    // 【編集】ローカルシリアルNo.

                                allLocalSerialNo[indoor.Server].Add(setSerialNo);    // ローカルシリアルNo.の席
                                lastSystemLocalSerialNo[indoor.Server][excellLocalSerialNo] = setSerialNo;    // 系統で最後の値を更新

                                // ラストローカルシリアルNo.を更新
                                if (lastLocalSerialNo[indoor.Server] < setSerialNo)
                                { 
                                    lastLocalSerialNo[indoor.Server] = setSerialNo;
                                }
                            }
                        }
                        else
                        {
                            // For a new line, the search start moves two past the server's last
                            // serial when that stays below maxIndoor. Example: last 10 and limit
                            // 64 give a start of 12, so 13 is the first candidate, and a result at
                            // or below 12 abandons the trial.
                            if (lastLocalRow != 0 && lastLocalRow + 2 < maxIndoor)
                            {
                                lastLocalRow += 2;
                            }
                            // 最上段の機器のラストシリアルNo.より+2からの空席を見つける
                            var setSerialNo = GetFreeSerialNo(lastLocalRow, maxIndoor, allLocalSerialNo[indoor.Server]);

                            // 採番不可
                            if (setSerialNo == 0)
                            {
                                // No free number for this unit, so it stays at 0 and the trial
                                // goes on with the next one.
                                continue;
                            }
                            else if (setSerialNo <= lastLocalRow || lastLocalRow + 2 > maxIndoor)
                            {
                                // 表示順で最後のラストシリアルNo.以下ならば空席が無いため、採番不可
                                // 以降は補完処理で採番する
                                isMax = false;

                                // Abandoning also happens when the start plus 2 exceeds maxIndoor,
                                // which sends all remaining work to the fallback pass.
                                continue;
                            }
                            else
                            {
                                // 模擬採番終了
                                indoorLocalSerialNo.Add(indoor.ModelID, setSerialNo);    // 【編集】ローカルシリアルNo.

                                // The found number becomes the server's search start for the next
                                // new line, and it also opens this line's entry; the key was
                                // absent, as checked above, so Add succeeds.
                                lastLocalSerialNo[indoor.Server] = setSerialNo;    // 次の探索場所を更新
                                allLocalSerialNo[indoor.Server].Add(setSerialNo);    // ローカルシリアルNo.の席

                                lastSystemLocalSerialNo[indoor.Server].Add(excellLocalSerialNo, setSerialNo);    // 系統で最後の値を更新
                            }
                        }
                    }
                }
            }
            // データに反映 or 補完
            if (isMax)
            {
                // Trial numbers are written to the settings only when no abandonment occurred;
                // otherwise they are discarded.
                foreach (var indoor in indoorList)
                {
                    if (indoorLocalSerialNo.ContainsKey(indoor.ModelID))
                    {
                        indoor.LocalSerialNo = indoorLocalSerialNo[indoor.ModelID];  //【編集】
                    }
                }
            }
            else
            {
                // データに反映
                foreach (var indoor in indoorList)
                {
                    // The fallback numbers each parent still at 0 with the next free number after
                    // the server's pre-trial last serial, without the +2 gap or per-line tracking;
                    // a unit with no free number keeps 0.
                    if (indoor.LocalSerialNo == 0)
                    {
                        if (!isExistInput || indoor.IsParent)
                        {
                            //親機を採番してから子機を見つけて採番する
                            var currentSerialNo = lastLocalSerialNoCopy[indoor.Server];
                            var setSerialNo = GetFreeSerialNo(currentSerialNo, maxIndoor, allLocalSerialNoCopy[indoor.Server]);

                            if (setSerialNo != 0)
                            {
                                indoor.LocalSerialNo = setSerialNo;    // 【編集】
                                lastLocalSerialNoCopy[indoor.Server] = setSerialNo;    // 次の探索場所を更新
                                allLocalSerialNoCopy[indoor.Server].Add(setSerialNo);    // 設置済みに追加
                            }
                        }
                    }
                }
                // The fallback counters replace the trial counters, so the stored string reflects
                // whichever pass was applied. It is saved as values in key order, for example
                // {0:13, 1:5} becomes "13,5", and child settings are refreshed last so children
                // follow their newly numbered parents.
                lastLocalSerialNo = lastLocalSerialNoCopy;
            }
            //前回値を更新
            Settings.OptionSetting.LastLocalIndoorSerialNo = string.Join(",", lastLocalSerialNo.Select(x => x.Value));

            //子機の採番
            GridView.UpdateChildSetting();
        }

        /// <summary>
        /// Returns the first number after the given start that is not in the list, wrapping from
        /// maxSerialNo to 1. Example: start 5, max 8, used {5,6,7,8,1} tries 6, 7, 8, 1 and returns
        /// 2.
        /// </summary>
        private int GetFreeSerialNo(int setSerialNo, int maxSerialNo, List<int> localSerialNo)
        {
            var freeSerialNo = setSerialNo;
            do
            {
                setSerialNo++;
                if (setSerialNo > maxSerialNo)
                {
                    setSerialNo = 1;
                }
                // Coming back to the starting number means every candidate was checked and found
                // used, so 0 signals that none is free.
                if (setSerialNo == freeSerialNo)
                {
                    return 0;
                }
            } while (localSerialNo.Contains(setSerialNo));

            return setSerialNo;
        }

        /// <summary>
        /// Unique IDs are checked across all indoor settings; both errors point at row 0 of the
        /// LineAddress column because the offending unit is not looked up.
        /// </summary>
        private void ValidateUniqueID()
        {
            // 全インドアを抽出
            var indoors = Settings.GetIndoors();

            // 0がないかチェック
            if (indoors.Any(i => i.UniqueID == 0))
            {
                // A unique ID of 0 counts as unset and is rejected before duplicates are looked
                // for.
                throw new InadequateInputGridException(
                    this.GetMessage(MessageID.WNG907, "UniqueID"),
                    base.Grid,
                    "LineAddress",
                    0
                );
            }

            // 重複チェック
            var duplicates = indoors
                .Select(s => s.UniqueID)
                .GroupBy(x => x)
                .Where(g => g.Skip(1).Any());

            // A group with more than one member is a duplicate. Example: IDs {5, 7, 5} give a
            // group 5 of size 2, and the first such group throws WNG905.
            foreach (var dup in duplicates)
            {
                throw new InadequateInputGridException(
                    this.GetMessage(MessageID.WNG905, "UniqueID"),
                    base.Grid,
                    "LineAddress",
                    0
                );
            }
        }

        /// <summary>
        /// インドアが1台以上存在することのチェックを行います。
        /// </summary>
        private void CheckIndoorCountForBACnet()
        {
            // In simple detail-setting mode the count is not checked, so an empty list passes.
            if (Settings.SystemSetting.DetailSettingMode == SettingModeType.Simple) //詳細設定非表示の場合はスキップ。
            {
                return;
            }
            // インドアが0台
            if (this.Settings.GetIndoors().IsEmpty())
            {
                // With no indoor units there is no row to point at, so the error uses the integer
                // column and row overload with 0 and 0.
                throw new InadequateInputGridException(this.GetMessage(MessageID.WNG293), base.Grid, 0, 0);
            }
        }
        #endregion Methods
    }
}
