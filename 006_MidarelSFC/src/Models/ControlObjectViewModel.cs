/*
 * Exposes one relayed data-transmission object's settings for grid editing. Objects and ObjectType
 * are read-only identification. The remaining properties read and write the wrapped
 * ControlObjectEntity, reaching into its Events, EventState, StatusFlags and LimitEnable members
 * for the per-state flags. Unlike the other setting view models, the constructor does not replace
 * a null entity and the class has no GetSetting, so the caller keeps the entity it passed in and
 * reads the edits from it.
 */
using Midarel.Entity;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// 中継データ伝送設定のビューモデル
    /// </summary>
    public class ControlObjectViewModel
    {
        /// <summary>
        /// データオブジェクト
        /// </summary>
        public ControlObjects Objects
        {
            // There is no setter, because the object and its type identify the row and cannot be
            // changed through the grid.
            get { return ControlObject.Objects; }
        }

        /// <summary>
        /// オブジェクトタイプ
        /// </summary>
        public ControlObjectTypes ObjectType
        {
            get { return ControlObject.ObjectType; }
        }

        /// <summary>
        /// イベント通知ON/OFF（NORMAL）
        /// </summary>
        public bool EventTransmitNORMAL
        {
            // The three EventTransmit properties map to the NORMAL, OFFNORMAL and FAULT flags of
            // Events. Each is set on its own, so any mix is allowed.
            get { return ControlObject.Events.NORMAL; }
            set { ControlObject.Events.NORMAL = value;  }
        }

        /// <summary>
        /// イベント通知ON/OFF（OFFNORMAL）
        /// </summary>
        public bool EventTransmitOFFNORMAL
        {
            get { return ControlObject.Events.OFFNORMAL; }
            set { ControlObject.Events.OFFNORMAL = value; }
        }

        /// <summary>
        /// イベント通知ON/OFF（FAULT）
        /// </summary>
        public bool EventTransmitFAULT
        {
            get { return ControlObject.Events.FAULT;}
            set { ControlObject.Events.FAULT = value; }
        }

        /// <summary>
        /// イベント判断時間
        /// </summary>
        public int EventJudgeTime
        {
            // The judge time is stored as given, with no unit conversion or range check here.
            get { return ControlObject.EventJudgeTime; }
            set { ControlObject.EventJudgeTime = value; }
        }

        /// <summary>
        /// COV検出ON/OFF
        /// </summary>
        public Permissions CovOnOff
        {
            get { return ControlObject.CovOnOff; }
            set { ControlObject.CovOnOff = value; }
        }

        /// <summary>
        /// 通信状態表示許可（NORMAL）
        /// </summary>
        public bool EventStateNORMAL
        {
            // EventState has its own NORMAL, OFFNORMAL and FAULT flags, separate from Events, so
            // the two groups can be changed independently.
            get { return ControlObject.EventState.NORMAL; }
            set { ControlObject.EventState.NORMAL = value; }
        }

        /// <summary>
        /// 通信状態表示許可（OFFNORMAL）
        /// </summary>
        public bool EventStateOFFNORMAL
        {
            get { return ControlObject.EventState.OFFNORMAL; }
            set { ControlObject.EventState.OFFNORMAL = value; }
        }

        /// <summary>
        /// 通信状態表示許可（FAULT）
        /// </summary>
        public bool EventStateFAULT
        {
            get { return ControlObject.EventState.FAULT; }
            set { ControlObject.EventState.FAULT = value; }
        }

        /// <summary>
        /// 機能平常制限ON/OFF（INALARM）
        /// </summary>
        public bool StatusFlagsINALARM
        {
            // Only the INALARM and FAULT flags of StatusFlags are exposed through this view model.
            get { return ControlObject.StatusFlags.INALARM; }
            set { ControlObject.StatusFlags.INALARM = value; }
        }

        /// <summary>
        /// 機能平常制限ON/OFF（FAULT）
        /// </summary>
        public bool StatusFlagsFAULT
        {
            get { return ControlObject.StatusFlags.FAULT; }
            set { ControlObject.StatusFlags.FAULT = value; }
        }

        /// <summary>
        /// 下部制限状態変化許可許否(LIMITENABLE)
        /// </summary>
        public bool LimitEnableLow
        {
            // Maps to the lowLimitEnable and highLimitEnable fields of LimitEnable, which use
            // lower-case names, unlike the other flag groups.
            get { return ControlObject.LimitEnable.lowLimitEnable; }
            set { ControlObject.LimitEnable.lowLimitEnable = value; }
        }

        /// <summary>
        /// 上部制限状態変化許可許否(LIMITENABLE)
        /// </summary>
        public bool LimitEnableHigh
        {
            get { return ControlObject.LimitEnable.highLimitEnable; }
            set { ControlObject.LimitEnable.highLimitEnable = value; }
        }

        /// <summary>
        /// 伝送優先度
        /// </summary>
        public int EventPriority
        {
            // The priority is stored as an int with no clamping here.
            get { return ControlObject.EventPriority; }
            set { ControlObject.EventPriority = value; }
        }

        /// <summary>
        /// オブジェクトの設定
        /// </summary>
        protected ControlObjectEntity ControlObject { get; private set; }


        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ControlObjectViewModel(ControlObjectEntity controlObject)
        {
            // controlObject is stored without a null check. Every accessor dereferences it and its
            // sub-objects, so all of them must be non-null.
            ControlObject = controlObject;
        }
    }
}
