using System;
using Midarel.Entity;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 集中アドレスのViewModel。
    /// </summary>
    public class AddressViewModel
    {
        /// <summary>
        /// 仕様。
        /// </summary>
        public string SystemName { get; private set; }
        /// <summary>
        /// 内機タイプ。
        /// </summary>
        public InterfaceType Type { get; private set; }
        /// <summary>
        /// インデックス。
        /// </summary>
        public int Index { get; private set; }
        /// <summary>
        /// ユニットNo.。
        /// </summary>
        public string UnitNo => string.Format("No.{0}", Index + 1);
        /// <summary>
        /// 集中アドレス。
        /// </summary>
        public int Address
        {
            // Edits the relay directly, so every view model over the same relay sees the change.
            get => Relay.InterfaceNo;
            set => Relay.InterfaceNo = value;
        }
        /// <summary>
        /// TCS-neType。
        /// </summary>
        public bool IsTcsNet => Type == InterfaceType.TcsNet;
        /// <summary>
        /// デジタルI/FType。
        /// </summary>
        public bool IsDigitalIO => Type == InterfaceType.DigitalIO;
        /// <summary>
        /// パルスType。
        /// </summary>
        public bool IsPulse => Type == InterfaceType.Pulse;
        /// <summary>
        /// モデル。
        /// </summary>
        protected RelayInterface Relay { get; private set; }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="relay">モデル</param>
        /// <param name="type">内機タイプ</param>
        /// <param name="index">インデックス</param>
        /// <param name="systemName">仕様</param>
        public AddressViewModel(RelayInterface relay, InterfaceType type, int index, string systemName)
        {
            Relay = relay;
            Type = type;
            Index = index;
            SystemName = systemName;
        }
        /// <summary>
        /// 内機タイプ。
        /// </summary>
        public enum InterfaceType
        {
            TcsNet,
            DigitalIO,
            Pulse,
        }

    }
}
