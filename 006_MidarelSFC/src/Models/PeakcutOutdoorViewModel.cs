/*
 * Shows one outdoor unit's peak-cut demand settings as a grid row. The identification fields are
 * read-only views of the OutdoorSetting. The four thresholds read and write its PeakCutDemand
 * directly, so edits land in the setting that was passed in, or in a fresh default one when null
 * was passed.
 */
using Midarel.Entity;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 最大需要通知通信設定（対設定）のビューモデル
    /// </summary>
    public class PeakcutOutdoorViewModel
    {
        /// <summary>
        /// リレーNo
        /// </summary>
        public int InterfaceNo
        {
            get { return Outdoor.InterfaceNo; }
        }

        /// <summary>
        /// ラインアドレス
        /// </summary>
        public int LineAddress
        {
            get { return Outdoor.LineAddress; }
        }

        /// <summary>
        /// 機種
        /// </summary>
        public string ModelName
        {
            // The model column comes from CombinatedModel.
            get { return Outdoor.CombinatedModel; }
        }

        /// <summary>
        /// 設備名称
        /// </summary>
        public string UnitName
        {
            get { return Outdoor.UnitName; }
        }

        /// <summary>
        /// ピークカット閾値 1
        /// </summary>
        public int Threshold1
        {
            // The four thresholds are stored as given. This class does not check that they rise
            // from 1 to 4 or that they stay in any range.
            get { return Outdoor.PeakCutDemand.DemandThreshold1; }
            set { Outdoor.PeakCutDemand.DemandThreshold1 = value; }
        }

        /// <summary>
        /// ピークカット閾値 2
        /// </summary>
        public int Threshold2
        {
            get { return Outdoor.PeakCutDemand.DemandThreshold2; }
            set { Outdoor.PeakCutDemand.DemandThreshold2 = value; }
        }

        /// <summary>
        /// ピークカット閾値 3
        /// </summary>
        public int Threshold3
        {
            get { return Outdoor.PeakCutDemand.DemandThreshold3; }
            set { Outdoor.PeakCutDemand.DemandThreshold3 = value; }
        }

        /// <summary>
        /// ピークカット閾値 4
        /// </summary>
        public int Threshold4
        {
            get { return Outdoor.PeakCutDemand.DemandThreshold4; }
            set { Outdoor.PeakCutDemand.DemandThreshold4 = value; }
        }

        /// <summary>
        /// 親フラグ
        /// </summary>
        public bool IsParent
        {
            // The parent flag is read-only and comes straight from the outdoor setting.
            get { return Outdoor.IsParent; }
        }

        /// <summary>
        /// 対アドレスの設定（ビル用マルチのみ）
        /// </summary>
        protected OutdoorSetting Outdoor { get; private set; }

        /// <summary> 設定データ </summary>
        protected Settings Settings { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public PeakcutOutdoorViewModel(OutdoorSetting outdoor, Settings settings)
        {
            // A null outdoor is replaced by a new default OutdoorSetting, so the accessors do not
            // dereference null. PeakCutDemand must still be non-null for the threshold properties
            // to work.
            Outdoor = outdoor ?? new OutdoorSetting();

            Settings = settings;
        }
    }
}
