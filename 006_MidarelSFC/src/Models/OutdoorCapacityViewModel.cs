/*
 * Exposes one OutdoorCapacity record as bindable properties that read and write the wrapped
 * BaseModel directly. The five combined-model properties address positions in the CombinedModel
 * list. Each path that changes the list ends in OptimizeCombinedModel, which drops blank entries
 * so the names stay packed from position 0. This covers setting one position, renaming a name and
 * deleting names. GetCapacity returns the same model instance, while Clone wraps the model's own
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
    /// 室外機容量のモデルのViewModel
    /// </summary>
    public class OutdoorCapacityViewModel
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
        /// 機種名。
        /// </summary>
        public string Name
        {
            get => BaseModel.Name;
            set => BaseModel.Name = value;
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
        /// 第1圧縮機の型式。
        /// </summary>
        public string CombinedModel1
        {
            // Reads position 0 through GetIndexItem with string.Empty given as the default. After
            // a blank entry is removed, later names shift down one position.
            get => BaseModel.CombinedModel.GetIndexItem(0, string.Empty);
            set => SetCombinedModel(0, value);
        }
        /// <summary>
        /// 第2圧縮機の型式。
        /// </summary>
        public string CombinedModel2
        {
            get => BaseModel.CombinedModel.GetIndexItem(1, string.Empty);
            set => SetCombinedModel(1, value);
        }
        /// <summary>
        /// 第3圧縮機の型式。
        /// </summary>
        public string CombinedModel3
        {
            get => BaseModel.CombinedModel.GetIndexItem(2, string.Empty);
            set => SetCombinedModel(2, value);
        }
        /// <summary>
        /// 第4圧縮機の型式。
        /// </summary>
        public string CombinedModel4
        {
            get => BaseModel.CombinedModel.GetIndexItem(3, string.Empty);
            set => SetCombinedModel(3, value);
        }
        /// <summary>
        /// 第5圧縮機の型式。
        /// </summary>
        public string CombinedModel5
        {
            get => BaseModel.CombinedModel.GetIndexItem(4, string.Empty);
            set => SetCombinedModel(4, value);
        }
        /// <summary>
        /// ヒーター 容量（圧縮機入口）。
        /// </summary>
        public double Heater1
        {
            get => BaseModel.Heater1;
            set => BaseModel.Heater1 = value;
        }
        /// <summary>
        /// ヒーター 容量（アキュムレータ受）。
        /// </summary>
        public double Heater2
        {
            get => BaseModel.Heater2;
            set => BaseModel.Heater2 = value;
        }
        /// <summary>
        /// ヒーター 容量（レシーバ）。
        /// </summary>
        public double Heater3
        {
            get => BaseModel.Heater3;
            set => BaseModel.Heater3 = value;
        }
        /// <summary>
        /// T2c連携の判定タイプ。
        /// </summary>
        public int TccLinkDecisionType
        {
            // Exposed as the enum's underlying int. The setter casts any int back, and a C# enum
            // cast accepts values that are not named members.
            get => (int)BaseModel.TccLinkDecisionType;
            set => BaseModel.TccLinkDecisionType = (TccLinkDecisionType)value;
        }
        /// <summary>
        /// 編集できるかどうか。
        /// </summary>
        public bool IsEditable => BaseModel.IsUserModel;

        /// <summary>
        /// The wrapped capacity record that every property reads and writes.
        /// </summary>
        protected OutdoorCapacity BaseModel { get; private set; }

        /// <summary>
        /// 初期化処理。
        /// </summary>
        /// <param name="model">室外機モデル</param>
        public OutdoorCapacityViewModel(OutdoorCapacity model)
        {
            BaseModel = model;
        }

        /// <summary>
        /// クローンを取得する。
        /// </summary>
        /// <returns>新しいViewModel</returns>
        public OutdoorCapacityViewModel Clone()
        {
            // Wraps the model's clone, so the new view model does not share BaseModel with this
            // one.
            return new OutdoorCapacityViewModel(this.BaseModel.Clone());
        }
        /// <summary>
        /// 機種を取得する。
        /// </summary>
        /// <returns>モデル</returns>
        public OutdoorCapacity GetCapacity() => BaseModel;
        /// <summary>
        /// 現在の機種を新しい機種に更新する。
        /// </summary>
        public void UpdateNewCombinedModel(string oldName, string newName)
        {
            // Leaves the list untouched when the exact old name is not in it.
            if (!BaseModel.CombinedModel.Contains(oldName))
            {
                return;
            }
            var isUpdated = false;
            for (var i = 0; i < BaseModel.CombinedModel.Count; i++)
            {
                // Entries are matched with IsKeyword, and every matching entry is replaced, not
                // only the first.
                if (!BaseModel.CombinedModel[i].IsKeyword(oldName))
                {
                    continue;
                }
                BaseModel.CombinedModel[i] = newName;
                isUpdated = true;
            }

            // Compacts only after a replacement, so an empty newName removes the renamed entries.
            if (isUpdated)
            {
                OptimizeCombinedModel();
            }
        }
        /// <summary>
        /// 現在の機種を削除する。
        /// </summary>
        /// <param name="deleteNames">削除した機種の一覧</param>
        public void RemoveCombinedModel(IReadOnlyList<string> deleteNames)
        {
            var isAnyRemoved = false;
            // Matching entries are blanked rather than removed inside the loop, so the indices
            // stay valid while iterating. For example, ["A","B","C"] with "B" deleted becomes
            // ["A","","C"] and then ["A","C"], so CombinedModel2 reads "C".
            for (int i = 0; i < BaseModel.CombinedModel.Count; i++)
            {
                if (deleteNames.Any(d => d.IsKeyword(BaseModel.CombinedModel[i])))
                {
                    BaseModel.CombinedModel[i] = string.Empty;
                    isAnyRemoved = true;
                }
            }
            if (isAnyRemoved)
            {
                OptimizeCombinedModel();
            }
        }
        /// <summary>
        /// 機種を設定する。
        /// </summary>
        /// <param name="index">指定のインデックス</param>
        /// <param name="name">指定の機種</param>
        private void SetCombinedModel(int index, string name)
        {
            // Appends empty strings until index is valid: four entries and index 4 give 1 + 4 - 4
            // = 1 blank. When the list is long enough, the count is not positive and goes through
            // WithInLower first. Because the list is compacted afterwards, writing the fifth
            // property while only two names are stored puts the new name at position 2.
            Enumerable.Range(BaseModel.CombinedModel.Count, (1 + index - BaseModel.CombinedModel.Count).WithInLower())
                .Iterate(x => BaseModel.CombinedModel.Add(string.Empty));
            BaseModel.CombinedModel[index] = name;
            OptimizeCombinedModel();
        }
        /// <summary>
        /// 現在の機種を最適化する。
        /// </summary>
        private void OptimizeCombinedModel()
        {
            // Removes null and empty entries, then rebuilds the list from a copy of what remains,
            // in the same order.
            BaseModel.CombinedModel.RemoveAll(x => string.IsNullOrEmpty(x));
            var array = BaseModel.CombinedModel.ToArray();
            BaseModel.CombinedModel.Clear();
            BaseModel.CombinedModel.AddRange(array);
        }
    }
}
