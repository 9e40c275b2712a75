/*
 * Presents an outdoor unit either as a top-level record or as a child entry that belongs to a
 * parent OutdoorSetting. For a child, Current is the parent. The address, line address,
 * combination model, unit name, pulse channel and group number are then read and written on the
 * parent. ModelName, ModelNo and ModelID stay on the child's own Outdoor record. GetCopyBase
 * clones Current and returns a new top-level view model with the next usable line address.
 */
using System.Collections.Generic;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 室外機設置modelのviewmodel。
    /// </summary>
    public class OutdoorViewModel
    {
        /// <summary>
        /// 集中アドレス
        /// </summary>
        public int? Address
        {
            get => Current.InterfaceNo == 0 ? (int?)null : Current.InterfaceNo;
            set => Current.InterfaceNo = value.GetValueOrDefault();
        }
        /// <summary>
        /// 連携ライン
        /// </summary>
        public int? LineAddress
        {
            get => Current.LineAddress == 0 ? (int?)null : Current.LineAddress;
            // Assigned values go through WithInLineAddressMulti for the unit's link type before
            // they are stored, with the T2c link check turned off. Null goes in as 0.
            set => Current.LineAddress = Current.GetTccLinkType(Settings).WithInLineAddressMulti(value.GetValueOrDefault(), checkT2cLink: false);
        }
        /// <summary>
        /// 組合せ型番
        /// </summary>
        public string CombinatedModel
        {
            get => Current.CombinatedModel;
            set => Current.CombinatedModel = value;
        }
        /// <summary>
        /// モデル名。
        /// </summary>
        public string ModelName
        {
            get => Outdoor.ModelName;
            set => Outdoor.ModelName = value;
        }
        /// <summary>
        /// 室外機名称
        /// </summary>
        public string UnitName
        {
            get => Current.UnitName;
            set => Current.UnitName = value;
        }
        /// <summary>
        /// モデルNo。
        /// </summary>
        public int ModelNo => Outdoor.ModelNo;
        /// <summary>
        /// 親のパルスch。
        /// </summary>
        public int PowerMeterChannel
        {
            get => Current.PowerMeterChannel;
            set => Current.PowerMeterChannel = value;
        }
        /// <summary>
        /// 機器グループ連携用の番号。
        /// </summary>
        public int LocalSerialNo
        {
            get => Current.LocalSerialNo;
            set => Current.LocalSerialNo = value;
        }
        /// <summary>
        /// 親のID。
        /// </summary>
        public int ParentID => IsParent ? 0 : Parent.No;
        /// <summary>
        /// モデルID。
        /// </summary>
        public int ModelID
        {
            get => Outdoor.No;
            set => Outdoor.No = value;
        }
        /// <summary>
        /// 親かどうか。
        /// </summary>
        public bool IsParent => Parent == null;
        /// <summary>
        /// 元データか。
        /// </summary>
        protected OutdoorSetting Current => IsParent ? Outdoor : Parent;
        /// <summary>
        /// 元データ。
        /// </summary>
        protected OutdoorSetting Outdoor { get; private set; }
        /// <summary>
        /// 親のデータ。
        /// </summary>
        protected OutdoorSetting Parent { get; private set; }
        /// <summary>
        /// 対象物のデータ。
        /// </summary>
        protected Settings Settings { get; private set; }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="outdoor">元データ</param>
        /// <param name="settings">対象物データ</param>
        public OutdoorViewModel(OutdoorSetting outdoor, Settings settings)
        {
            Outdoor = outdoor;
            Settings = settings;
            // Overwrites the wrapped record's ModelNo with 1, so each top-level unit, including a
            // copy from GetCopyBase, is numbered 1.
            Outdoor.ModelNo = 1;
        }
        /// <summary>
        /// 初期化処理（子供用）。
        /// </summary>
        /// <param name="parent">親データ</param>
        /// <param name="settings">対象物データ</param>
        /// <param name="modelName">モデル名</param>
        /// <param name="childIndex">子供のインデックス</param>
        public OutdoorViewModel(OutdoorSetting parent, Settings settings, string modelName, int childIndex)
        {
            Parent = parent;
            Settings = settings;
            // A child gets a fresh OutdoorSetting holding only its model name and a one-based
            // number; for example, childIndex 2 gives ModelNo 3.
            Outdoor = new OutdoorSetting { ModelName = modelName, ModelNo = childIndex + 1 };
        }

        /// <summary>
        /// 次設定の内容を更新する。
        /// </summary>
        public OutdoorViewModel GetCopyBase()
        {
            // Clones Current, so copying a child copies its parent, and the result is a top-level
            // unit.
            var result = Current.Clone();

            result.LineAddress += 1;
            result.LocalSerialNo = 0;
            result.ObjectSerialNoList.Clear();
            // Example: line address 4 is incremented to 5. If the adjusted value comes back below
            // 5, the address two further on, 7, is tried. If that result is also below 5, or the
            // system default does not support T2c link, the line address becomes 0.
            var lineAddress = result.GetTccLinkType(Settings).WithInLineAddressMulti(result.LineAddress, checkT2cLink: false);
            if (lineAddress < result.LineAddress)
            {
                lineAddress = result.GetTccLinkType(Settings).WithInLineAddressMulti(result.LineAddress + 2, checkT2cLink: false);
                if (Settings.SystemDefault().SupportT2cLink == false || lineAddress < result.LineAddress)
                {
                    lineAddress = 0;
                }
            }
            result.LineAddress = lineAddress;
            // Only a non-empty name ending in a digit goes through IncrementString.
            if (result.UnitName.IsNotEmpty() && result.UnitName.IsNumericLastChar())
            {
                result.UnitName = StringUtils.IncrementString(result.UnitName);
            }

            // Going through the top-level constructor resets the copy's ModelNo to 1.
            return new OutdoorViewModel(result, Settings);
        }
        /// <summary>
        /// 元データの取得。
        /// </summary>
        /// <returns>Settingsで設定した室外機</returns>
        public OutdoorSetting GetParent() => Current;
    }
}
