/*
 * Builds a read-only row describing a custom indoor unit's assignment. Model ID, meter channel,
 * outdoor unit number and model name are all filled once in the constructor.
 */
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// カスタム室内機の割当情報のビューモデル
    /// </summary>
    public class CustomViewModel
    {
        /// <summary>
        /// モデルID
        /// </summary>
        public int ModelID { get; private set; }

        /// <summary>
        /// モデル
        /// </summary>
        public string ModelName { get; private set; }

        /// <summary>
        /// 対アドレス
        /// </summary>
        public int OutdoorUnitAddress
        {
            // Always 1; nothing is read from the setting.
            get { return 1; }
        }

        /// <summary>
        /// 計量計装置
        /// </summary>
        public int PowerMeterChannel { get; private set; }

        /// <summary>
        /// 対表示番号
        /// </summary>
        public int OutdoorUnitNo { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public CustomViewModel(IndoorSetting indoor, Settings settings, EquipmentEntity equipment)
        {
            ModelID = indoor.ModelID;
            PowerMeterChannel = indoor.PowerMeterChannel;
            // Side effect: the OutdoorUnitNo of the passed IndoorSetting is overwritten with the
            // result of GetCustomOutdoorNo before it is copied here.
            indoor.OutdoorUnitNo = ConstUtility.GetCustomOutdoorNo(settings, indoor.ModelType);
            OutdoorUnitNo = indoor.OutdoorUnitNo;

            var inCap = equipment.GetIndoorCapacity(indoor.ModelType, indoor.CapacityNo);
            // If no indoor capacity matches ModelType and CapacityNo, ModelName stays null while
            // the other properties are already set. A missing outdoor capacity also leaves it null
            // through the ?. operator.
            if (inCap == null)
            {
                return;
            }

            ModelName = equipment
                .GetOutdoorCapacity(indoor.UnitType, inCap.OutdoorNo)?.Name;
        }
    }
}
