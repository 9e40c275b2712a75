/*
 * Presents one indoor unit's permitted-mode restrictions for communication control as editable
 * grid columns. The identification columns (relay number, line address, model number, unit name,
 * parent flag) are read-only views of the IndoorSetting. Every mode, temperature, airflow and
 * ventilation column reads and writes Indoor.ControlLink.Mode directly. The view model holds no
 * copy of these values, so an edit is immediately visible in the IndoorSetting that GetSetting
 * returns and to anything else sharing that setting.
 */
using Midarel.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 許容モード制限（通信）設定のビューモデル
    /// </summary>
    public class ControlModeViewModel
    {
        /// <summary>
        /// リレーNo
        /// </summary>
        public int InterfaceNo
        {
            // The identification properties have no setters, so the grid cannot change the unit's
            // address through this view model.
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

        /// <summary> 設備名称 </summary>
        public string UnitName
        {
            get { return Indoor.UnitName; }
        }

        /// <summary> 暖房 </summary>
        public bool ModeHeat
        {
            // Each mode flag is an independent bool on the Mode object. This class does not keep
            // the flags consistent with each other, so any combination, including all false, can
            // be stored.
            get { return Indoor.ControlLink.Mode.ModeHeat; }
            set { Indoor.ControlLink.Mode.ModeHeat = value; }
        }

        /// <summary> 冷房 </summary>
        public bool ModeCool
        {
            get { return Indoor.ControlLink.Mode.ModeCool; }
            set { Indoor.ControlLink.Mode.ModeCool = value; }
        }

        /// <summary> 送風 </summary>
        public bool ModeFan
        {
            get { return Indoor.ControlLink.Mode.ModeFan; }
            set { Indoor.ControlLink.Mode.ModeFan = value; }
        }

        /// <summary> 除湿 </summary>
        public bool ModeDry
        {
            get { return Indoor.ControlLink.Mode.ModeDry; }
            set { Indoor.ControlLink.Mode.ModeDry = value; }
        }

        /// <summary> 自動（冷暖房のみ） </summary>
        public bool ModeAuto
        {
            // ModeAuto is stored the same way as the other flags, and nothing here ties it to
            // ModeHeat or ModeCool.
            get { return Indoor.ControlLink.Mode.ModeAuto; }
            set { Indoor.ControlLink.Mode.ModeAuto = value; }
        }

        /// <summary> 最低設定温度 </summary>
        public int TemperatureMIN
        {
            // Temperatures are stored as given. This class makes no range check and does not check
            // that MIN stays at or below MAX.
            get { return Indoor.ControlLink.Mode.TemperatureMIN; }
            set { Indoor.ControlLink.Mode.TemperatureMIN = value; }
        }

        /// <summary> 最高設定温度 </summary>
        public int TemperatureMAX
        {
            get { return Indoor.ControlLink.Mode.TemperatureMAX; }
            set { Indoor.ControlLink.Mode.TemperatureMAX = value; }
        }

        /// <summary> 風向変更 </summary>
        public bool AirDirection
        {
            // This is a single bool, not a direction value.
            get { return Indoor.ControlLink.Mode.AirDirection; }
            set { Indoor.ControlLink.Mode.AirDirection = value; }
        }

        /// <summary> 風量 自動 </summary>
        public bool AirCapacityAuto
        {
            // The six airflow levels are separate flags rather than one value, so several levels
            // can be allowed at once.
            get { return Indoor.ControlLink.Mode.AirCapacityAuto; }
            set { Indoor.ControlLink.Mode.AirCapacityAuto = value; }
        }

        /// <summary> 風量 超強 </summary>
        public bool AirCapacityHH
        {
            get { return Indoor.ControlLink.Mode.AirCapacityHH; }
            set { Indoor.ControlLink.Mode.AirCapacityHH = value; }
        }

        /// <summary> 風量 強 </summary>
        public bool AirCapacityH
        {
            get { return Indoor.ControlLink.Mode.AirCapacityH; }
            set { Indoor.ControlLink.Mode.AirCapacityH = value; }
        }

        /// <summary> 風量 弱 </summary>
        public bool AirCapacityL
        {
            get { return Indoor.ControlLink.Mode.AirCapacityL; }
            set { Indoor.ControlLink.Mode.AirCapacityL = value; }
        }

        /// <summary> 風量 力強 </summary>
        public bool AirCapacityHP
        {
            get { return Indoor.ControlLink.Mode.AirCapacityHP; }
            set { Indoor.ControlLink.Mode.AirCapacityHP = value; }
        }

        /// <summary> 風量 力弱 </summary>
        public bool AirCapacityLP
        {
            get { return Indoor.ControlLink.Mode.AirCapacityLP; }
            set { Indoor.ControlLink.Mode.AirCapacityLP = value; }
        }

        /// <summary> 換気制御 </summary>
        public bool VentilationStatus
        {
            // VentilationStatus and the ventilation capacity and mode flags below are written
            // independently, so clearing VentilationStatus does not clear the others.
            get { return Indoor.ControlLink.Mode.VentilationStatus; }
            set { Indoor.ControlLink.Mode.VentilationStatus = value; }
        }

        /// <summary> 換気風量 強 </summary>
        public bool VentilationCapacityH
        {
            get { return Indoor.ControlLink.Mode.VentilationCapacityH; }
            set { Indoor.ControlLink.Mode.VentilationCapacityH = value; }
        }

        /// <summary> 換気風量 弱 </summary>
        public bool VentilationCapacityL
        {
            get { return Indoor.ControlLink.Mode.VentilationCapacityL; }
            set { Indoor.ControlLink.Mode.VentilationCapacityL = value; }
        }

        /// <summary> 換気風量 超強 </summary>
        public bool VentilationCapacityU
        {
            get { return Indoor.ControlLink.Mode.VentilationCapacityU; }
            set { Indoor.ControlLink.Mode.VentilationCapacityU = value; }
        }

        /// <summary> 換気モード 通常 </summary>
        public bool VentilationModeNormal
        {
            // The five ventilation modes are independent flags, so several modes may be allowed
            // together.
            get { return Indoor.ControlLink.Mode.VentilationModeNormal; }
            set { Indoor.ControlLink.Mode.VentilationModeNormal = value; }
        }

        /// <summary> 換気モード 暖房 </summary>
        public bool VentilationModeHeat
        {
            get { return Indoor.ControlLink.Mode.VentilationModeHeat; }
            set { Indoor.ControlLink.Mode.VentilationModeHeat = value; }
        }

        /// <summary> 換気モード 自動 </summary>
        public bool VentilationModeAuto
        {
            get { return Indoor.ControlLink.Mode.VentilationModeAuto; }
            set { Indoor.ControlLink.Mode.VentilationModeAuto = value; }
        }

        /// <summary> 換気モード 24時間換気 </summary>
        public bool VentilationMode24H
        {
            get { return Indoor.ControlLink.Mode.VentilationMode24H; }
            set { Indoor.ControlLink.Mode.VentilationMode24H = value; }
        }

        /// <summary> 換気モード 夜間換気 </summary>
        public bool VentilationModeNight
        {
            get { return Indoor.ControlLink.Mode.VentilationModeNight; }
            set { Indoor.ControlLink.Mode.VentilationModeNight = value; }
        }

        /// <summary> 親室内機フラグ </summary>
        public bool IsParent
        {
            // The parent flag is read-only here and comes straight from the IndoorSetting.
            get { return Indoor.IsParent; }
        }

        /// <summary> 空気熱源フラグ </summary>
        public bool IsAirToWater
        {
            // Evaluated on each read through the IsAirToWaterHeatPump extension on IndoorSetting
            // rather than stored in this class.
            get { return Indoor.IsAirToWaterHeatPump(); }
        }

        /// <summary>
        /// 室内機アドレスの設定
        /// </summary>
        protected IndoorSetting Indoor { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ControlModeViewModel(IndoorSetting indoor)
        {
            // indoor is stored without a null check. The identification properties need only
            // Indoor, but every mode property also dereferences ControlLink and Mode, so all three
            // must be non-null before a mode column is read or written.
            Indoor = indoor;
        }

        /// <summary>
        /// 室内機アドレスの設定の取得
        /// </summary>
        /// <returns>室内機アドレスの設定</returns>
        public IndoorSetting GetSetting()
        {
            // Returns the same IndoorSetting that was passed to the constructor, already holding
            // every edit made through the setters.
            return Indoor;
        }

    }
}
