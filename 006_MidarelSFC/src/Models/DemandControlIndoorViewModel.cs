/*
 * Presents one indoor unit's demand-sharing control assignment for grid editing. For building
 * multi units, the constructor looks up the connected OutdoorSetting once. The capacity properties
 * then read from the outdoor setting when it exists and write to both settings, keeping the two in
 * step. CanEditCapacity searches all indoor settings, so for each line address only the first
 * multi parent row, or a custom unit, is editable.
 */
using System.Linq;
using Midarel.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// デマンド融通制御割当の割り当てデータのビューモデル
    /// </summary>
    public class DemandControlIndoorViewModel
    {
        #region プロパティ

        /// <summary>
        /// リレーNo
        /// </summary>
        public int InterfaceNo
        {
            get { return Indoor.InterfaceNo; }
        }

        /// <summary>
        /// ラインアドレス
        /// </summary>
        public int LineAddress
        {
            get { return Indoor.LineAddress; }
        }

        /// <summary>
        /// モデルNo
        /// </summary>
        public int ModelNo
        {
            get { return Indoor.ModelNo; }
        }

        /// <summary>
        /// 親室内機ID
        /// </summary>
        public int ParentID
        {
            get { return Indoor.ParentID; }
        }

        /// <summary>
        /// 室内機モデル
        /// </summary>
        public string ModelName
        {
            get { return Indoor.ModelName; }
        }

        /// <summary> 設備名称 </summary>
        public string UnitName
        {
            get { return Indoor.UnitName; }
        }

        /// <summary>
        /// 有効OFF
        /// </summary>
        public Permissions TargetFunction
        {
            get { return Indoor.DemandControlIndoor.TargetFunction; }
            set 
            {
                // One value sets both TargetFunction and TargetControl, so the two always match
                // after an edit through this property.
                Indoor.DemandControlIndoor.TargetFunction = value;
                Indoor.DemandControlIndoor.TargetControl = value;
            }
        }

        /// <summary>
        /// 冷房ビル室内機容量(W)
        /// </summary>
        public double CoolingCapacity
        {
            // Outdoor is non-null only for multi units whose outdoor setting was found, and then
            // its value wins; otherwise the indoor value is shown. Example: setting 5600 on such a
            // unit stores 5600 in both settings and reads back 5600 from the outdoor setting.
            get { return Outdoor?.DemandControlOutdoor.CoolingCapacity ?? Indoor.DemandControlIndoor.CoolingCapacity; }
            set
            {
                Indoor.DemandControlIndoor.CoolingCapacity = value;

                // ビル用マルチは、対容量を更新
                if (Indoor.IsMulti && Outdoor != null)
                {
                    Outdoor.DemandControlOutdoor.CoolingCapacity = value;
                }
            }
        }

        /// <summary>
        /// 暖房ビル室内機容量(W)
        /// </summary>
        public double HeatingCapacity
        {
            get { return Outdoor?.DemandControlOutdoor.HeatingCapacity ?? Indoor.DemandControlIndoor.HeatingCapacity; }
            set
            {
                Indoor.DemandControlIndoor.HeatingCapacity = value;

                // ビル用マルチは、対容量を更新
                if (Indoor.IsMulti && Outdoor != null)
                {
                    Outdoor.DemandControlOutdoor.HeatingCapacity = value;
                }
            }
        }

        /// <summary>
        /// 親室内機フラグ
        /// </summary>
        public bool IsParent
        {
            get { return Indoor.IsParent; }
        }

        /// <summary>
        /// 容量設定値のフラグ
        /// </summary>
        public bool CanEditCapacity
        {
            get
            {
                // Takes the first indoor setting that is multi, parent and on the same line
                // address as this one, and compares it with this unit using ==. The result is that
                // comparison, passed through GetOrDefault with false as its default.
                var isWritable = Settings.GetIndoors()
                    .Where(s => s.IsMulti && s.IsParent)
                    .Where(s => Indoor.IsSameLineAddress(s))
                    .FirstOrDefault()
                    .GetOrDefault(x => Indoor == x, false);
                // Custom units are editable regardless of the parent search.
                return isWritable || Indoor.IsCustom;
            }
        }

        /// <summary>
        /// 案件毎設定値
        /// </summary>
        protected IndoorSetting Indoor { get; private set; }

        /// <summary>
        /// 対アドレスの設定（ビル用マルチのみ）
        /// </summary>
        protected OutdoorSetting Outdoor { get; private set; }

        /// <summary> 設定データ </summary>
        protected Settings Settings { get; private set; }

        #endregion

        #region 構築と消滅

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DemandControlIndoorViewModel(IndoorSetting indoor, Settings settings)
        {
            Indoor = indoor;
            // Settings must be assigned before the next line, which reads it through the property
            // to find the connected outdoor setting. settings must also be non-null for
            // CanEditCapacity.
            Settings = settings;
            Outdoor = indoor.IsMulti ? Settings.OutdoorSettings.GetConnectedOutdoorSetting(indoor) : null;
        }

        #endregion
    }
}
