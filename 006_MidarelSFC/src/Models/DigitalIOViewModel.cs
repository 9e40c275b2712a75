/*
 * Describes one channel of a digital I/O relay interface, either on a standard interface unit or
 * on a built-in I/O. It derives the unit label, channel number and channel name from the relay,
 * the unit index and the channel index. The channel itself is looked up in Relay.Channels on every
 * access. UpdateChannelName writes the computed name back into that channel's Name, so the view
 * model changes the shared RelayInterface.
 */
using Midarel.Entity;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// デジタルIOのビューモデル
    /// </summary>
    public class DigitalIOViewModel
    {
        /// <summary>
        /// インターフェース分類
        /// </summary>
        public enum InterfaceCategory
        {
            Standard,
            BuiltIn,
        }

        /// <summary>
        /// チャンネル分類
        /// </summary>
        public enum ChannelType
        {
            Input,
            Output,
        }

        /// <summary>
        /// ユニット番号
        /// </summary>
        public string UnitNo
        {
            get
            {
                // Example: Index 0 on a standard interface shows "No.1". A built-in interface
                // shows its BuiltInName instead.
                return (IsStandard) ? string.Format("No.{0}", Index + 1) : BuiltInName;
            }
        }

        /// <summary>
        /// 名称
        /// </summary>
        public string Name
        {
            get
            {
                var ioType = (IsInput) ? "IN" : "OUT";
                // Example: a standard interface with InterfaceNo 2 and ChannelIndex 9 gives
                // "DIO-1-2_OUT-2". A built-in interface with ChannelIndex 3 gives "CT_IN-4".
                return (IsStandard)
                    ? $"DIO-1-{Relay.InterfaceNo}_{ioType}-{ChannelNo}"
                    : $"CT_{ioType}-{ChannelNo}";
            }
        }

        /// <summary>
        /// チャンネル分類
        /// </summary>
        public ChannelType Type
        {
            get
            {
                // Channel indexes 0 to 7 are inputs, and index 8 upward are outputs.
                if (ChannelIndex <= 7)
                {
                    return ChannelType.Input;
                }
                return ChannelType.Output;
            }
        }

        /// <summary>
        /// チャンネル番号
        /// </summary>
        public string ChannelNo
        {
            get
            {
                // Inputs are numbered index + 1 and outputs index - 7, so both groups start at 1.
                // Index 0 gives 1, index 8 gives 1 and index 15 gives 8.
                return (IsInput)
                    ? $"{ChannelIndex + 1}"
                    : $"{ChannelIndex - 7}";
            }
        }

        /// <summary>
        /// 入出力区分
        /// </summary>
        public IOFunctions IOFunction
        {
            get { return Channel.IOFunction; }
            set
            {
                Channel.IOFunction = value;
                // Choosing General also resets GeneralSignal to Positive. Other functions leave
                // GeneralSignal as it was.
                if (value == IOFunctions.General)
                {
                    Channel.GeneralSignal = SignalLogics.Positive;
                }
            }
        }

        /// <summary>
        /// 信号論理区分
        /// </summary>
        public SignalLogics SignalLogic
        {
            get { return Channel.SignalLogic; }
            set { Channel.SignalLogic = value; }
        }

        /// <summary>
        /// 出力信号の種類（リレー接続設定）
        /// </summary>
        public SignalLogics GeneralSignal
        {
            get { return Channel.GeneralSignal; }
            set { Channel.GeneralSignal = value; }
        }

        /// <summary>
        /// ユニット番号の順序
        /// </summary>
        public int Index { get; private set; }

        /// <summary>
        /// チャンネルの順序
        /// </summary>
        public int ChannelIndex { get; private set; }

        /// <summary>
        /// インターフェース分類
        /// </summary>
        public InterfaceCategory Category
        {
            get
            {
                // Only BuiltInName decides the category: null or empty means standard, and any
                // other text means built-in.
                return (string.IsNullOrEmpty(BuiltInName)) ? InterfaceCategory.Standard : InterfaceCategory.BuiltIn;
            }
        }

        /// <summary>
        /// 標準
        /// </summary>
        public bool IsStandard
        {
            get { return Category == InterfaceCategory.Standard; }
        }

        /// <summary>
        /// 組込
        /// </summary>
        public bool IsBuiltIn
        {
            get { return Category == InterfaceCategory.BuiltIn; }
        }

        /// <summary>
        /// 入力
        /// </summary>
        public bool IsInput
        {
            get { return Type == ChannelType.Input; }
        }

        /// <summary>
        /// 出力
        /// </summary>
        public bool IsOutput
        {
            get { return Type == ChannelType.Output; }
        }

        /// <summary>
        /// デジタルIOインターフェースの設定
        /// </summary>
        protected RelayInterface Relay { get; private set; }

        /// <summary>
        /// チャンネル
        /// </summary>
        protected Channel Channel
        {
            // The channel is read through Relay each time, so ChannelIndex must be a valid index
            // into Relay.Channels.
            get { return Relay.Channels[ChannelIndex]; }
        }

        /// <summary>
        /// 組み込みIO名称
        /// </summary>
        protected string BuiltInName { get; private set; } = null;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DigitalIOViewModel(RelayInterface relay, int index, int channelIndex)
        {
            Relay = relay;
            Index = index;
            ChannelIndex = channelIndex;
            // At this point BuiltInName is still null, so the standard name form is written.
            UpdateChannelName();
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DigitalIOViewModel(RelayInterface relay, int index, int channelIndex, string builtInName)
            : this(relay, index, channelIndex)
        {
            BuiltInName = builtInName;
            // Runs again after BuiltInName is set. Without this call, the channel would keep the
            // standard name written by the chained constructor.
            UpdateChannelName();
        }


        public bool IsSameChannel(Channel item)
        {
            // Delegates to Channel's Equals, comparing against the channel this row currently
            // points at.
            return Channel.Equals(item);
        }

        public void UpdateChannelName()
        {
            // Name is recomputed on each call, so a later change to the relay's InterfaceNo
            // reaches Channel.Name only when this method runs again.
            Channel.Name = Name;
        }
    }
}
