/*
 * Wraps one foreign-device communication interface entity for grid editing. Each public property
 * reads and writes the wrapped entity directly, and GetSetting hands back that same entity, so
 * edits made through the view model are already in it. IP address and subnet mask values pass
 * through StringUtility on both read and write, so the text shown and the text stored can differ.
 */
using Midarel.Entity;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 統合コントローラ他社機器通信IF設定のビューモデル
    /// </summary>
    public class ControlForeignDeviceViewModel
    {
        /// <summary> 
        /// 他社機器通信IF 番号
        /// </summary>
        public int No
        {
            get { return ForeignDevice.No; }
            set { ForeignDevice.No = value; }
        }

        /// <summary> 
        /// 他社機器通信IF IPアドレス
        /// </summary>
        public string IPAddress
        {
            get
            {
                // The stored value goes through CheckAddressString before display. The setter
                // stores FixGridAddressValue's result rather than the raw input.
                return StringUtility.CheckAddressString(ForeignDevice.IPAddress);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                ForeignDevice.IPAddress = StringUtility.FixGridAddressValue(value);
            }
        }

        /// <summary> 
        /// 他社機器通信IF サブネットマスク
        /// </summary>
        public string SubnetMask
        {
            get
            {
                return StringUtility.CheckAddressString(ForeignDevice.SubnetMask);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                ForeignDevice.SubnetMask = StringUtility.FixGridAddressValue(value, true);
            }
        }

        /// <summary>
        /// 他社機器通信IF ポート番号
        /// </summary>
        public int PortNo
        {
            get { return ForeignDevice.PortNo; }
            set { ForeignDevice.PortNo = value; }
        }

        /// <summary> 
        /// 他社機器通信IF 送信間隔
        /// </summary>
        public int TransmissionInterval
        {
            get { return ForeignDevice.TransmissionInterval; }
            set { ForeignDevice.TransmissionInterval = value; }
        }

        /// <summary>
        /// 他社機器通信IFの設定
        /// </summary>
        protected ControlForeignDeviceEntity ForeignDevice { get; private set; }

        /// <summary> 設定データ </summary>
        protected Settings Settings { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ControlForeignDeviceViewModel(ControlForeignDeviceEntity item, Settings settings)
        {
            // A null item is replaced by a new default entity, so the property accessors never
            // meet a null ForeignDevice. In that case GetSetting returns the new entity.
            ForeignDevice = item ?? new ControlForeignDeviceEntity();

            Settings = settings;
        }

        /// <summary>
        /// 他社機器通信IFの設定の取得
        /// </summary>
        /// <returns>他社機器通信IFの設定</returns>
        public ControlForeignDeviceEntity GetSetting()
        {
            return ForeignDevice;
        }
    }
}
