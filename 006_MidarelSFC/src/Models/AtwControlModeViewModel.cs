/*
 * Wraps one IndoorSetting and exposes its identity values read-only, plus the AtwMode settings
 * under its ControlLink as read/write properties a form can bind to. No property keeps its own
 * field: every getter and setter goes to Indoor.ControlLink.AtwMode at the moment it is called, so
 * an edit made through this model is already in the wrapped object. GetSetting hands that same
 * object back once editing is done. Only the ModeWaterTemp/ModeRoomTemp pair has any logic; the
 * other setters store values exactly as given.
 */
using Midarel.Entity;
using Midarel.SFC.Extensions;

namespace Midarel.SFC.Models
{
    /// <summary>
    /// ATWINDOORƒپپ[ƒJپ[•K{ƒ‚پ[ƒhگف’è‚جViewModel
    /// </summary>
    public class AtwControlModeViewModel
    {
        /// <summary>
        /// InterfaceNo
        /// </summary>
        public int InterfaceNo => Indoor.InterfaceNo;
        /// <summary>
        /// ‰‰ڈ³گert
        /// </summary>
        public int LineAddress => Indoor.LineAddress;
        /// <summary>
        /// O•”‹@ژي•ت
        /// </summary>
        public int ModelNo => Indoor.ModelNo;
        /// <summary>
        /// ƒ†ƒjƒbƒg–¼ڈج
        /// </summary>
        public string UnitName => Indoor.UnitName;

        // Žw‚µ“®چىگف’è
        /// <summary>
        /// –½—ك‰ء
        /// </summary>
        public bool ModeHeat
        {
            // The whole chain Indoor.ControlLink.AtwMode is followed on every access, so a null at
            // any step throws NullReferenceException on the first bound read, not in the
            // constructor.
            get => Indoor.ControlLink.AtwMode.ModeHeat;
            set => Indoor.ControlLink.AtwMode.ModeHeat = value;
        }
        /// <summary>
        /// –½—ك—âٹ´
        /// </summary>
        public bool ModeCool
        {
            // ModeCool is set on its own and ModeHeat is not touched, so both can be true or both
            // false at the same time.
            get => Indoor.ControlLink.AtwMode.ModeCool;
            set => Indoor.ControlLink.AtwMode.ModeCool = value;
        }

        //Option‘I‘ًچ€–Ú
        /// <summary>
        /// ƒYپ[ƒ“‚P—LŒّ
        /// </summary>
        public bool UseZone1
        {
            // The zone and hot-water flags are independent of each other and of the mode flags,
            // and no setter here changes another one.
            get => Indoor.ControlLink.AtwMode.UseZone1;
            set => Indoor.ControlLink.AtwMode.UseZone1 = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“‚Q—LŒّ
        /// </summary>
        public bool UseZone2
        {
            get => Indoor.ControlLink.AtwMode.UseZone2;
            set => Indoor.ControlLink.AtwMode.UseZone2 = value;
        }
        /// <summary>
        /// ’·ژüپ`—LŒّ
        /// </summary>
        public bool UseHotWater
        {
            get => Indoor.ControlLink.AtwMode.UseHotWater;
            set => Indoor.ControlLink.AtwMode.UseHotWater = value;
        }
        /// <summary>
        /// گو‘—ˆہ‰·“x
        /// </summary>
        public bool ModeWaterTemp
        {
            get => Indoor.ControlLink.AtwMode.ModeWaterTemp;
            set
            {
                // Writing ModeWaterTemp also writes the inverse into ModeRoomTemp. For example,
                // ModeWaterTemp = false leaves ModeRoomTemp = true, so after either setter runs
                // the two flags always differ. Values loaded from the entity are not corrected
                // until a setter is called.
                Indoor.ControlLink.AtwMode.ModeWaterTemp = value;
                Indoor.ControlLink.AtwMode.ModeRoomTemp = !value;
            }
        }
        /// <summary>
        /// ژ؛“à—]چ]’²گ®‰·“x
        /// </summary>
        public bool ModeRoomTemp
        {
            get => Indoor.ControlLink.AtwMode.ModeRoomTemp;
            set
            {
                // Mirror of the ModeWaterTemp setter, so two radio-style bindings stay in step:
                // setting one to true clears the other, and the last write wins.
                Indoor.ControlLink.AtwMode.ModeRoomTemp = value;
                Indoor.ControlLink.AtwMode.ModeWaterTemp = !value;
            }
        }
        /// <summary>
        /// ƒYپ[ƒ“P”گٹوگف’è‰·“x‰؛ŒАMIN
        /// </summary>
        public int Zone1HeatingTempSettingMIN
        {
            // Each MIN and MAX value is stored as given, with no range check and no check that MIN
            // is at most MAX. For example, MIN 30 with MAX 25 is accepted here, so any such limits
            // must be enforced before the values reach this model.
            get => Indoor.ControlLink.AtwMode.Zone1HeatingTempSettingMIN;
            set => Indoor.ControlLink.AtwMode.Zone1HeatingTempSettingMIN = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“P”گٹوگف’è‰·“x‰؛ŒАMAX
        /// </summary>
        public int Zone1HeatingTempSettingMAX
        {
            get => Indoor.ControlLink.AtwMode.Zone1HeatingTempSettingMAX;
            set => Indoor.ControlLink.AtwMode.Zone1HeatingTempSettingMAX = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“Q”گٹوگف’è‰·“x‰؛ŒАMIN
        /// </summary>
        public int Zone2HeatingTempSettingMIN
        {
            get => Indoor.ControlLink.AtwMode.Zone2HeatingTempSettingMIN;
            set => Indoor.ControlLink.AtwMode.Zone2HeatingTempSettingMIN = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“Q”گٹوگف’è‰·“x‰؛ŒАMAX
        /// </summary>
        public int Zone2HeatingTempSettingMAX
        {
            get => Indoor.ControlLink.AtwMode.Zone2HeatingTempSettingMAX;
            set => Indoor.ControlLink.AtwMode.Zone2HeatingTempSettingMAX = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“P—âچڈگف’è‰·“x‰؛ŒАMIN
        /// </summary>
        public int Zone1CoolingTempSettingMIN
        {
            get => Indoor.ControlLink.AtwMode.Zone1CoolingTempSettingMIN;
            set => Indoor.ControlLink.AtwMode.Zone1CoolingTempSettingMIN = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“P—âچڈگف’è‰·“x‰؛ŒАMAX
        /// </summary>
        public int Zone1CoolingTempSettingMAX
        {
            get => Indoor.ControlLink.AtwMode.Zone1CoolingTempSettingMAX;
            set => Indoor.ControlLink.AtwMode.Zone1CoolingTempSettingMAX = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“Q—âچڈگف’è‰·“x‰؛ŒАMIN
        /// </summary>
        public int Zone2CoolingTempSettingMIN
        {
            get => Indoor.ControlLink.AtwMode.Zone2CoolingTempSettingMIN;
            set => Indoor.ControlLink.AtwMode.Zone2CoolingTempSettingMIN = value;
        }
        /// <summary>
        /// ƒYپ[ƒ“Q—âچڈگف’è‰·“x‰؛ŒАMAX
        /// </summary>
        public int Zone2CoolingTempSettingMAX
        {
            get => Indoor.ControlLink.AtwMode.Zone2CoolingTempSettingMAX;
            set => Indoor.ControlLink.AtwMode.Zone2CoolingTempSettingMAX = value;
        }
        /// <summary>
        /// ’·ژüگف’è‰·“x‰؛ŒАMIN
        /// </summary>
        public int HotWaterTempSettingMIN
        {
            get => Indoor.ControlLink.AtwMode.HotWaterTempSettingMIN;
            set => Indoor.ControlLink.AtwMode.HotWaterTempSettingMIN = value;
        }
        /// <summary>
        /// ’·ژüگف’è‰·“x‰؛ŒАMAX
        /// </summary>
        public int HotWaterTempSettingMAX
        {
            get => Indoor.ControlLink.AtwMode.HotWaterTempSettingMAX;
            set => Indoor.ControlLink.AtwMode.HotWaterTempSettingMAX = value;
        }
        /// <summary>
        /// گ§ٹE‰·“x‹HچىMIN
        /// </summary>
        public int Zone1ControlTempMIN
        {
            // The control-temperature MIN/MAX pairs follow the same pass-through rule, and there
            // is no cross-check against the setting ranges above.
            get => Indoor.ControlLink.AtwMode.Zone1ControlTempMIN;
            set => Indoor.ControlLink.AtwMode.Zone1ControlTempMIN = value;
        }
        /// <summary>
        /// گ§ٹE‰·“x‹HچىMAX
        /// </summary>
        public int Zone1ControlTempMAX
        {
            get => Indoor.ControlLink.AtwMode.Zone1ControlTempMAX;
            set => Indoor.ControlLink.AtwMode.Zone1ControlTempMAX = value;
        }
        /// <summary>
        /// گ§ٹE‰·“x‹HچىMIN
        /// </summary>
        public int Zone2ControlTempMIN
        {
            get => Indoor.ControlLink.AtwMode.Zone2ControlTempMIN;
            set => Indoor.ControlLink.AtwMode.Zone2ControlTempMIN = value;
        }
        /// <summary>
        /// گ§ٹE‰·“x‹HچىMAX
        /// </summary>
        public int Zone2ControlTempMAX
        {
            get => Indoor.ControlLink.AtwMode.Zone2ControlTempMAX;
            set => Indoor.ControlLink.AtwMode.Zone2ControlTempMAX = value;
        }
        /// <summary>
        /// ’·ژü‰·“x‹HچىMIN
        /// </summary>
        public int HotWaterControlTempMIN
        {
            get => Indoor.ControlLink.AtwMode.HotWaterControlTempMIN;
            set => Indoor.ControlLink.AtwMode.HotWaterControlTempMIN = value;
        }
        /// <summary>
        /// ’·ژü‰·“x‹HچىMAX
        /// </summary>
        public int HotWaterControlTempMAX
        {
            get => Indoor.ControlLink.AtwMode.HotWaterControlTempMAX;
            set => Indoor.ControlLink.AtwMode.HotWaterControlTempMAX = value;
        }
        /// <summary>
        /// Ž©“®‰·“xگف’è”\ƒ‚پ[ƒhLŒّ
        /// </summary>
        public bool OptionAutoTemp
        {
            // The option flags are plain pass-throughs, and setting one never changes UseHotWater
            // or any other flag.
            get => Indoor.ControlLink.AtwMode.OptionAutoTemp;
            set => Indoor.ControlLink.AtwMode.OptionAutoTemp = value;
        }
        /// <summary>
        /// ‹H–ژ«–³ˆق‚حLŒّ=true
        /// </summary>
        public bool OptionNightSetback
        {
            get => Indoor.ControlLink.AtwMode.OptionNightSetback;
            set => Indoor.ControlLink.AtwMode.OptionNightSetback = value;
        }
        /// <summary>
        /// ‘[”L–hژ~‚حLŒّ=true
        /// </summary>
        public bool OptionFrostProtection
        {
            get => Indoor.ControlLink.AtwMode.OptionFrostProtection;
            set => Indoor.ControlLink.AtwMode.OptionFrostProtection = value;
        }
        /// <summary>
        /// Œ•‹m—LŒّ=true (پ¦’·ژüپ`—LŒّژ‍@Œ•‹m—LŒّ=Œإ’è)
        /// </summary>
        public bool OptionAntiBacteria
        {
            get => Indoor.ControlLink.AtwMode.OptionAntiBacteria;
            set => Indoor.ControlLink.AtwMode.OptionAntiBacteria = value;
        }

        /// <summary>
        /// گe‚©‚ا‚¤‚©
        /// </summary>
        public bool IsParent => Indoor.IsParent;
        /// <summary>
        /// AtoW‚Ç‚¤‚©
        /// </summary>
        public bool IsAirToWater => Indoor.IsAirToWaterHeatPump();

        //‹¤’تˆٌگ”
        /// <summary>
        /// ŒںچُپE“oک^چد•”•ھ
        /// </summary>
        protected IndoorSetting Indoor { get; private set; }

        /// <summary>
        /// ƒRƒ“ƒXƒgƒ‰ƒNƒ^
        /// </summary>
        public AtwControlModeViewModel(IndoorSetting indoor)
        {
            // The reference is stored without a null check, so a null argument only fails later,
            // at the first property access.
            Indoor = indoor;
        }
        /// <summary>
        /// عVCEhں‚حچXگVŒمپAŒؤ‚رڈo‚±‚¤
        /// </summary>
        /// <returns></returns>
        public IndoorSetting GetSetting()
        {
            // Returns the object passed to the constructor, with every change made through the
            // setters already applied, so the caller has nothing to merge back.
            return Indoor;
        }
    }
}
