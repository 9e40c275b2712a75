/*
 * Wraps one server setting for the server equipment grid. Names, counts and the address setting
 * type pass straight through to the ServerSetting. IP address, subnet mask, default gateway and
 * DNS go through StringUtility on read and write. The interface arrays are exposed without
 * setters, and IsHidden compares the wrapped server with Settings.TargetServer(), so rows other
 * than the target server can be marked hidden.
 */
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// サーバー設備のビューモデル
    /// </summary>
    public class ServerViewModel
    {
        /// <summary>
        /// サーバ番号
        /// </summary>
        public int No
        {
            get { return Server.No; }
            set { Server.No = value; }
        }

        /// <summary>
        /// リモートコントローラでのサーバ名称
        /// </summary>
        public string MasterName
        {
            get { return Server.MasterName; }
            set { Server.MasterName = value; }
        }

        /// <summary>
        /// ビルマルチ用コントローラでのサーバ名称
        /// </summary>
        public string Name
        {
            get { return Server.Name; }
            set { Server.Name = value; }
        }

        /// <summary>
        /// サーバアドレス設定方式
        /// </summary>
        public SettingMethodType AddressSettingType
        {
            get { return Server.AddressSettingType; }
            set { Server.AddressSettingType = value; }
        }

        /// <summary>
        /// IPアドレス
        /// </summary>
        public string IPAddress
        {
            get
            {
                // CheckAddressString formats the stored value for display. The setter keeps
                // FixGridAddressValue's result, so typed text may be reformatted.
                return StringUtility.CheckAddressString(Server.IPAddress);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                Server.IPAddress = StringUtility.FixGridAddressValue(value);
            }
        }

        /// <summary>
        /// サブネットマスク
        /// </summary>
        public string SubnetMask
        {
            get
            {
                return StringUtility.CheckAddressString(Server.SubnetMask);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                Server.SubnetMask = StringUtility.FixGridAddressValue(value, true);
            }
        }

        /// <summary>
        /// デフォルトゲートウェイ
        /// </summary>
        public string DefaultGateway
        {
            get
            {
                return StringUtility.CheckAddressString(Server.DefaultGateway);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                Server.DefaultGateway = StringUtility.FixGridAddressValue(value);
            }
        }

        /// <summary>
        /// TCCNET-IF設定
        /// </summary>
        public RelayInterface[] TcsNetInterface
        {
            // The property has no setter, so the array cannot be replaced through this class.
            // TcsNetCount is a separate value and is not tied to the array's length here.
            get { return Server.TcsNetInterface; }
        }

        /// <summary> 
        /// TCCNET-IF台数
        /// </summary>
        public int TcsNetCount
        {
            get { return Server.TcsNetCount; }
            set { Server.TcsNetCount = value; }
        }

        /// <summary>
        /// デジタルIO-IF設定
        /// </summary>
        public RelayInterface[] DigitalIOInterface
        {
            get { return Server.DigitalIOInterface; }
        }

        /// <summary> 
        /// デジタルIO-IF台数
        /// </summary>
        public int DigitalIOCount
        {
            // Like the other counts, DigitalIOCount is set independently of DigitalIOInterface,
            // and nothing here resizes the array.
            get { return Server.DigitalIOCount; }
            set { Server.DigitalIOCount = value; }
        }

        /// <summary>
        /// パルスIF設定
        /// </summary>
        public RelayInterface[] PulseInterface
        {
            get { return Server.PulseInterface; }
        }

        /// <summary> 
        /// パルスIF台数
        /// </summary>
        public int PulseCount
        {
            get { return Server.PulseCount; }
            set { Server.PulseCount = value; }
        }

        /// <summary>
        /// 組込IO設定
        /// </summary>
        public RelayInterface[] BuiltInIOInterface
        {
            // Built-in I/O has no matching count property here.
            get { return Server.BuiltInIOInterface; }
        }

        /// <summary>
        /// プロキシサーバー
        /// </summary>
        public string Proxy
        {
            // The proxy is stored as typed, without the address helpers used for Dns and the other
            // addresses.
            get { return Server.Proxy; }
            set { Server.Proxy = value; }
        }

        /// <summary>
        /// DNSサーバー
        /// </summary>
        public string Dns
        {
            get
            {
                return StringUtility.CheckAddressString(Server.Dns);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                Server.Dns = StringUtility.FixGridAddressValue(value);
            }
        }

        /// <summary> 
        /// 非操作対象データYN
        /// </summary>
        public bool IsHidden
        {
            // Uses Equals, so the result depends on ServerSetting's equality. Settings must be
            // non-null here, because the constructor does not check it.
            get { return !Settings.TargetServer().Equals(Server); }
        }

        /// <summary>
        /// サーバー設備の設定
        /// </summary>
        protected ServerSetting Server { get; private set; }

        /// <summary> 設定データ </summary>
        protected Settings Settings { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ServerViewModel(ServerSetting server, Settings settings)
        {
            // A null server is replaced by a new default ServerSetting, so the accessors never
            // dereference null.
            Server = server ?? new ServerSetting();

            Settings = settings;
        }
    }
}
