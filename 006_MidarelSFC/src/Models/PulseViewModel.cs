/*
 * Presents one channel of a RelayInterface, picked from Relay.Channels by ChannelIndex, as a
 * pulse-input row. A non-empty BuiltInName makes the row built-in rather than standard, which
 * changes both the displayed unit number and the channel name. The constructors store the computed
 * name into the channel. Changing the function away from PowerMeter clears the channel's
 * pulse-specific values.
 */
using System;
using System.Collections.Generic;
using Midarel.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// パルスのViewModel。
    /// </summary>
    public class PulseViewModel
    {
        /// <summary>
        /// ユニットNo.。
        /// </summary>
        public string UnitNo
        {
            get
            {
                // Standard rows show a one-based number, so Index 0 gives "No.1". Built-in rows
                // show their built-in name instead.
                if (IsStandard)
                {
                    return string.Format("No.{0}", Index + 1);
                }
                else
                {
                    return BuiltInName;
                }
            }
        }
        /// <summary>
        /// 名称。
        /// </summary>
        public string Name => string.Format(IsStandard ? "WHE-1-{0}_{1}" : "CT_IN-{1}", Relay.InterfaceNo, ChannelNo);
        /// <summary>
        /// チャンネルNo.。
        /// </summary>
        public string ChannelNo => string.Format(@"{0}", ChannelIndex + 1);
        /// <summary>
        /// パルスタイプ。
        /// </summary>
        public IOFunctions IOFunction
        {
            get => Channel.IOFunction;
            set
            {
                Channel.IOFunction = value;
                // Any function other than PowerMeter clears the pulse constant, display name and
                // serial number, so power-meter values do not remain on a channel put to another
                // use.
                if (value != IOFunctions.PowerMeter)
                {
                    Channel.PulseConstants = 0;
                    Channel.DisplayName = string.Empty;
                    Channel.SerialNo = 0;
                }
            }
        }
        /// <summary>
        /// パルス定数。
        /// </summary>
        public double? PulseConstants
        {
            // A stored constant of 0 is shown as empty, and clearing the field stores 0.
            get => Channel.PulseConstants == 0 ? (double?)null : Channel.PulseConstants;
            set => Channel.PulseConstants = value.GetValueOrDefault();
        }
        /// <summary>
        /// 度管理機器管理用名称。
        /// </summary>
        public string DisplayName
        {
            get => Channel.DisplayName;
            set => Channel.DisplayName = value;
        }
        /// <summary>
        /// 内部インデックス。
        /// </summary>
        public int Index { get; private set; }
        /// <summary>
        /// 内部のchインデックス。
        /// </summary>
        public int ChannelIndex { get; private set; }
        /// <summary>
        /// 区分。
        /// </summary>
        public InterfaceCategory Category => !string.IsNullOrEmpty(BuiltInName) ? InterfaceCategory.BuiltIn : InterfaceCategory.Standard;
        /// <summary>
        /// 標準リレー。
        /// </summary>
        public bool IsStandard => Category == InterfaceCategory.Standard;
        /// <summary>
        /// パッケージ埋め込みリレー。
        /// </summary>
        public bool IsBuiltIn => Category == InterfaceCategory.BuiltIn;
        /// <summary>
        /// 区分。
        /// </summary>
        public enum InterfaceCategory
        {
            /// <summary>
            /// Category is BuiltIn exactly when BuiltInName is non-empty; otherwise it is Standard.
            /// </summary>
            Standard,
            BuiltIn,
        }
        /// <summary>
        /// モデル。
        /// </summary>
        protected RelayInterface Relay { get; private set; }
        /// <summary>
        /// chモデル。
        /// </summary>
        protected Channel Channel => Relay.Channels[ChannelIndex];
        /// <summary>
        /// パッケージ埋め込みリレーの名称。
        /// </summary>
        protected string BuiltInName { get; private set; }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="relay">モデル</param>
        /// <param name="index">モデルのインデックス</param>
        /// <param name="channelIndex">chのインデックス</param>
        public PulseViewModel(RelayInterface relay, int index, int channelIndex)
        {
            Relay = relay;
            Index = index;
            ChannelIndex = channelIndex;

            // Writes the computed name into the channel straight away. For a standard row,
            // InterfaceNo 3 and ChannelIndex 0 give "WHE-1-3_1".
            UpdateChannelName();
        }
        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="relay">モデル</param>
        /// <param name="index">モデルのインデックス</param>
        /// <param name="channelIndex">chのインデックス</param>
        /// <param name="builtInName">パッケージ埋め込みリレーの名称</param>
        public PulseViewModel(RelayInterface relay, int index, int channelIndex, string builtInName) : this(relay, index, channelIndex)
        {
            // The chained constructor has already stored the standard-form name while BuiltInName
            // was still null. The name is written again here in the built-in form, so ChannelIndex
            // 0 gives "CT_IN-1".
            BuiltInName = builtInName;

            UpdateChannelName();
        }
        /// <summary>
        /// 同じchかどうか。
        /// </summary>
        /// <param name="item">chモデル</param>
        /// <returns>true/false</returns>
        public bool IsSameChannel(Channel item) => Channel.Equals(item);
        /// <summary>
        /// chの名称を取得する。
        /// </summary>
        public void UpdateChannelName()
        {
            // Channel.Name is only set here. If Relay.InterfaceNo changes later, the stored name
            // keeps the old number until this runs again.
            Channel.Name = Name;
        }
    }
}
