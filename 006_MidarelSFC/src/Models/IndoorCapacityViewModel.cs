/*
 * Exposes one IndoorCapacity record as bindable properties. Every getter and setter reads or
 * writes the wrapped BaseModel directly, so the view model keeps no values of its own. The
 * unit-type booleans each show one bit of the UnitTypes flag value, and their setters go through
 * SetUnitType, which toggles bits and makes two of the types exclusive. The four combined-model
 * properties address positions in the CombinedModel list; writing one goes through
 * SetCombinedModel, which pads the list, stores the name and then drops blank entries so the names
 * stay packed. GetCapacity hands back the same model instance, while Clone wraps the model's own
 * clone.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Midarel.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 室内機容量のモデルのViewModel
    /// </summary>
    public class IndoorCapacityViewModel
    {
        /// <summary>
        /// 機種No.
        /// </summary>
        public int No
        {
            get => BaseModel.No;
            set => BaseModel.No = value;
        }
        /// <summary>
        /// 名称。
        /// </summary>
        public string Name
        {
            get => BaseModel.Name;
            set => BaseModel.Name = value;
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_Mini
        {
            // The getter is true while the MiniSMMS bit is set. The setter does not read the
            // assigned bool and passes the bit to SetUnitType, so each assignment flips it. The
            // unit-type properties below follow the same pattern with their own bit.
            get => BaseModel.UnitType.HasFlag(UnitTypes.MiniSMMS);
            set => SetUnitType(UnitTypes.MiniSMMS);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SMMS
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SMMS);
            set => SetUnitType(UnitTypes.SMMS);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SHRM
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SHRM);
            set => SetUnitType(UnitTypes.SHRM);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_DISDI
        {
            // DI_SDI is one of the two types SetUnitType treats as exclusive: turning it on clears
            // every other unit-type bit.
            get => BaseModel.UnitType.HasFlag(UnitTypes.DI_SDI);
            set => SetUnitType(UnitTypes.DI_SDI);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SMMSI
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SMMSI);
            set => SetUnitType(UnitTypes.SMMSI);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_Other
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.Other);
            set => SetUnitType(UnitTypes.Other);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SHRMI
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SHRMI);
            set => SetUnitType(UnitTypes.SHRMI);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SMMSE
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SMMSE);
            set => SetUnitType(UnitTypes.SMMSE);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SHRME
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SHRME);
            set => SetUnitType(UnitTypes.SHRME);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_MiniSMMSE
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.MiniSMMSE);
            set => SetUnitType(UnitTypes.MiniSMMSE);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SMMS7
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SMMS7);
            set => SetUnitType(UnitTypes.SMMS7);
        }
        /// <summary>
        /// 室内機タイプ。
        /// </summary>
        public bool UnitType_SMMSU
        {
            get => BaseModel.UnitType.HasFlag(UnitTypes.SMMSU);
            set => SetUnitType(UnitTypes.SMMSU);
        }
        /// <summary>
        /// 接続室外機No.。
        /// </summary>
        public int OutdoorNo
        {
            get => BaseModel.OutdoorNo;
            set => BaseModel.OutdoorNo = value;
        }
        /// <summary>
        /// 第1室内機の型式。
        /// </summary>
        public string CombinedModel1
        {
            // Reads position 0 through GetIndexItem with string.Empty given as the default.
            // SetCombinedModel removes blank entries, so a later name can shift into this position
            // after an earlier one is cleared.
            get => BaseModel.CombinedModel.GetIndexItem(0, string.Empty);
            set => SetCombinedModel(0, value);
        }
        /// <summary>
        /// 第2室内機の型式。
        /// </summary>
        public string CombinedModel2
        {
            get => BaseModel.CombinedModel.GetIndexItem(1, string.Empty);
            set => SetCombinedModel(1, value);
        }
        /// <summary>
        /// 第3室内機の型式。
        /// </summary>
        public string CombinedModel3
        {
            get => BaseModel.CombinedModel.GetIndexItem(2, string.Empty);
            set => SetCombinedModel(2, value);
        }
        /// <summary>
        /// 第4室内機の型式。
        /// </summary>
        public string CombinedModel4
        {
            get => BaseModel.CombinedModel.GetIndexItem(3, string.Empty);
            set => SetCombinedModel(3, value);
        }
        /// <summary>
        /// 馬力。
        /// </summary>
        public double HorsePower
        {
            get => BaseModel.HorsePower;
            set => BaseModel.HorsePower = value;
        }
        /// <summary>
        /// 消費電力。
        /// </summary>
        public double PowerConsumption
        {
            get => BaseModel.PowerConsumption;
            set => BaseModel.PowerConsumption = value;
        }
        /// <summary>
        /// T2c連携の判定タイプ。
        /// </summary>
        public int TccLinkDecisionType
        {
            // Exposes the enum as its underlying int for binding. The setter casts any int back,
            // and a C# enum cast accepts values that are not named members.
            get => (int)BaseModel.TccLinkDecisionType;
            set => BaseModel.TccLinkDecisionType = (TccLinkDecisionType)value;
        }
        /// <summary>
        /// 編集できるかどうか。
        /// </summary>
        public bool IsEditable => BaseModel.IsUserModel;

        /// <summary>
        /// モデル。
        /// </summary>
        protected IndoorCapacity BaseModel { get; private set; }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="model">室内機モデル</param>
        public IndoorCapacityViewModel(IndoorCapacity model)
        {
            // Keeps a reference to the caller's model, so edits made through this view model
            // change that object.
            BaseModel = model;
        }

        /// <summary>
        /// クローンを取得する。
        /// </summary>
        /// <returns>新しいViewModel</returns>
        public IndoorCapacityViewModel Clone()
        {
            // Wraps the result of BaseModel.Clone() instead of the current instance, so the new
            // view model does not share BaseModel with this one.
            return new IndoorCapacityViewModel(BaseModel.Clone());
        }
        /// <summary>
        /// 機種を取得する。
        /// </summary>
        /// <returns>モデル</returns>
        public IndoorCapacity GetCapacity() => BaseModel;
        /// <summary>
        /// 室内機タイプを設定する。
        /// </summary>
        /// <param name="type">室内機タイプ</param>
        private void SetUnitType(UnitTypes type)
        {
            // For DI_SDI and Other, the AND keeps only that bit before the XOR below. For example,
            // SMMS|Other & Other gives Other, and the XOR then clears it to none. SMMS & Other
            // gives none, and the XOR then gives Other. Selecting either type therefore leaves it
            // as the only bit set.
            if (type == UnitTypes.DI_SDI || type == UnitTypes.Other)
            {
                BaseModel.UnitType &= type;
            }

            // The XOR toggles just the requested bit. For the other types the remaining bits stay
            // as they were, so several of them can be set at once.
            BaseModel.UnitType ^= type;
        }
        /// <summary>
        /// 機種を設定する。
        /// </summary>
        /// <param name="index">指定のインデックス</param>
        /// <param name="name">指定の機種</param>
        private void SetCombinedModel(int index, string name)
        {
            // Appends empty strings until index is a valid position. With two entries and index 3,
            // the count is 1 + 3 - 2 = 2, giving four entries. When the list is already long
            // enough, the count is not positive and is passed through WithInLower first.
            Enumerable.Range(BaseModel.CombinedModel.Count, (1 + index - BaseModel.CombinedModel.Count).WithInLower())
                .Iterate(x => BaseModel.CombinedModel.Add(string.Empty));
            BaseModel.CombinedModel[index] = name;
            
            // Removes null and empty entries so later names move up: ["A","B","","C"] becomes
            // ["A","B","C"]. Assigning an empty string therefore deletes that position, and
            // CombinedModel3 then returns the name written to the fourth slot.
            BaseModel.CombinedModel.RemoveAll(x => string.IsNullOrEmpty(x));
            // Copies the compacted entries out, empties the list and adds them back in the same
            // order.
            var array = BaseModel.CombinedModel.ToArray();
            BaseModel.CombinedModel.Clear();
            BaseModel.CombinedModel.AddRange(array);
        }
    }
}
