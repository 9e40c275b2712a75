/*
 * Builds one row of the relay communication test list of connected units. The display number and
 * caution highlight both come from the ConnectedDeviceType given at construction. The constructor
 * copies numbers out of the given IndoorSetting once, so later changes to that setting do not
 * reach the row. TargetDeviceNo and IsCautionData then branch on the stored type each time they
 * are read.
 */
using System;
using Midarel.Entity;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// リレー通信テスト接続機種一覧ビューモデル
    /// </summary>
    public class ConnectedDeviceListViewModel
    {
        /// <summary>
        /// Members have explicit values 0 to 2. Any other value cast to this type falls into the
        /// default branches below, which treat it like TccLink.
        /// </summary>
        public enum ConnectedDeviceType
        {
            /// <summary>
            /// TCC-Linkテスト用
            /// </summary>
            TccLink = 0,
            /// <summary>
            /// ラインアドレステスト用
            /// </summary>
            LineAddress = 1,
            /// <summary>
            /// 親室内機テスト用
            /// </summary>
            ParentIndoor = 2
        }

        /// <summary> リレーNo </summary>
        public int InterfaceNo { get; private set; }

        /// <summary> ラインアドレス </summary>
        public int LineAddress { get; private set; }

        /// <summary> 親室内機No </summary>
        public int ParentIndoorNo { get; private set; }

        /// <summary> 接続機種数 </summary>
        public int ConnectedIndoorCount { get; private set; }

        /// <summary> 対象装置No表示用 </summary>
        public string TargetDeviceNo
        {
            get
            {
                // Example: InterfaceNo 2 and LineAddress 7 give "2 - 7" for a LineAddress row. A
                // ParentIndoor row shows only ParentIndoorNo, which the constructor takes from
                // ModelID.
                switch(Type)
                {
                    // ラインアドレス、親室内機の時はサフィックスを付ける
                    case ConnectedDeviceType.LineAddress:
                        return string.Format("{0} - {1}", InterfaceNo, LineAddress);
                    case ConnectedDeviceType.ParentIndoor:
                        return string.Format("{0}", ParentIndoorNo);
                    default:
                        return string.Format("{0}", InterfaceNo);
                }
            }
        }

        /// <summary> 要注意データ（行の文字を強調表示させる） </summary>
        public bool IsCautionData
        {
            get
            {
                // A ParentIndoor row is flagged above 8 units and every other row above 64. For
                // example, a count of 9 marks a ParentIndoor row but not a TccLink row, and a
                // count of 64 marks neither.
                switch(Type)
                {
                    case ConnectedDeviceType.LineAddress:
                        return ConnectedIndoorCount > 64;
                    case ConnectedDeviceType.ParentIndoor:
                        return ConnectedIndoorCount > 8;
                    default:
                        return ConnectedIndoorCount > 64;
                }
            }
        }

        /// <summary>
        /// 一覧表示分類
        /// </summary>
        protected ConnectedDeviceType Type { get; private set; }

        /// <summary>コンストラクタ</summary>
        public ConnectedDeviceListViewModel(ConnectedDeviceType type, int connectedCount, IndoorSetting parentIndoor)
        {
            Type = type;
            ConnectedIndoorCount = connectedCount;
            // parentIndoor is dereferenced without a null check, so it must not be null.
            InterfaceNo = parentIndoor.InterfaceNo;

            // TccLink leaves LineAddress and ParentIndoorNo at 0. ParentIndoor also fills
            // LineAddress, although TargetDeviceNo does not show it for that type.
            switch (Type)
            {
                case ConnectedDeviceType.LineAddress:
                    LineAddress = parentIndoor.LineAddress;
                    break;
                case ConnectedDeviceType.ParentIndoor:
                    LineAddress = parentIndoor.LineAddress;
                    ParentIndoorNo = parentIndoor.ModelID;
                    break;
            }
        }
    }
}
