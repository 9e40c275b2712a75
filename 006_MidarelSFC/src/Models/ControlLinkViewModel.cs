/*
 * Wraps one control link entity of the integrated controller for grid editing, mapping each column
 * property straight onto the wrapped entity. The IP address goes through StringUtility on read and
 * write; every other property passes values through unchanged. The constructor guarantees a
 * non-null entity, and GetSetting returns that same instance with all edits applied.
 */
using Midarel.Entity;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 統合コントローラ制御リンクのビューモデル
    /// </summary>
    public class ControlLinkViewModel
    {
        /// <summary>
        /// コネクション番号
        /// </summary>
        public int No
        {
            get { return Link.No; }
            set { Link.No = value; }
        }

        /// <summary>
        /// 他サーバ番号
        /// </summary>
        public int ServerNo
        {
            get { return Link.ServerNo; }
            set { Link.ServerNo = value; }
        }

        /// <summary>
        /// 読み出し信号番号
        /// </summary>
        public int SignalNo
        {
            get { return Link.SignalNo; }
            set { Link.SignalNo = value; }
        }

        /// <summary>
        /// デバイスオブジェクト番号
        /// </summary>
        public int DeviceObjectNo
        {
            get { return Link.DeviceObjectNo; }
            set { Link.DeviceObjectNo = value; }
        }

        /// <summary>
        /// IPアドレス
        /// </summary>
        public string IPAddress
        {
            get
            {
                // Display uses CheckAddressString on the stored text. The setter stores
                // FixGridAddressValue's output, so a typed value may be reformatted before it is
                // kept.
                return StringUtility.CheckAddressString(Link.IPAddress);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                Link.IPAddress = StringUtility.FixGridAddressValue(value);
            }
        }

        /// <summary>
        ///他サーバポート番号
        /// </summary>
        public int PortNo
        {
            get { return Link.PortNo; }
            set { Link.PortNo = value; }
        }

        /// <summary>
        /// 入出力区分
        /// </summary>
        public IOFunctions IOFunction
        {
            // Setting the I/O function here changes only IOFunction. Unlike
            // DigitalIOViewModel.IOFunction, this setter leaves GeneralSignal as it was.
            get { return Link.IOFunction; }
            set { Link.IOFunction = value; }
        }

        /// <summary>
        /// オブジェクトタイプ
        /// </summary>
        public ControlObjectTypes ObjectType
        {
            get { return Link.ObjectType; }
            set { Link.ObjectType = value; }
        }

        /// <summary>
        /// オブジェクト番号
        /// </summary>
        public int ObjectNo
        {
            get { return Link.ObjectNo; }
            set { Link.ObjectNo = value; }
        }

        /// <summary>
        /// 信号論理区分
        /// </summary>
        public SignalLogics SignalLogic
        {
            get { return Link.SignalLogic; }
            set { Link.SignalLogic = value; }
        }

        /// <summary>
        /// 信号名称
        /// </summary>
        public string SignalName
        {
            // The signal name is stored as given, with no trimming or length check in this class.
            get { return Link.SignalName; }
            set { Link.SignalName = value; }
        }
        
        /// <summary>
        /// 出力信号の種類（リレー接続設定）
        /// </summary>
        public SignalLogics GeneralSignal
        {
            // GeneralSignal uses the same SignalLogics type as SignalLogic but is a separate field
            // of the entity, so the two can hold different values.
            get { return Link.GeneralSignal; }
            set { Link.GeneralSignal = value; }
        }

        /// <summary>
        /// 操作対象の設定
        /// </summary>
        protected ControlLinkEntity Link { get; private set; }

        /// <summary> 設定データ </summary>
        protected Settings Settings { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ControlLinkViewModel(ControlLinkEntity item, Settings settings)
        {
            // A null item becomes a new default ControlLinkEntity. Because Link is only assigned
            // here, no accessor needs a null check and GetSetting always returns an object.
            Link = item ?? new ControlLinkEntity();

            Settings = settings;
        }

        /// <summary>
        /// 操作対象の設定の取得
        /// </summary>
        /// <returns>操作対象の設定</returns>
        public ControlLinkEntity GetSetting()
        {
            // Returns the wrapped instance itself, not a copy, so the caller sees every change
            // made through the setters.
            return Link;
        }
    }
}
