/*
 * Shows one editable row per indoor unit from the settings, and keeps each row's enabled cells and
 * temperature limits consistent with its mode flags. SetValue builds an array of
 * AtwControlModeViewModel and binds it as the grid's DataSource, which SourceItems then reads back
 * by row index. Each row is shown only for units that are both parent and air-to-water, and its
 * temperature cells are enabled or disabled from the zone, hot-water and cooling flags. Editing
 * either temperature-mode checkbox resets that row's heating and cooling setting ranges.
 * Initialize and UpdateTemperatureSettings set every temperature column's input range from the
 * system temperature unit.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;
using System.ComponentModel.Design;
using System;
using System.Linq;
using System.Windows.Forms;
using Midarel.SFC.Entity;
using Midarel.SFC.Extensions;
using Midarel.SFC.Models;
using VALRIVIA.Framework.UI.Forms.Control;
using Midarel.Entity;
using Midarel.SFC.Utilities;
using Midarel.SFC.Utility;

namespace Midarel.SFC.UI.Forms.Control
{
    public partial class AtwControlModeGridView : AbstractGridView
    {
        public override BasicGrid Grid => AtwControlModeGrid;
        /// <summary>
        /// Returns an empty array when DataSource is not a view-model array, for example before
        /// SetValue has run. Grid row indexes match array indexes because the array itself is the
        /// DataSource.
        /// </summary>
        AtwControlModeViewModel[] SourceItems => Grid.DataSource as AtwControlModeViewModel[] ?? new AtwControlModeViewModel[0];

        /// <summary>
        /// Zone 1 heating and control limit columns, which UpdateEnabledCell enables only when
        /// UseZone1 is set.
        /// </summary>
        readonly string[] Keys_Zone1Common = {
            nameof(AtwControlModeEntity.Zone1HeatingTempSettingMIN),
            nameof(AtwControlModeEntity.Zone1HeatingTempSettingMAX),
            nameof(AtwControlModeEntity.Zone1ControlTempMIN),
            nameof(AtwControlModeEntity.Zone1ControlTempMAX),
        };
        /// <summary>
        /// Zone 1 cooling limits, which need both UseZone1 and ModeCool to be enabled.
        /// </summary>
        readonly string[] Keys_Zone1Cooling = {
            nameof(AtwControlModeEntity.Zone1CoolingTempSettingMIN),
            nameof(AtwControlModeEntity.Zone1CoolingTempSettingMAX),
        };
        readonly string[] Keys_Zone2Common = {
            nameof(AtwControlModeEntity.Zone2HeatingTempSettingMIN),
            nameof(AtwControlModeEntity.Zone2HeatingTempSettingMAX),
            nameof(AtwControlModeEntity.Zone2ControlTempMIN),
            nameof(AtwControlModeEntity.Zone2ControlTempMAX),
        };
        readonly string[] Keys_Zone2Cooling = {
            nameof(AtwControlModeEntity.Zone2CoolingTempSettingMIN),
            nameof(AtwControlModeEntity.Zone2CoolingTempSettingMAX),
        };
        readonly string[] Keys_HotWater = {
            nameof(AtwControlModeEntity.HotWaterTempSettingMIN),
            nameof(AtwControlModeEntity.HotWaterTempSettingMAX),
            nameof(AtwControlModeEntity.HotWaterControlTempMIN),
            nameof(AtwControlModeEntity.HotWaterControlTempMAX),
        };
        /// <summary>
        /// Holds all 16 temperature columns, so UpdateInputRangeTemperature can apply the same
        /// unit-dependent bounds to each of them.
        /// </summary>
        readonly string[] Keys_TemperatureALL = {
            nameof(AtwControlModeEntity.Zone1HeatingTempSettingMIN),
            nameof(AtwControlModeEntity.Zone1CoolingTempSettingMIN),
            nameof(AtwControlModeEntity.Zone2HeatingTempSettingMIN),
            nameof(AtwControlModeEntity.Zone2CoolingTempSettingMIN),
            nameof(AtwControlModeEntity.HotWaterTempSettingMIN),
            nameof(AtwControlModeEntity.Zone1ControlTempMIN),
            nameof(AtwControlModeEntity.Zone2ControlTempMIN),
            nameof(AtwControlModeEntity.HotWaterControlTempMIN),
            nameof(AtwControlModeEntity.Zone1HeatingTempSettingMAX),
            nameof(AtwControlModeEntity.Zone1CoolingTempSettingMAX),
            nameof(AtwControlModeEntity.Zone2HeatingTempSettingMAX),
            nameof(AtwControlModeEntity.Zone2CoolingTempSettingMAX),
            nameof(AtwControlModeEntity.HotWaterTempSettingMAX),
            nameof(AtwControlModeEntity.Zone1ControlTempMAX),
            nameof(AtwControlModeEntity.Zone2ControlTempMAX),
            nameof(AtwControlModeEntity.HotWaterControlTempMAX)
        };

        public AtwControlModeGridView()
        {
            InitializeComponent();
            // The event handlers are attached only when the designer has created the grid.
            if (Grid == null) return;
            Grid.InitializeRow += Grid_InitializeRow;
            Grid.AfterCellUpdate += Grid_AfterCellUpdate;
            // Leaving the grid ends any open edit, so the typed value is committed to the bound
            // view model.
            this.Grid.LostFocus += (_, __) => Grid.PerformAction(UltraGridAction.ExitEditMode);
            this.Grid.KeyDown += Grid_KeyDownForRowMove;
        }

        private void Grid_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            try
            {
                // The early return below still passes through finally, so BeginUpdate and
                // EndUpdate always stay paired.
                Grid.BeginUpdate();
                var model = SourceItems.GetIndexItem(e.Row.Index);
                if (model == null) return;
                // A row stays visible only if both flags are true. For example, IsParent true with
                // IsAirToWater false hides the row.
                e.Row.Hidden = !model.IsParent || !model.IsAirToWater;
                UpdateEnabledCell(e.Row);
            }
            catch(Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
            }
        }
        private void Grid_AfterCellUpdate(object sender, CellEventArgs e)
        {
            try
            {
                Grid.BeginUpdate();
                var key = e.Cell.Column.Key;
                var model = SourceItems[e.Cell.Row.Index];
                // Only the two temperature-mode checkboxes trigger a reset. With onlyTempMode
                // true, the eight heating and cooling setting values are recomputed, while
                // hot-water and control limits keep the user's values.
                if (key.IsKeyword(new[] { nameof(model.ModeWaterTemp), nameof(model.ModeRoomTemp) }))
                {
                    UpdateInitializeTemperature(model, true);
                }
            }
            catch (Exception ex)
            {
                ShowException(ex);
            }
            finally
            {
                Grid.EndUpdate();
                // Raised in finally, so listeners hear about every cell update, including one that
                // ended in an exception.
                OnEdited(new EventArgs());
            }

        }

        public override void Initialize(MessageManager message, Parameter parameter, Settings settings)
        {
            base.Initialize(message, parameter, settings);
            // The input bounds depend only on the temperature unit and the designer columns, so
            // they can be set before any rows are bound.
            UpdateInputRangeTemperature();
            AddNoHeaderLabel();
        }

        public override void SetValue()
        {
            TryBeginUpdate(() =>
            {
                // A fresh array replaces the old data, so earlier view-model instances are no
                // longer what SourceItems returns.
                Grid.DataSource = Settings.GetIndoors().Select(s => new AtwControlModeViewModel(s)).ToArray();
                SetHiddenColumns();
            });
        }

        /// <summary>
        /// Resets every temperature value of every row to its computed default and reapplies the
        /// input bounds, for use when the temperature settings change.
        /// </summary>
        public void UpdateTemperatureSettings()
        {
            TryBeginUpdate(() =>
            {
                UpdateInitializeTemperature();
                UpdateInputRangeTemperature();
            });
        }

        private void SetHiddenColumns()
        {
            // The InterfaceNo column is hidden whenever Settings.IsBNIF() returns true.
            Grid.GetColumn(nameof(AtwControlModeViewModel.InterfaceNo)).Hidden = Settings.IsBNIF();
        }

        /// <summary>
        /// Enables cells from the row's flags. For example, UseZone1 true and ModeCool false
        /// enables the four Zone 1 heating and control cells but disables the two Zone 1 cooling
        /// cells.
        /// </summary>
        private void UpdateEnabledCell(UltraGridRow row)
        {
            var indoor = SourceItems[row.Index];
            Keys_Zone1Common.Iterate(key => row.Cells[key].SetEnabled(indoor.UseZone1));
            Keys_Zone1Cooling.Iterate(key => row.Cells[key].SetEnabled(indoor.UseZone1 && indoor.ModeCool));
            Keys_Zone2Common.Iterate(key => row.Cells[key].SetEnabled(indoor.UseZone2));
            Keys_Zone2Cooling.Iterate(key => row.Cells[key].SetEnabled(indoor.UseZone2 && indoor.ModeCool));
            Keys_HotWater.Iterate(key => row.Cells[key].SetEnabled(indoor.UseHotWater));

            // These four cells are disabled in every row, whatever the model's flags are.
            row.Cells[nameof(AtwControlModeViewModel.ModeHeat)].SetEnabled(false);
            row.Cells[nameof(AtwControlModeViewModel.OptionAutoTemp)].SetEnabled(false);
            row.Cells[nameof(AtwControlModeViewModel.OptionNightSetback)].SetEnabled(false);
            row.Cells[nameof(AtwControlModeViewModel.OptionAntiBacteria)].SetEnabled(false);
        }

        private void UpdateInitializeTemperature()
        {
            SourceItems.Iterate(v => UpdateInitializeTemperature(v, false));
        }
        /// <summary>
        /// Builds default limits from the model's setting, the system temperature unit and
        /// ModeWaterTemp, then copies them onto the model field by field.
        /// </summary>
        private void UpdateInitializeTemperature(AtwControlModeViewModel model, bool onlyTempMode)
        {
            AtwControlModeEntity initializeEntity = null;
            switch (Settings.SystemSetting.TemperatureUnit)
            {
                case TemperatureUnits.Celsius:
                    initializeEntity = SettingUtility.InitializeAtwControlModeEntity(model.GetSetting(), TemperatureUnits.Celsius, model.ModeWaterTemp);
                    break;
                case TemperatureUnits.Fahrenheit:
                    initializeEntity = SettingUtility.InitializeAtwControlModeEntity(model.GetSetting(), TemperatureUnits.Fahrenheit, model.ModeWaterTemp);
                    break;
            }
            model.Zone1HeatingTempSettingMIN = initializeEntity.Zone1HeatingTempSettingMIN;
            model.Zone1HeatingTempSettingMAX = initializeEntity.Zone1HeatingTempSettingMAX;
            model.Zone2HeatingTempSettingMIN = initializeEntity.Zone2HeatingTempSettingMIN;
            model.Zone2HeatingTempSettingMAX = initializeEntity.Zone2HeatingTempSettingMAX;
            model.Zone1CoolingTempSettingMIN = initializeEntity.Zone1CoolingTempSettingMIN;
            model.Zone1CoolingTempSettingMAX = initializeEntity.Zone1CoolingTempSettingMAX;
            model.Zone2CoolingTempSettingMIN = initializeEntity.Zone2CoolingTempSettingMIN;
            model.Zone2CoolingTempSettingMAX = initializeEntity.Zone2CoolingTempSettingMAX;
            // With onlyTempMode set, the method stops after the heating and cooling setting
            // limits.
            if (onlyTempMode) return;
            model.HotWaterTempSettingMIN = initializeEntity.HotWaterTempSettingMIN;
            model.HotWaterTempSettingMAX = initializeEntity.HotWaterTempSettingMAX;
            model.Zone1ControlTempMIN = initializeEntity.Zone1ControlTempMIN;
            model.Zone1ControlTempMAX = initializeEntity.Zone1ControlTempMAX;
            model.Zone2ControlTempMIN = initializeEntity.Zone2ControlTempMIN;
            model.Zone2ControlTempMAX = initializeEntity.Zone2ControlTempMAX;
            model.HotWaterControlTempMIN = initializeEntity.HotWaterControlTempMIN;
            model.HotWaterControlTempMAX = initializeEntity.HotWaterControlTempMAX;
        }
        private void UpdateInputRangeTemperature()
        {
            // A unit other than Celsius or Fahrenheit leaves both bounds at 0.
            var minTemperature = 0;
            var maxTemperature = 0;
            switch (Settings.SystemSetting.TemperatureUnit)
            {
                case TemperatureUnits.Celsius:
                    minTemperature = -35;
                    maxTemperature = 92;
                    break;
                case TemperatureUnits.Fahrenheit:
                    minTemperature = -31;
                    maxTemperature = 198;
                    break;
            }
            // These bounds replace the designer's -30 to 150 range. For example, in Fahrenheit
            // every temperature column then accepts values from -31 to 198.
            Keys_TemperatureALL.Iterate(key =>
            {
                var gridColumn = Grid.GetColumn(key);
                gridColumn.MinValue = minTemperature;
                gridColumn.MaxValue = maxTemperature;
            });
        }
    }
}
