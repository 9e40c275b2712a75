/*
 * Presents one IndoorSetting for editing, together with the indoor it belongs under when its
 * ParentID names another indoor in Settings. Address, LineAddress, ModelNo, names, the
 * general-purpose interface value and the remote control type are read and written on the wrapped
 * Indoor. CentralAddress, the display units, the group number, the outdoor number and the signal
 * channels go through Current, which is the parent whenever one was found, so editing a child
 * edits the parent's record. The constructor resolves the parent with UpdateParent and then runs
 * UpdateChild to copy the parent's shared values into the child's own record. GetCopyBase builds
 * the next unit from a clone and passes it back through the same constructor.
 */
using System.Collections.Generic;
using System.Linq;
using Midarel.Common.Util;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 室内機設置modelのviewmodel。
    /// </summary>
    public class IndoorViewModel
    {
        /// <summary>
        /// 室内機No.
        /// </summary>
        public int No
        {
            get => Indoor.ModelID;
            set => Indoor.ModelID = value;
        }
        /// <summary>
        /// 集中アドレス
        /// </summary>
        public int? Address
        {
            // A stored InterfaceNo of 0 is shown as no value, and null written back is stored as
            // 0. ModelNo, LineAddress and CentralAddress use the same mapping.
            get => Indoor.InterfaceNo == 0 ? (int?)null : Indoor.InterfaceNo;
            set => Indoor.InterfaceNo = value.GetValueOrDefault();
        }
        /// <summary>
        /// 集中コントローラアドレス
        /// </summary>
        public int? CentralAddress
        {
            // Goes through Current, so on a child this reads and writes the parent's
            // CentralAddress.
            get => Current.CentralAddress == 0 ? (int?)null : Current.CentralAddress;
            set => Current.CentralAddress = value.GetValueOrDefault();
        }
        /// <summary>
        /// 連携ライン
        /// </summary>
        public int? LineAddress
        {
            get => Indoor.LineAddress == 0 ? (int?)null : Indoor.LineAddress;
            set
            {
                Indoor.LineAddress = value.GetValueOrDefault();
                // Runs WithoutReferenceLineAddress after every assignment, including when null has
                // been stored as 0.
                Indoor.WithoutReferenceLineAddress();
            }
        }
        /// <summary>
        /// モデルNo.
        /// </summary>
        public int? ModelNo
        {
            get => Indoor.ModelNo == 0 ? (int?)null : Indoor.ModelNo;
            set => Indoor.ModelNo = value.GetValueOrDefault();
        }
        /// <summary>
        /// 親のID。
        /// </summary>
        public int ParentID
        {
            get => Indoor.ParentID;
            // Goes through UpdateParent with an explicit ID, which relinks Parent but does not
            // call UpdateChild. The child's own copies of the shared values stay as they were
            // until UpdateChild runs.
            set => UpdateParent(value);
        }
        /// <summary>
        /// モデル名。
        /// </summary>
        public string ModelName
        {
            get => Indoor.ModelName;
            set => Indoor.ModelName = value;
        }
        /// <summary>
        /// 内機偏差設定
        /// </summary>
        public double GeneralPurposeInterfaceIndoor
        {
            get => Indoor.GeneralPurposeInterfaceIndoor;
            set => Indoor.GeneralPurposeInterfaceIndoor = value;
        }
        /// <summary>
        /// 室内機名称
        /// </summary>
        public string UnitName
        {
            get => Indoor.UnitName;
            set => Indoor.UnitName = value;
        }
        /// <summary>
        /// リモコン種類。
        /// </summary>
        public RemoteControlType ConnectRemoteControl
        {
            get => Indoor.ConnectRemoteControl;
            set => Indoor.ConnectRemoteControl = value;
        }
        /// <summary>
        /// 表示単位-フロアー。
        /// </summary>
        public int FloorNo
        {
            // This and the following display-unit and channel properties use Current, so a child
            // shows its parent's values and writes into the parent's record.
            get => Current.FloorNo;
            set => Current.FloorNo = value;
        }
        /// <summary>
        /// テナント表示単位。
        /// </summary>
        public int TenantNo
        {
            get => Current.TenantNo;
            set => Current.TenantNo = value;
        }
        /// <summary>
        /// エリア表示単位。
        /// </summary>
        public int AreaNo
        {
            get => Current.AreaNo;
            set => Current.AreaNo = value;
        }
        /// <summary>
        /// 室外機番号。
        /// </summary>
        public int OutdoorUnitNo
        {
            get => Current.OutdoorUnitNo;
            set => Current.OutdoorUnitNo = value;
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
        /// ドア施錠警報信号ch。
        /// </summary>
        public int DoorLockChannel
        {
            get => Current.DoorLockChannel;
            set => Current.DoorLockChannel = value;
        }
        /// <summary>
        /// 火災警報信号。
        /// </summary>
        public int FireAlarmChannel
        {
            get => Current.FireAlarmChannel;
            set => Current.FireAlarmChannel = value;
        }
        /// <summary>
        /// 外部入力（停止）信号ch。
        /// </summary>
        public int InputStopChannel
        {
            get => Current.InputStopChannel;
            set => Current.InputStopChannel = value;
        }
        /// <summary>
        /// 外部入力（運転）信号ch。
        /// </summary>
        public int InputOperationChannel
        {
            get => Current.InputOperationChannel;
            set => Current.InputOperationChannel = value;
        }
        /// <summary>
        /// 外部出力（警報）信号ch。
        /// </summary>
        public int OutputAlarmChannel
        {
            get => Current.OutputAlarmChannel;
            set => Current.OutputAlarmChannel = value;
        }
        /// <summary>
        /// 外部出力（運転）信号ch。
        /// </summary>
        public int OutputOperationChannel
        {
            get => Current.OutputOperationChannel;
            set => Current.OutputOperationChannel = value;
        }
        /// <summary>
        /// 漏洩検知器警報出力信号ch。
        /// </summary>
        public int OutputRefrigerantLeakChannel
        {
            get => Current.OutputRefrigerantLeakChannel;
            set => Current.OutputRefrigerantLeakChannel = value;
        }
        /// <summary>
        /// パルスch。
        /// </summary>
        public int PowerMeterChannel
        {
            get => Current.PowerMeterChannel;
            set => Current.PowerMeterChannel = value;
        }

        /// <summary>
        /// 親かどうか。
        /// </summary>
        public bool IsParent => Parent == null;
        /// <summary>
        /// 元データか。
        /// </summary>
        protected IndoorSetting Current => IsParent ? Indoor : Parent;
        /// <summary>
        /// 元データ。
        /// </summary>
        protected IndoorSetting Indoor { get; private set; }
        /// <summary>
        /// 親データ。
        /// </summary>
        protected IndoorSetting Parent { get; private set; }
        /// <summary>
        /// 対象物のデータ。
        /// </summary>
        protected Settings Settings { get; private set; }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="indoor">元データ</param>
        /// <param name="settings">対象物データ</param>
        public IndoorViewModel(IndoorSetting indoor, Settings settings)
        {
            Indoor = indoor;
            Settings = settings;

            // UpdateParent with no argument keeps the stored ParentID and only looks up the
            // matching indoor. UpdateChild comes after it because it reads the resolved Parent.
            UpdateParent();
            UpdateChild();
        }

        /// <summary>
        /// 次設定の内容を更新する。
        /// </summary>
        public IndoorViewModel GetCopyBase()
        {
            // The result of Clone is cast back to IndoorSetting. The copy gets the next model
            // number and has both serial numbers cleared.
            var result = (IndoorSetting)Indoor.Clone();

            result.ModelNo += 1;

            result.LocalSerialNo = 0;
            result.ObjectSerialNo = 0;

            // Passes the incremented number through WithInUpper, with the per-line indoor maximum
            // from Settings as the bound.
            result.ModelNo = result.ModelNo.WithInUpper(Settings.GetIndoorMaxSameLine());

            // Only a non-empty name ending in a digit is passed to IncrementString; other names
            // are copied unchanged.
            if (result.UnitName.IsNotEmpty() && result.UnitName.IsNumericLastChar())
            {
                result.UnitName = StringUtils.IncrementString(result.UnitName);
            }

            // The constructor relinks the copy to the same parent through its ParentID. For a
            // child, UpdateChild then copies the parent's LocalSerialNo back over the zero set
            // above.
            return new IndoorViewModel(result, Settings);
        }
        /// <summary>
        /// 元データの取得。
        /// </summary>
        /// <returns>Settingsで設定した室内機</returns>
        public IndoorSetting GetSetting() => Indoor;
        /// <summary>
        /// 親のIDチェック。
        /// </summary>
        /// <param name="targetID">親のID</param>
        public void UpdateParent(int targetID = -1)
        {
            // A negative targetID, the default, writes the current ParentID back unchanged. A zero
            // or positive value assigns the new parent ID.
            Indoor.ParentID = targetID < 0 ? ParentID : targetID;

            // Only an explicit assignment of 0 detaches the unit: Parent is dropped and the group
            // serial number is reset. With the default argument, the lookup below runs even when
            // ParentID is 0, and Parent is null unless some indoor has ModelID 0.
            if (ParentID == 0 && targetID > -1)
            {
                Parent = null;
                Indoor.LocalSerialNo = 0;
            }
            else
            {
                // Takes the first indoor whose ModelID equals ParentID; for example, assigning 5
                // links to the indoor with ModelID 5. If none matches, Parent is null and the unit
                // counts as a parent.
                Parent = Settings.GetIndoors().FirstOrDefault(s => s.ModelID == ParentID);
            }
        }
        /// <summary>
        /// 子の設定をチェック。
        /// </summary>
        public void UpdateChild()
        {
            if (IsParent)
            {
                return;
            }

            // Copies CentralAddress, the display units, the group number and each signal channel
            // from the parent. OutdoorUnitNo is read through Current but is not copied.
            Indoor.FloorNo = Parent.FloorNo;
            Indoor.TenantNo = Parent.TenantNo;
            Indoor.AreaNo = Parent.AreaNo;
            Indoor.CentralAddress = Parent.CentralAddress;
            Indoor.LocalSerialNo = Parent.LocalSerialNo;
            Indoor.DoorLockChannel = Parent.DoorLockChannel;
            Indoor.FireAlarmChannel = Parent.FireAlarmChannel;
            Indoor.PowerMeterChannel = Parent.PowerMeterChannel;
            Indoor.InputStopChannel = Parent.InputStopChannel;
            Indoor.InputOperationChannel = Parent.InputOperationChannel;
            Indoor.OutputAlarmChannel = Parent.OutputAlarmChannel;
            Indoor.OutputOperationChannel = Parent.OutputOperationChannel;
            Indoor.OutputRefrigerantLeakChannel = Parent.OutputRefrigerantLeakChannel;
        }
        /// <summary>
        /// ゾーンのNo.を取得する。
        /// </summary>
        /// <param name="type">ゾーンタイプ</param>
        public int GetZoneNameNo(ZoneNameItems type)
        {
            // Zone numbers are kept on Indoor rather than through Current, so a child keeps its
            // own.
            return Indoor.GetZoneNameNo(type);
        }
        /// <summary>
        /// ゾーンのNo.を設定する。
        /// </summary>
        /// <param name="type">ゾーンタイプ</param>
        public void SetZoneNameNo(ZoneNameItems type, int no)
        {
            Indoor.SetZoneNameNo(type, no);
        }
    }
}
