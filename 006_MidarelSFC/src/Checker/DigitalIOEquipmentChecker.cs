/*
 * Validates the digital IO equipment settings grid, but only for the 128 touch screen; other
 * screens pass with no checks. Each equipment row whose number is 0 is first given a free number,
 * so the settings are changed even if a later check fails. The required-field checks and then the
 * duplicate-channel checks walk Settings.DigitalIOEquipmentSettings in row order. They stop at the
 * first problem by throwing InadequateInputGridException with the grid, column key and zero-based
 * row index. The last number handed out is stored in Settings.OptionSetting.LastEquipmentNo, so
 * the next search resumes after it.
 */
using VALRIVIA.Framework.Collections;
using System;
using System.Linq;
using Midarel.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.Checker
{
    /// <summary>
    /// [概 要] デジタルIO装置設定のチェッカークラスです
    /// </summary>
    public class DigitalIOEquipmentChecker : AbstractChecker
    {
        /// <summary>
        /// Lowest automatically assigned equipment number; the preferred range runs from here to
        /// this value plus ConstUtility.GetMaxDigitalIOEquipment() minus 1.
        /// </summary>
        private const int StartEquipmentNumber = 10001;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="gridView">入力チェックを行うAbstractGridView</param>
        /// <param name="settings"></param>
        public DigitalIOEquipmentChecker(AbstractGridView gridView, Settings settings)
            : base(gridView, settings)
        {
        }

        /// <summary>
        /// 入力チェックを行います
        /// </summary>
        public override void InputCheck()
        {
            //128画面以外は何もしない。（入力チェック不要という理由のため）
            var is128TouchScreen = this.Settings.Is128TouchScreen();
            // When this is false, the method returns without numbering or validating anything.
            if (is128TouchScreen == true)
            {
                // Numbering runs before the checks, so rows with a 0 equipment number already have
                // a value when the later checks run.
                InputCheckForTscCT128();
            }
            return;
        }

        /// <summary>
        /// 128画面用の入力チェックを行います
        /// </summary>
        private void InputCheckForTscCT128()
        {
            //連番をふる
            NumberingEquipmentNumber();

            //必須入力チェック
            CheckRequiredInput();

            //重複チェック
            CheckDuplicate();

            return;
        }

        /// <summary>
        /// 必須入力チェックを行います
        /// </summary>
        private void CheckRequiredInput()
        {
            for (int index = 0; index < Settings.DigitalIOEquipmentSettings.Count; index++)
            {
                DigitalIOEquipmentSetting setting = Settings.DigitalIOEquipmentSettings[index];

                //リンクNo以外が０（全ての入出力が未設定）
                if (setting.DeviceOperationMonitoringChannel == 0
                    && setting.DeviceAlarmMonitoringChannel == 0
                    && setting.DeviceOperationOutputChannel == 0
                    && setting.DeviceProhibitedHandOutputChannel == 0
                    )
                {
                    // A row fails only when all four channels are 0, and the error is reported on
                    // the DeviceOperationMonitoringChannel column; a row with any one channel set
                    // passes this check.
                    throw new InadequateInputGridException(MessageID.E_O2009, Grid, "DeviceOperationMonitoringChannel", index);
                }


                if (String.IsNullOrEmpty(setting.EquipmentName))
                {
                    // W_214 is given the column caption and a one-based row number, while the
                    // exception keeps the zero-based index; row 0 shows as row 1.
                    throw new InadequateInputGridException(GetMessage(MessageID.W_214, Grid.GetColumn("EquipmentName").Header.Caption, index + 1), Grid, "EquipmentName", index);
                }
                if (setting.FloorNo == 0)
                {
                    throw new InadequateInputGridException(GetMessage(MessageID.W_214, Grid.GetColumn("FloorNo").Header.Caption, index + 1), Grid, "FloorNo", index);
                }
                if (setting.TenantNo == 0)
                {
                    throw new InadequateInputGridException(GetMessage(MessageID.W_214, Grid.GetColumn("TenantNo").Header.Caption, index + 1), Grid, "TenantNo", index);
                }
                if (setting.AreaNo == 0)
                {
                    throw new InadequateInputGridException(GetMessage(MessageID.W_214, Grid.GetColumn("AreaNo").Header.Caption, index + 1), Grid, "AreaNo", index);
                }
            }
        }

        /// <summary>
        /// 重複チェックを行います。
        /// </summary>
        private void CheckDuplicate()
        {
            for (int index = 0; index < Settings.DigitalIOEquipmentSettings.Count; index++)
            {
                DigitalIOEquipmentSetting setting = Settings.DigitalIOEquipmentSettings[index];
                // Each pair of rows is compared once, with the later row checked against the
                // earlier one; the error points at the earlier row.
                for (int nextIndex = index + 1; nextIndex < Settings.DigitalIOEquipmentSettings.Count; nextIndex++)
                {
                    DigitalIOEquipmentSetting nextSetting = Settings.DigitalIOEquipmentSettings[nextIndex];
                    // A channel of 0 means unset and never counts as a duplicate. Only the same
                    // channel field is compared across rows, so one row's operation channel may
                    // equal another row's alarm channel.
                    if (setting.DeviceOperationMonitoringChannel != 0
                        && setting.DeviceOperationMonitoringChannel == nextSetting.DeviceOperationMonitoringChannel)
                    {
                        throw new InadequateInputGridException(MessageID.E_O2008, Grid, "DeviceOperationMonitoringChannel", index);
                    }
                    if (setting.DeviceAlarmMonitoringChannel != 0
                        && setting.DeviceAlarmMonitoringChannel == nextSetting.DeviceAlarmMonitoringChannel
                        )
                    {
                        throw new InadequateInputGridException(MessageID.E_O2008, Grid, "DeviceAlarmMonitoringChannel", index);
                    }
                    if (setting.DeviceOperationOutputChannel != 0
                        && setting.DeviceOperationOutputChannel == nextSetting.DeviceOperationOutputChannel
                        )
                    {
                        throw new InadequateInputGridException(MessageID.E_O2008, Grid, "DeviceOperationOutputChannel", index);
                    }
                    if (setting.DeviceProhibitedHandOutputChannel != 0
                        && setting.DeviceProhibitedHandOutputChannel == nextSetting.DeviceProhibitedHandOutputChannel
                        )
                    {
                        throw new InadequateInputGridException(MessageID.E_O2008, Grid, "DeviceProhibitedHandOutputChannel", index);
                    }
                }
            }
        }

        /// <summary>
        /// 0値の装置番号に対し、連番を振ります
        /// </summary>
        private void NumberingEquipmentNumber()
        {
            // Each call to GetFreeEquipmentNumber rebuilds the used list and moves LastEquipmentNo
            // forward, so rows numbered in one pass do not get the same number.
            Settings.DigitalIOEquipmentSettings.Where(s => s.EquipmentNumber == 0).Iterate(s =>
            {
                s.EquipmentNumber = GetFreeEquipmentNumber();
            });
        }


        /// <summary>
        /// 0以外の装置番号から、使われていない値を取得します。
        /// </summary>
        /// <returns></returns>
        private int GetFreeEquipmentNumber()
        {
            //Gridから、使われている装置番号を取得
            var usedNos = Settings.DigitalIOEquipmentSettings.Where(s => s.EquipmentNumber > 0).Select(s => s.EquipmentNumber).ToArray();

            //最大装置番号の取得
            var maxNo = StartEquipmentNumber + ConstUtility.GetMaxDigitalIOEquipment() - 1;

            //前回余り番号の取得
            var lastNo = Settings.OptionSetting.LastEquipmentNo;
            // The search start is reset to the beginning when it is outside [StartEquipmentNumber,
            // maxNo). With a maximum of 100, maxNo is 10100. If lastNo is 10050, the search tries
            // 10051..10100 and then wraps to 1..10050. A lastNo of 10100 becomes 10000, so the
            // search starts at 10001.
            if (lastNo < StartEquipmentNumber || lastNo >= maxNo)
            {
                //範囲外だったら強制的に変更
                lastNo = StartEquipmentNumber - 1;

            }

            //検索と結果の取得　前回余り番号の＋１から最大装置番号、その後1から前回余り番号まで
            var freeNumber = Enumerable.Range(lastNo + 1, maxNo - lastNo)
                                .Concat(Enumerable.Range(1, lastNo))
                                .FirstOrDefault(i => !usedNos.Any(u => u == i));

            //取得できたら次回の開始番号として設定を更新
            if (freeNumber != 0)
            {
                // When every number is taken, FirstOrDefault gives 0 and LastEquipmentNo keeps its
                // old value.
                Settings.OptionSetting.LastEquipmentNo = freeNumber;
            }

            // A result of 0 is written back to the row by NumberingEquipmentNumber, so that row
            // stays unnumbered.
            return freeNumber;
        }

    }
}
