/*
 * Checks the pulse settings of power-meter channels for the touch-screen and compliant system
 * types; other types skip the check. CheckInputChannel walks the power-meter channels, finds the
 * grid row showing each one, and throws InadequateInputGridException for the first channel that
 * fails.
 */
using System;
using System.Linq;
using Infragistics.Win.UltraWinGrid;
using Midarel.SFC.Extensions;
using Midarel.SFC.UI.Forms.Control;

namespace Midarel.SFC.Checker
{
    public class PulseChecker : AbstractChecker
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="gridView"></param>
        /// <param name="settings"></param>
        public PulseChecker(AbstractGridView gridView, Midarel.Entity.Settings settings) : base(gridView, settings)
        {

        }

        public override void InputCheck()
        {
            if (Settings.IsTouchScreenSeries())
            {
                CheckInputChannel();                
            }
            else if (Settings.IsCompliantSeries())
            {                
                CheckInputChannel();
            }
        }

        private void CheckInputChannel()
        {
            // The range comes from the grid column's own MinValue and MaxValue, so changing the
            // column limits changes this check.
            var column = Grid.GetColumn(ColumnAddress.PulseConstantsKey);
            var min = Convert.ToDouble(column.MinValue);
            var max = Convert.ToDouble(column.MaxValue);

            foreach (var item in Settings.TargetInterfaces(IOFunctions.PowerMeter, false))
            {
                // Finds the row showing this channel, falling back to row 0 when none matches.
                // This is a visible index, shown 1-based in the display-name message.
                var index = Grid.GetDataRows(false).FirstOrDefault(r => ((PulseGridView)GridView).IsSameChannel(r, item.Channel))
                    .GetOrDefault(x => x.VisibleIndex, 0);

                //パルス定数
                if (item.Channel.PulseConstants < min)
                {
                    //W00222 パルス定数には{0}～{1}までの数字を半角で入力してください。{2}{3}-{4}
                    var message = GetMessage(MessageID.I00222, min, max, Settings.TargetServer().MasterName, item.InterfaceNo + 1, item.Channel.Name);
                    var options = Grid.GetColumn(ColumnAddress.PulseConstantsKey);
                    throw new InadequateInputGridException(message, Grid, options.Index, index);
                }

                // A display name is required only when pulse channels may be grouped.
                if (SystemDefault.AllowGroupingPulseChannel)
                {
                    //ハンドラのウェットパルスを利用可能な場合
                    if (string.IsNullOrEmpty(item.Channel.DisplayName))
                    {
                        //W00214 {0}が入力されておりませんので、入力してください。No{1}
                        var message = GetMessage(MessageID.I00214, Grid.GetColumn(ColumnAddress.DisplayNameKey).Header.Caption, index + 1);
                        var options = Grid.GetColumn(ColumnAddress.DisplayNameKey);
                        throw new InadequateInputGridException(message, Grid, options.Index, index);
                    }
                }
            }
        }
    }
}
