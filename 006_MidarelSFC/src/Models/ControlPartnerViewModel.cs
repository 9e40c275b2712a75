/*
 * Wraps one connection-partner entity of the integrated controller's control software, exposing
 * its connection number and IP address for grid editing. Edits write straight into the entity, and
 * GetSetting returns that same entity.
 */
using Midarel.Entity;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 統合コントローラ制御ソフト接続相手のビューモデル
    /// </summary>
    public class ControlPartnerViewModel
    {
        /// <summary>
        /// コネクション番号
        /// </summary>
        public int No
        {
            get { return Partner.No; }
            set { Partner.No = value; }
        }

        /// <summary>
        /// IPアドレス
        /// </summary>
        public string IPAddress
        {
            get
            {
                // The value is shown through CheckAddressString and stored through
                // FixGridAddressValue, so the saved text may differ from what was typed.
                return StringUtility.CheckAddressString(Partner.IPAddress);
            }
            set
            {
                // 入力値として数字文字を抽出しIP形式を組み立てる
                Partner.IPAddress = StringUtility.FixGridAddressValue(value);
            }
        }

        /// <summary>
        /// 操作対象のリレーの設定
        /// </summary>
        protected ControlPartnerEntity Partner { get; private set; }

        /// <summary> 設定データ </summary>
        protected Settings Settings { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ControlPartnerViewModel(ControlPartnerEntity item, Settings settings)
        {
            // A null item becomes a new default entity, so the accessors and GetSetting never deal
            // with null.
            Partner = item ?? new ControlPartnerEntity();

            Settings = settings;
        }

        /// <summary>
        /// 操作対象のリレーの設定の取得
        /// </summary>
        /// <returns>操作対象のリレーの設定</returns>
        public ControlPartnerEntity GetSetting()
        {
            return Partner;
        }
    }
}
