
namespace Midarel.SFC.UI.Forms.Control
{
    partial class SystemGridView
    {
        /// <summary> 
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード

        /// <summary> 
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("SystemSetting", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn BuildingName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("BuildingName");
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SystemName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SystemName");
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ControllerID = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ControllerID");
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ControllerNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ControllerNo");
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn IntegrationServer = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IntegrationServer");
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn GatewayCount = new Infragistics.Win.UltraWinGrid.UltraGridColumn("GatewayCount");
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn LocalServerCount = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LocalServerCount");
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn RemoteWatchServerCount = new Infragistics.Win.UltraWinGrid.UltraGridColumn("RemoteWatchServerCount");
            Infragistics.Win.Appearance appearance26 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ControllerBuiltInIO = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ControllerBuiltInIO");
            Infragistics.Win.Appearance appearance28 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn IOKitCount = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IOKitCount");
            Infragistics.Win.Appearance appearance30 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn IndoorUnitCount = new Infragistics.Win.UltraWinGrid.UltraGridColumn("IndoorUnitCount");
            Infragistics.Win.Appearance appearance32 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DailyReport = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DailyReport");
            Infragistics.Win.Appearance appearance34 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn MonthlyReport = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MonthlyReport");
            Infragistics.Win.Appearance appearance36 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn LinkageLockCentralizedControl = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LinkageLockCentralizedControl");
            Infragistics.Win.Appearance appearance38 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DateTimeFormat = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DateTimeFormat");
            Infragistics.Win.Appearance appearance40 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn FirstDayOfWeek = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FirstDayOfWeek");
            Infragistics.Win.Appearance appearance42 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ScheduleOperationCentralizedControl = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ScheduleOperationCentralizedControl");
            Infragistics.Win.Appearance appearance44 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ScheduleSettingUnit = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ScheduleSettingUnit");
            Infragistics.Win.Appearance appearance46 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SimpleSettingMode = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SimpleSettingMode");
            Infragistics.Win.Appearance appearance48 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TouchController128GroupSetting = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TouchController128GroupSetting");
            Infragistics.Win.Appearance appearance50 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn EnergyMonitoring = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EnergyMonitoring");
            Infragistics.Win.Appearance appearance52 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PulseConstants = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PulseConstants");
            Infragistics.Win.Appearance appearance54 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DivideType = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DivideType");
            Infragistics.Win.Appearance appearance56 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ReportByBill = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ReportByBill");
            Infragistics.Win.Appearance appearance58 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn FilterSignView = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FilterSignView");
            Infragistics.Win.Appearance appearance60 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn WholeBuildingDisplayMode = new Infragistics.Win.UltraWinGrid.UltraGridColumn("WholeBuildingDisplayMode");
            Infragistics.Win.Appearance appearance62 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn NumberOfBlockDisplayButtons = new Infragistics.Win.UltraWinGrid.UltraGridColumn("NumberOfBlockDisplayButtons");
            Infragistics.Win.Appearance appearance64 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn NumberOfTenantDisplayButtons = new Infragistics.Win.UltraWinGrid.UltraGridColumn("NumberOfTenantDisplayButtons");
            Infragistics.Win.Appearance appearance66 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn NumberOfAreaDisplayButtons = new Infragistics.Win.UltraWinGrid.UltraGridColumn("NumberOfAreaDisplayButtons");
            Infragistics.Win.Appearance appearance68 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn NumberOfRCGroupIndoorDisplayButtons = new Infragistics.Win.UltraWinGrid.UltraGridColumn("NumberOfRCGroupIndoorDisplayButtons");
            Infragistics.Win.Appearance appearance70 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn BackLightSaveCount = new Infragistics.Win.UltraWinGrid.UltraGridColumn("BackLightSaveCount");
            Infragistics.Win.Appearance appearance72 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DisplayLanguage = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayLanguage");
            Infragistics.Win.Appearance appearance74 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CodeFileLanguage = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CodeFileLanguage");
            Infragistics.Win.Appearance appearance76 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TemperatureInterval = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TemperatureInterval");
            Infragistics.Win.Appearance appearance78 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TemperatureUnit = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TemperatureUnit");
            Infragistics.Win.Appearance appearance80 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TemperatureGraphDisplayMinimum = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TemperatureGraphDisplayMinimum");
            Infragistics.Win.Appearance appearance82 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TemperatureGraphDisplayMaximum = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TemperatureGraphDisplayMaximum");
            Infragistics.Win.Appearance appearance84 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SignalLogic = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SignalLogic");
            Infragistics.Win.Appearance appearance86 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ProcessFireAlarm = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProcessFireAlarm");
            Infragistics.Win.Appearance appearance88 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ProcessPowerOutage = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProcessPowerOutage");
            Infragistics.Win.Appearance appearance90 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ProcessPrivatePowerGeneration = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProcessPrivatePowerGeneration");
            Infragistics.Win.Appearance appearance92 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ProcessSecurity = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProcessSecurity");
            Infragistics.Win.Appearance appearance94 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ProcessGeneral = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProcessGeneral");
            Infragistics.Win.Appearance appearance96 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ProcessDemand = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProcessDemand");
            Infragistics.Win.Appearance appearance98 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ReturnMethodFireAlarm = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ReturnMethodFireAlarm");
            Infragistics.Win.Appearance appearance100 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ReturnMethodPowerOutage = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ReturnMethodPowerOutage");
            Infragistics.Win.Appearance appearance102 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PriorityArrayDetect = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PriorityArrayDetect");
            Infragistics.Win.Appearance appearance104 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn EventPriority = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EventPriority");
            Infragistics.Win.Appearance appearance106 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TogetherSmartManager = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TogetherSmartManager");
            Infragistics.Win.Appearance appearance108 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TogetherTouchController = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TogetherTouchController");
            Infragistics.Win.Appearance appearance110 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TogetherRemoteMonitoring = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TogetherRemoteMonitoring");
            Infragistics.Win.Appearance appearance112 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn TogetherRemoteMonitoringType = new Infragistics.Win.UltraWinGrid.UltraGridColumn("TogetherRemoteMonitoringType");
            Infragistics.Win.Appearance appearance114 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedSchedule = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedSchedule");
            Infragistics.Win.Appearance appearance116 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedCalendar = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedCalendar");
            Infragistics.Win.Appearance appearance118 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedTrendLogReadRange = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedTrendLogReadRange");
            Infragistics.Win.Appearance appearance120 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedAccumulator = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedAccumulator");
            Infragistics.Win.Appearance appearance122 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedSubscribeCOV = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedSubscribeCOV");
            Infragistics.Win.Appearance appearance124 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedCommandFailuerNotice = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedCommandFailuerNotice");
            Infragistics.Win.Appearance appearance126 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DefaultPresentValue = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DefaultPresentValue");
            Infragistics.Win.Appearance appearance128 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CorrectSummerTime = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CorrectSummerTime");
            Infragistics.Win.Appearance appearance130 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedSummerTime = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedSummerTime");
            Infragistics.Win.Appearance appearance132 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AssignAllFlapInGroup = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AssignAllFlapInGroup");
            Infragistics.Win.Appearance appearance134 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn MemoryRefresh = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MemoryRefresh");
            Infragistics.Win.Appearance appearance136 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn WebRebootTime = new Infragistics.Win.UltraWinGrid.UltraGridColumn("WebRebootTime");
            Infragistics.Win.Appearance appearance138 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SwitchStartMode = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SwitchStartMode");
            Infragistics.Win.Appearance appearance140 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SwitchCentralAddress = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SwitchCentralAddress");
            Infragistics.Win.Appearance appearance142 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SwitchCommandIndoorConnection = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SwitchCommandIndoorConnection");
            Infragistics.Win.Appearance appearance144 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedOutputAlertHistory = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedOutputAlertHistory");
            Infragistics.Win.Appearance appearance146 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn EnabledWindVelocity5Speed = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EnabledWindVelocity5Speed");
            Infragistics.Win.Appearance appearance148 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DetailSettingMode = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DetailSettingMode");
            Infragistics.Win.Appearance appearance150 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ConnectionSiteRegion = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ConnectionSiteRegion");
            Infragistics.Win.Appearance appearance152 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn UsageCloud = new Infragistics.Win.UltraWinGrid.UltraGridColumn("UsageCloud");
            Infragistics.Win.Appearance appearance154 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedDualSetPointSchedule = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedDualSetPointSchedule");
            Infragistics.Win.Appearance appearance156 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DecimalSeparator = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DecimalSeparator");
            Infragistics.Win.Appearance appearance158 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedMiddleEastESMA = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedMiddleEastESMA");
            Infragistics.Win.Appearance appearance160 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PowerPeakcutCondition = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerPeakcutCondition");
            Infragistics.Win.Appearance appearance162 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PowerPeakcutMeasurement = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PowerPeakcutMeasurement");
            Infragistics.Win.Appearance appearance164 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CentralID = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CentralID");
            Infragistics.Win.Appearance appearance166 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn LocalID = new Infragistics.Win.UltraWinGrid.UltraGridColumn("LocalID");
            Infragistics.Win.Appearance appearance168 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contacts");
            Infragistics.Win.Appearance appearance170 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ServiceCompanyID = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ServiceCompanyID");
            Infragistics.Win.Appearance appearance172 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CenterServerIpAddress = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CenterServerIpAddress");
            Infragistics.Win.Appearance appearance174 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn WattsConversion = new Infragistics.Win.UltraWinGrid.UltraGridColumn("WattsConversion");
            Infragistics.Win.Appearance appearance176 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Building = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Building");
            Infragistics.Win.Appearance appearance178 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PropertyNo = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PropertyNo");
            Infragistics.Win.Appearance appearance180 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PropertyName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PropertyName");
            Infragistics.Win.Appearance appearance182 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CustomerName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CustomerName");
            Infragistics.Win.Appearance appearance184 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ContactName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ContactName");
            Infragistics.Win.Appearance appearance186 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Address = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Address");
            Infragistics.Win.Appearance appearance188 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn InstallerName = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InstallerName");
            Infragistics.Win.Appearance appearance190 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn InstallDate = new Infragistics.Win.UltraWinGrid.UltraGridColumn("InstallDate");
            Infragistics.Win.Appearance appearance192 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CommissioningDate = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CommissioningDate");
            Infragistics.Win.Appearance appearance194 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn PersonInCharge = new Infragistics.Win.UltraWinGrid.UltraGridColumn("PersonInCharge");
            Infragistics.Win.Appearance appearance196 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Comments = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Comments");
            Infragistics.Win.Appearance appearance198 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Version = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Version");
            Infragistics.Win.Appearance appearance200 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn SystemSelection = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SystemSelection");
            Infragistics.Win.Appearance appearance202 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CoolingTemperature = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CoolingTemperature");
            Infragistics.Win.Appearance appearance204 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn HeatingTemperature = new Infragistics.Win.UltraWinGrid.UltraGridColumn("HeatingTemperature");
            Infragistics.Win.Appearance appearance206 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CommonPipeToBranch = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CommonPipeToBranch");
            Infragistics.Win.Appearance appearance208 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CommonHeightBetweenIndoor = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CommonHeightBetweenIndoor");
            Infragistics.Win.Appearance appearance210 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn MonthlyMeterReadings = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MonthlyMeterReadings");
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedRefrigerantLeakage = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedRefrigerantLeakage");
            Infragistics.Win.Appearance appearance212 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CalcTargetMultiTenantSetting = new Infragistics.Win.UltraWinGrid.UltraGridColumn("CalcTargetMultiTenantSetting");
            Infragistics.Win.Appearance appearance214 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn BACnetProtocolVersion = new Infragistics.Win.UltraWinGrid.UltraGridColumn("BACnetProtocolVersion");
            Infragistics.Win.Appearance appearance216 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn ProhibitRequest = new Infragistics.Win.UltraWinGrid.UltraGridColumn("ProhibitRequest");
            Infragistics.Win.Appearance appearance218 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn WhohasService = new Infragistics.Win.UltraWinGrid.UltraGridColumn("WhohasService");
            Infragistics.Win.Appearance appearance220 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DisplayOfSettingGridConnectedDefrost = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayOfSettingGridConnectedDefrost");
            Infragistics.Win.Appearance appearance222 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedDualSetPointSetting = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedDualSetPointSetting");
            Infragistics.Win.Appearance appearance224 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DeviceObjectNameSetting = new Infragistics.Win.UltraWinGrid.UltraGridColumn("DeviceObjectNameSetting");
            Infragistics.Win.Appearance appearance226 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn AllowedReliabilityProperty = new Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedReliabilityProperty");
            Infragistics.Win.Appearance appearance228 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn EnergymonitorUnitgraphExtendDisplaySetting = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EnergymonitorUnitgraphExtendDisplaySetting");
            Infragistics.Win.Appearance appearance230 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn EstimatedEerCopDisplayScopeSetting = new Infragistics.Win.UltraWinGrid.UltraGridColumn("EstimatedEerCopDisplayScopeSetting");
            Infragistics.Win.Appearance appearance232 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn CodeFileAndTreeLanguage = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_CodeFileAndTreeLanguage, 0);
            Infragistics.Win.Appearance appearance234 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn BACnetListeningPort = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_BACnetListeningPort, 1);
            Infragistics.Win.Appearance appearance236 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn BACnetBroadcastPort = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_BACnetBroadcastPort, 2);
            Infragistics.Win.Appearance appearance238 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn BACnetDeviceInstanceNumber = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_BACnetDeviceInstanceNumber, 3);
            Infragistics.Win.Appearance appearance240 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn BACnetInstanceNumberSetting = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_BACnetInstanceNumberSetting, 4);
            Infragistics.Win.Appearance appearance242 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact1", 5);
            Infragistics.Win.Appearance appearance244 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact2", 6);
            Infragistics.Win.Appearance appearance246 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact3", 7);
            Infragistics.Win.Appearance appearance248 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact4", 8);
            Infragistics.Win.Appearance appearance250 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact5", 9);
            Infragistics.Win.Appearance appearance252 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact6", 10);
            Infragistics.Win.Appearance appearance254 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts7 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact7", 11);
            Infragistics.Win.Appearance appearance256 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts8 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact8", 12);
            Infragistics.Win.Appearance appearance258 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts9 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact9", 13);
            Infragistics.Win.Appearance appearance260 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn Contacts10 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("Contact10", 14);
            Infragistics.Win.Appearance appearance262 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridColumn DayMonthYearFormatPatternType2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn(Key_DayMonthYearFormatPatternType2, 15);
            Infragistics.Win.Appearance appearance264 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridGroup cardLayoutGroup1 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("item", 429551766);
            Infragistics.Win.UltraWinGrid.UltraGridGroup cardLayoutGroup2 = new Infragistics.Win.UltraWinGrid.UltraGridGroup("data", 429551767);
            Infragistics.Win.UltraWinGrid.UltraGridGroup GroupContacts = new Infragistics.Win.UltraWinGrid.UltraGridGroup(Key_GroupContacts, 429551768);
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.RowLayout rowLayout26 = new Infragistics.Win.UltraWinGrid.RowLayout("x1");
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo1 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "BuildingName", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo2 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "SystemName", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo3 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ControllerID", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo4 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ControllerNo", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo5 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "IntegrationServer", -1, Infragistics.Win.DefaultableBoolean.False);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo6 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "GatewayCount", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo7 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "LocalServerCount", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo8 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "RemoteWatchServerCount", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo9 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ControllerBuiltInIO", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo10 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "IOKitCount", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo11 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "IndoorUnitCount", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo12 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DailyReport", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo13 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "MonthlyReport", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo14 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "LinkageLockCentralizedControl", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo15 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DateTimeFormat", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo16 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "FirstDayOfWeek", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo17 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ScheduleOperationCentralizedControl", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo18 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ScheduleSettingUnit", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo19 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "SimpleSettingMode", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo20 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TouchController128GroupSetting", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo21 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "EnergyMonitoring", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo22 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PulseConstants", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo23 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DivideType", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo24 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ReportByBill", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo25 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "FilterSignView", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo26 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "WholeBuildingDisplayMode", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo27 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "NumberOfBlockDisplayButtons", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo28 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "NumberOfTenantDisplayButtons", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo29 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "NumberOfAreaDisplayButtons", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo30 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "NumberOfRCGroupIndoorDisplayButtons", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo31 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "BackLightSaveCount", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo32 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DisplayLanguage", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo33 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CodeFileLanguage", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo34 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TemperatureInterval", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo35 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TemperatureUnit", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo36 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TemperatureGraphDisplayMinimum", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo37 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TemperatureGraphDisplayMaximum", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo38 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "SignalLogic", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo39 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ProcessFireAlarm", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo40 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ProcessPowerOutage", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo41 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ProcessPrivatePowerGeneration", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo42 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ProcessSecurity", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo43 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ProcessGeneral", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo44 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ProcessDemand", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo45 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ReturnMethodFireAlarm", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo46 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ReturnMethodPowerOutage", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo47 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PriorityArrayDetect", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo48 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "EventPriority", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo49 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TogetherSmartManager", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo50 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TogetherTouchController", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo51 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TogetherRemoteMonitoring", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo52 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "TogetherRemoteMonitoringType", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo53 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedSchedule", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo54 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedCalendar", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo55 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedTrendLogReadRange", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo56 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedAccumulator", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo57 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedSubscribeCOV", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo58 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedCommandFailuerNotice", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo59 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DefaultPresentValue", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo60 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CorrectSummerTime", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo61 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedSummerTime", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo62 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AssignAllFlapInGroup", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo63 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "MemoryRefresh", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo64 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "WebRebootTime", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo65 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "SwitchStartMode", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo66 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "SwitchCentralAddress", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo67 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "SwitchCommandIndoorConnection", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo68 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedOutputAlertHistory", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo69 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "EnabledWindVelocity5Speed", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo70 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DetailSettingMode", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo71 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ConnectionSiteRegion", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo72 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "UsageCloud", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo73 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedDualSetPointSchedule", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo74 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DecimalSeparator", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo75 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedMiddleEastESMA", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo76 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PowerPeakcutCondition", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo77 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PowerPeakcutMeasurement", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo78 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CentralID", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo79 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "LocalID", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo80 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contacts", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo81 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ServiceCompanyID", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo82 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CenterServerIpAddress", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo83 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "WattsConversion", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo84 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Building", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo85 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PropertyNo", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo86 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PropertyName", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo87 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CustomerName", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo88 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ContactName", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo89 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Address", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo90 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "InstallerName", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo91 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "InstallDate", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo92 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CommissioningDate", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo93 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "PersonInCharge", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo94 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Comments", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo95 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Version", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo96 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "SystemSelection", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo97 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CoolingTemperature", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo98 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "HeatingTemperature", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo99 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CommonPipeToBranch", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo100 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CommonHeightBetweenIndoor", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo101 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "MonthlyMeterReadings", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo102 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedRefrigerantLeakage", -1, Infragistics.Win.DefaultableBoolean.True);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo103 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "CalcTargetMultiTenantSetting", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo104 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "BACnetProtocolVersion", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo105 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "ProhibitRequest", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo106 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "WhohasService", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo107 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DisplayOfSettingGridConnectedDefrost", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo108 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedDualSetPointSetting", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo109 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "DeviceObjectNameSetting", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo110 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "AllowedReliabilityProperty", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo111 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "EnergymonitorUnitgraphExtendDisplaySetting", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo112 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "EstimatedEerCopDisplayScopeSetting", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo113 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, Key_CodeFileAndTreeLanguage, 0, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo114 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, Key_BACnetListeningPort, 1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo115 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, Key_BACnetBroadcastPort, 2, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo116 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, Key_BACnetDeviceInstanceNumber, 3, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo117 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, Key_BACnetInstanceNumberSetting, 4, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo118 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact1", 5, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo119 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact2", 6, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo120 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact3", 7, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo121 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact4", 8, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo122 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact5", 9, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo123 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact6", 10, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo124 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact7", 11, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo125 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact8", 12, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo126 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact9", 13, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo127 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, "Contact10", 14, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo128 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Column, Key_DayMonthYearFormatPatternType2, 15, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo129 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "item", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo130 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, "data", -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo rowLayoutColumnInfo131 = new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo(Infragistics.Win.UltraWinGrid.RowLayoutColumnInfoContext.Group, Key_GroupContacts, -1, Infragistics.Win.DefaultableBoolean.Default);
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("MonthlyMeterReadings", 0);
            Infragistics.Win.UltraWinGrid.UltraGridColumn YearMonth = new Infragistics.Win.UltraWinGrid.UltraGridColumn("YearMonth");
            Infragistics.Win.UltraWinGrid.UltraGridColumn FirstDay = new Infragistics.Win.UltraWinGrid.UltraGridColumn("FirstDay");
            Infragistics.Win.UltraWinGrid.UltraGridColumn SecondDay = new Infragistics.Win.UltraWinGrid.UltraGridColumn("SecondDay");
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            this.SystemGrid = new BasicGrid();
            this.SystemSettingBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.SystemGrid)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.SystemSettingBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // SystemGrid
            // 
            this.SystemGrid.DataSource = this.SystemSettingBindingSource;
            appearance4.BackColor = System.Drawing.SystemColors.AppWorkspace;
            appearance4.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.SystemGrid.DisplayLayout.Appearance = appearance4;
            this.SystemGrid.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ExtendLastColumn;
            ultraGridBand1.CardSettings.AllowLabelSizing = false;
            ultraGridBand1.CardSettings.AllowSizing = false;
            ultraGridBand1.CardSettings.AutoFit = true;
            ultraGridBand1.CardSettings.CardScrollbars = Infragistics.Win.UltraWinGrid.CardScrollbars.None;
            ultraGridBand1.CardSettings.MaxCardAreaCols = 1;
            ultraGridBand1.CardSettings.MaxCardAreaRows = 1;
            ultraGridBand1.CardSettings.ShowCaption = false;
            ultraGridBand1.CardSettings.Style = Infragistics.Win.UltraWinGrid.CardStyle.StandardLabels;
            ultraGridBand1.CardView = true;
            appearance12.TextHAlignAsString = "Left";
            appearance12.TextVAlignAsString = "Middle";
            BuildingName.CellAppearance = appearance12;
            BuildingName.Header.VisiblePosition = 0;
            BuildingName.RowLayoutColumnInfo.OriginX = 0;
            BuildingName.RowLayoutColumnInfo.OriginY = 1;
            BuildingName.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            BuildingName.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            BuildingName.RowLayoutColumnInfo.SpanX = 2;
            BuildingName.RowLayoutColumnInfo.SpanY = 2;
            BuildingName.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            BuildingName.Width = 109;
            appearance14.TextHAlignAsString = "Left";
            appearance14.TextVAlignAsString = "Middle";
            SystemName.CellAppearance = appearance14;
            SystemName.Header.VisiblePosition = 1;
            SystemName.Hidden = true;
            SystemName.RowLayoutColumnInfo.OriginX = 2;
            SystemName.RowLayoutColumnInfo.OriginY = 0;
            SystemName.RowLayoutColumnInfo.SpanX = 2;
            SystemName.RowLayoutColumnInfo.SpanY = 2;
            appearance16.TextHAlignAsString = "Left";
            appearance16.TextVAlignAsString = "Middle";
            ControllerID.CellAppearance = appearance16;
            ControllerID.Header.VisiblePosition = 2;
            ControllerID.Hidden = true;
            appearance18.TextHAlignAsString = "Left";
            appearance18.TextVAlignAsString = "Middle";
            ControllerNo.CellAppearance = appearance18;
            ControllerNo.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ControllerNo.Header.VisiblePosition = 3;
            ControllerNo.Hidden = true;
            ControllerNo.RowLayoutColumnInfo.OriginX = 0;
            ControllerNo.RowLayoutColumnInfo.OriginY = 3;
            ControllerNo.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ControllerNo.RowLayoutColumnInfo.SpanX = 2;
            ControllerNo.RowLayoutColumnInfo.SpanY = 2;
            ControllerNo.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance20.TextHAlignAsString = "Left";
            appearance20.TextVAlignAsString = "Middle";
            IntegrationServer.CellAppearance = appearance20;
            IntegrationServer.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            IntegrationServer.Header.VisiblePosition = 4;
            IntegrationServer.Hidden = true;
            IntegrationServer.RowLayoutColumnInfo.OriginX = 0;
            IntegrationServer.RowLayoutColumnInfo.OriginY = 5;
            IntegrationServer.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            IntegrationServer.RowLayoutColumnInfo.SpanX = 2;
            IntegrationServer.RowLayoutColumnInfo.SpanY = 2;
            IntegrationServer.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance22.TextHAlignAsString = "Left";
            appearance22.TextVAlignAsString = "Middle";
            GatewayCount.CellAppearance = appearance22;
            GatewayCount.Header.VisiblePosition = 5;
            GatewayCount.Hidden = true;
            GatewayCount.MaxValue = 8;
            GatewayCount.MinValue = 0;
            GatewayCount.RowLayoutColumnInfo.OriginX = 0;
            GatewayCount.RowLayoutColumnInfo.OriginY = 7;
            GatewayCount.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            GatewayCount.RowLayoutColumnInfo.SpanX = 2;
            GatewayCount.RowLayoutColumnInfo.SpanY = 2;
            GatewayCount.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance24.TextHAlignAsString = "Left";
            appearance24.TextVAlignAsString = "Middle";
            LocalServerCount.CellAppearance = appearance24;
            LocalServerCount.Header.VisiblePosition = 6;
            LocalServerCount.Hidden = true;
            appearance26.TextHAlignAsString = "Left";
            appearance26.TextVAlignAsString = "Middle";
            RemoteWatchServerCount.CellAppearance = appearance26;
            RemoteWatchServerCount.Header.VisiblePosition = 7;
            RemoteWatchServerCount.Hidden = true;
            appearance28.TextHAlignAsString = "Left";
            appearance28.TextVAlignAsString = "Middle";
            ControllerBuiltInIO.CellAppearance = appearance28;
            ControllerBuiltInIO.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ControllerBuiltInIO.Header.VisiblePosition = 8;
            ControllerBuiltInIO.RowLayoutColumnInfo.OriginX = 0;
            ControllerBuiltInIO.RowLayoutColumnInfo.OriginY = 3;
            ControllerBuiltInIO.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ControllerBuiltInIO.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ControllerBuiltInIO.RowLayoutColumnInfo.SpanX = 2;
            ControllerBuiltInIO.RowLayoutColumnInfo.SpanY = 2;
            ControllerBuiltInIO.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance30.TextHAlignAsString = "Left";
            appearance30.TextVAlignAsString = "Middle";
            IOKitCount.CellAppearance = appearance30;
            IOKitCount.Header.VisiblePosition = 9;
            IOKitCount.Hidden = true;
            IOKitCount.RowLayoutColumnInfo.OriginX = 0;
            IOKitCount.RowLayoutColumnInfo.OriginY = 11;
            IOKitCount.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            IOKitCount.RowLayoutColumnInfo.SpanX = 2;
            IOKitCount.RowLayoutColumnInfo.SpanY = 2;
            appearance32.TextHAlignAsString = "Left";
            appearance32.TextVAlignAsString = "Middle";
            IndoorUnitCount.CellAppearance = appearance32;
            IndoorUnitCount.Header.VisiblePosition = 10;
            IndoorUnitCount.MaxValue = 128;
            IndoorUnitCount.MinValue = 1;
            IndoorUnitCount.PromptChar = ' ';
            IndoorUnitCount.RowLayoutColumnInfo.OriginX = 0;
            IndoorUnitCount.RowLayoutColumnInfo.OriginY = 5;
            IndoorUnitCount.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            IndoorUnitCount.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            IndoorUnitCount.RowLayoutColumnInfo.SpanX = 2;
            IndoorUnitCount.RowLayoutColumnInfo.SpanY = 2;
            IndoorUnitCount.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance34.TextHAlignAsString = "Left";
            appearance34.TextVAlignAsString = "Middle";
            DailyReport.CellAppearance = appearance34;
            DailyReport.Header.VisiblePosition = 11;
            DailyReport.MaskInput = "hh:mm";
            DailyReport.RowLayoutColumnInfo.OriginX = 0;
            DailyReport.RowLayoutColumnInfo.OriginY = 7;
            DailyReport.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            DailyReport.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            DailyReport.RowLayoutColumnInfo.SpanX = 2;
            DailyReport.RowLayoutColumnInfo.SpanY = 2;
            DailyReport.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Time;
            appearance36.TextHAlignAsString = "Left";
            appearance36.TextVAlignAsString = "Middle";
            MonthlyReport.CellAppearance = appearance36;
            MonthlyReport.Header.VisiblePosition = 12;
            MonthlyReport.MaxValue = 31;
            MonthlyReport.MinValue = 1;
            MonthlyReport.PromptChar = ' ';
            MonthlyReport.RowLayoutColumnInfo.OriginX = 0;
            MonthlyReport.RowLayoutColumnInfo.OriginY = 9;
            MonthlyReport.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            MonthlyReport.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            MonthlyReport.RowLayoutColumnInfo.SpanX = 2;
            MonthlyReport.RowLayoutColumnInfo.SpanY = 2;
            MonthlyReport.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance38.TextHAlignAsString = "Left";
            appearance38.TextVAlignAsString = "Middle";
            LinkageLockCentralizedControl.CellAppearance = appearance38;
            LinkageLockCentralizedControl.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            LinkageLockCentralizedControl.Header.VisiblePosition = 13;
            LinkageLockCentralizedControl.RowLayoutColumnInfo.OriginX = 0;
            LinkageLockCentralizedControl.RowLayoutColumnInfo.OriginY = 11;
            LinkageLockCentralizedControl.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            LinkageLockCentralizedControl.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            LinkageLockCentralizedControl.RowLayoutColumnInfo.SpanX = 2;
            LinkageLockCentralizedControl.RowLayoutColumnInfo.SpanY = 2;
            LinkageLockCentralizedControl.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance40.TextHAlignAsString = "Left";
            appearance40.TextVAlignAsString = "Middle";
            DateTimeFormat.CellAppearance = appearance40;
            DateTimeFormat.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DateTimeFormat.Header.VisiblePosition = 14;
            DateTimeFormat.RowLayoutColumnInfo.OriginX = 0;
            DateTimeFormat.RowLayoutColumnInfo.OriginY = 13;
            DateTimeFormat.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            DateTimeFormat.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            DateTimeFormat.RowLayoutColumnInfo.SpanX = 2;
            DateTimeFormat.RowLayoutColumnInfo.SpanY = 2;
            DateTimeFormat.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance42.TextHAlignAsString = "Left";
            appearance42.TextVAlignAsString = "Middle";
            FirstDayOfWeek.CellAppearance = appearance42;
            FirstDayOfWeek.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            FirstDayOfWeek.Header.VisiblePosition = 15;
            FirstDayOfWeek.RowLayoutColumnInfo.OriginX = 0;
            FirstDayOfWeek.RowLayoutColumnInfo.OriginY = 15;
            FirstDayOfWeek.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            FirstDayOfWeek.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            FirstDayOfWeek.RowLayoutColumnInfo.SpanX = 2;
            FirstDayOfWeek.RowLayoutColumnInfo.SpanY = 2;
            FirstDayOfWeek.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance44.TextHAlignAsString = "Left";
            appearance44.TextVAlignAsString = "Middle";
            ScheduleOperationCentralizedControl.CellAppearance = appearance44;
            ScheduleOperationCentralizedControl.Header.VisiblePosition = 16;
            ScheduleOperationCentralizedControl.Hidden = true;
            ScheduleOperationCentralizedControl.RowLayoutColumnInfo.OriginX = 0;
            ScheduleOperationCentralizedControl.RowLayoutColumnInfo.OriginY = 25;
            ScheduleOperationCentralizedControl.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ScheduleOperationCentralizedControl.RowLayoutColumnInfo.SpanX = 2;
            ScheduleOperationCentralizedControl.RowLayoutColumnInfo.SpanY = 2;
            appearance46.TextHAlignAsString = "Left";
            appearance46.TextVAlignAsString = "Middle";
            ScheduleSettingUnit.CellAppearance = appearance46;
            ScheduleSettingUnit.Header.VisiblePosition = 17;
            ScheduleSettingUnit.Hidden = true;
            ScheduleSettingUnit.RowLayoutColumnInfo.OriginX = 0;
            ScheduleSettingUnit.RowLayoutColumnInfo.OriginY = 49;
            ScheduleSettingUnit.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ScheduleSettingUnit.RowLayoutColumnInfo.SpanX = 2;
            ScheduleSettingUnit.RowLayoutColumnInfo.SpanY = 2;
            appearance48.TextHAlignAsString = "Left";
            appearance48.TextVAlignAsString = "Middle";
            SimpleSettingMode.CellAppearance = appearance48;
            SimpleSettingMode.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            SimpleSettingMode.Header.VisiblePosition = 18;
            SimpleSettingMode.RowLayoutColumnInfo.OriginX = 0;
            SimpleSettingMode.RowLayoutColumnInfo.OriginY = 17;
            SimpleSettingMode.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            SimpleSettingMode.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            SimpleSettingMode.RowLayoutColumnInfo.SpanX = 2;
            SimpleSettingMode.RowLayoutColumnInfo.SpanY = 2;
            SimpleSettingMode.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance50.TextHAlignAsString = "Left";
            appearance50.TextVAlignAsString = "Middle";
            TouchController128GroupSetting.CellAppearance = appearance50;
            TouchController128GroupSetting.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            TouchController128GroupSetting.Header.VisiblePosition = 19;
            TouchController128GroupSetting.RowLayoutColumnInfo.OriginX = 0;
            TouchController128GroupSetting.RowLayoutColumnInfo.OriginY = 19;
            TouchController128GroupSetting.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TouchController128GroupSetting.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TouchController128GroupSetting.RowLayoutColumnInfo.SpanX = 2;
            TouchController128GroupSetting.RowLayoutColumnInfo.SpanY = 2;
            TouchController128GroupSetting.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance52.TextHAlignAsString = "Left";
            appearance52.TextVAlignAsString = "Middle";
            EnergyMonitoring.CellAppearance = appearance52;
            EnergyMonitoring.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            EnergyMonitoring.Header.VisiblePosition = 20;
            EnergyMonitoring.RowLayoutColumnInfo.OriginX = 0;
            EnergyMonitoring.RowLayoutColumnInfo.OriginY = 21;
            EnergyMonitoring.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            EnergyMonitoring.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            EnergyMonitoring.RowLayoutColumnInfo.SpanX = 2;
            EnergyMonitoring.RowLayoutColumnInfo.SpanY = 2;
            EnergyMonitoring.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance54.TextHAlignAsString = "Left";
            appearance54.TextVAlignAsString = "Middle";
            PulseConstants.CellAppearance = appearance54;
            PulseConstants.Header.VisiblePosition = 21;
            PulseConstants.Hidden = true;
            PulseConstants.RowLayoutColumnInfo.OriginX = 0;
            PulseConstants.RowLayoutColumnInfo.OriginY = 27;
            PulseConstants.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            PulseConstants.RowLayoutColumnInfo.SpanX = 2;
            PulseConstants.RowLayoutColumnInfo.SpanY = 2;
            appearance56.TextHAlignAsString = "Left";
            appearance56.TextVAlignAsString = "Middle";
            DivideType.CellAppearance = appearance56;
            DivideType.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DivideType.Header.VisiblePosition = 22;
            DivideType.RowLayoutColumnInfo.OriginX = 0;
            DivideType.RowLayoutColumnInfo.OriginY = 23;
            DivideType.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            DivideType.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            DivideType.RowLayoutColumnInfo.SpanX = 2;
            DivideType.RowLayoutColumnInfo.SpanY = 2;
            DivideType.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance58.TextHAlignAsString = "Left";
            appearance58.TextVAlignAsString = "Middle";
            ReportByBill.CellAppearance = appearance58;
            ReportByBill.Header.VisiblePosition = 23;
            ReportByBill.Hidden = true;
            ReportByBill.RowLayoutColumnInfo.OriginX = 0;
            ReportByBill.RowLayoutColumnInfo.OriginY = 37;
            ReportByBill.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ReportByBill.RowLayoutColumnInfo.SpanX = 2;
            ReportByBill.RowLayoutColumnInfo.SpanY = 2;
            appearance60.TextHAlignAsString = "Left";
            appearance60.TextVAlignAsString = "Middle";
            FilterSignView.CellAppearance = appearance60;
            FilterSignView.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            FilterSignView.Header.VisiblePosition = 24;
            FilterSignView.RowLayoutColumnInfo.OriginX = 0;
            FilterSignView.RowLayoutColumnInfo.OriginY = 27;
            FilterSignView.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            FilterSignView.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            FilterSignView.RowLayoutColumnInfo.SpanX = 2;
            FilterSignView.RowLayoutColumnInfo.SpanY = 2;
            FilterSignView.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance62.TextHAlignAsString = "Left";
            appearance62.TextVAlignAsString = "Middle";
            WholeBuildingDisplayMode.CellAppearance = appearance62;
            WholeBuildingDisplayMode.Header.VisiblePosition = 25;
            WholeBuildingDisplayMode.Hidden = true;
            WholeBuildingDisplayMode.RowLayoutColumnInfo.OriginX = 0;
            WholeBuildingDisplayMode.RowLayoutColumnInfo.OriginY = 39;
            WholeBuildingDisplayMode.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            WholeBuildingDisplayMode.RowLayoutColumnInfo.SpanX = 2;
            WholeBuildingDisplayMode.RowLayoutColumnInfo.SpanY = 2;
            appearance64.TextHAlignAsString = "Left";
            appearance64.TextVAlignAsString = "Middle";
            NumberOfBlockDisplayButtons.CellAppearance = appearance64;
            NumberOfBlockDisplayButtons.Header.VisiblePosition = 26;
            NumberOfBlockDisplayButtons.Hidden = true;
            NumberOfBlockDisplayButtons.RowLayoutColumnInfo.OriginX = 0;
            NumberOfBlockDisplayButtons.RowLayoutColumnInfo.OriginY = 41;
            NumberOfBlockDisplayButtons.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            NumberOfBlockDisplayButtons.RowLayoutColumnInfo.SpanX = 2;
            NumberOfBlockDisplayButtons.RowLayoutColumnInfo.SpanY = 2;
            appearance66.TextHAlignAsString = "Left";
            appearance66.TextVAlignAsString = "Middle";
            NumberOfTenantDisplayButtons.CellAppearance = appearance66;
            NumberOfTenantDisplayButtons.Header.VisiblePosition = 27;
            NumberOfTenantDisplayButtons.Hidden = true;
            NumberOfTenantDisplayButtons.RowLayoutColumnInfo.OriginX = 0;
            NumberOfTenantDisplayButtons.RowLayoutColumnInfo.OriginY = 43;
            NumberOfTenantDisplayButtons.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            NumberOfTenantDisplayButtons.RowLayoutColumnInfo.SpanX = 2;
            NumberOfTenantDisplayButtons.RowLayoutColumnInfo.SpanY = 2;
            appearance68.TextHAlignAsString = "Left";
            appearance68.TextVAlignAsString = "Middle";
            NumberOfAreaDisplayButtons.CellAppearance = appearance68;
            NumberOfAreaDisplayButtons.Header.VisiblePosition = 28;
            NumberOfAreaDisplayButtons.Hidden = true;
            NumberOfAreaDisplayButtons.RowLayoutColumnInfo.OriginX = 0;
            NumberOfAreaDisplayButtons.RowLayoutColumnInfo.OriginY = 45;
            NumberOfAreaDisplayButtons.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            NumberOfAreaDisplayButtons.RowLayoutColumnInfo.SpanX = 2;
            NumberOfAreaDisplayButtons.RowLayoutColumnInfo.SpanY = 2;
            appearance70.TextHAlignAsString = "Left";
            appearance70.TextVAlignAsString = "Middle";
            NumberOfRCGroupIndoorDisplayButtons.CellAppearance = appearance70;
            NumberOfRCGroupIndoorDisplayButtons.Header.VisiblePosition = 29;
            NumberOfRCGroupIndoorDisplayButtons.Hidden = true;
            NumberOfRCGroupIndoorDisplayButtons.RowLayoutColumnInfo.OriginX = 0;
            NumberOfRCGroupIndoorDisplayButtons.RowLayoutColumnInfo.OriginY = 47;
            NumberOfRCGroupIndoorDisplayButtons.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            NumberOfRCGroupIndoorDisplayButtons.RowLayoutColumnInfo.SpanX = 2;
            NumberOfRCGroupIndoorDisplayButtons.RowLayoutColumnInfo.SpanY = 2;
            appearance72.TextHAlignAsString = "Left";
            appearance72.TextVAlignAsString = "Middle";
            BackLightSaveCount.CellAppearance = appearance72;
            BackLightSaveCount.Header.VisiblePosition = 30;
            BackLightSaveCount.MaxValue = 99;
            BackLightSaveCount.MinValue = 0;
            BackLightSaveCount.PromptChar = ' ';
            BackLightSaveCount.RowLayoutColumnInfo.OriginX = 0;
            BackLightSaveCount.RowLayoutColumnInfo.OriginY = 29;
            BackLightSaveCount.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            BackLightSaveCount.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            BackLightSaveCount.RowLayoutColumnInfo.SpanX = 2;
            BackLightSaveCount.RowLayoutColumnInfo.SpanY = 2;
            BackLightSaveCount.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance74.TextHAlignAsString = "Left";
            appearance74.TextVAlignAsString = "Middle";
            DisplayLanguage.CellAppearance = appearance74;
            DisplayLanguage.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DisplayLanguage.Header.VisiblePosition = 31;
            DisplayLanguage.RowLayoutColumnInfo.OriginX = 0;
            DisplayLanguage.RowLayoutColumnInfo.OriginY = 31;
            DisplayLanguage.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            DisplayLanguage.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            DisplayLanguage.RowLayoutColumnInfo.SpanX = 2;
            DisplayLanguage.RowLayoutColumnInfo.SpanY = 2;
            DisplayLanguage.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance76.TextHAlignAsString = "Left";
            appearance76.TextVAlignAsString = "Middle";
            CodeFileLanguage.CellAppearance = appearance76;
            CodeFileLanguage.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            CodeFileLanguage.Header.VisiblePosition = 32;
            CodeFileLanguage.RowLayoutColumnInfo.OriginX = 0;
            CodeFileLanguage.RowLayoutColumnInfo.OriginY = 33;
            CodeFileLanguage.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            CodeFileLanguage.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            CodeFileLanguage.RowLayoutColumnInfo.SpanX = 2;
            CodeFileLanguage.RowLayoutColumnInfo.SpanY = 2;
            CodeFileLanguage.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance78.TextHAlignAsString = "Left";
            appearance78.TextVAlignAsString = "Middle";
            TemperatureInterval.CellAppearance = appearance78;
            TemperatureInterval.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            TemperatureInterval.Header.VisiblePosition = 33;
            TemperatureInterval.RowLayoutColumnInfo.OriginX = 0;
            TemperatureInterval.RowLayoutColumnInfo.OriginY = 37;
            TemperatureInterval.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TemperatureInterval.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TemperatureInterval.RowLayoutColumnInfo.SpanX = 2;
            TemperatureInterval.RowLayoutColumnInfo.SpanY = 2;
            TemperatureInterval.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance80.TextHAlignAsString = "Left";
            appearance80.TextVAlignAsString = "Middle";
            TemperatureUnit.CellAppearance = appearance80;
            TemperatureUnit.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            TemperatureUnit.Header.VisiblePosition = 34;
            TemperatureUnit.RowLayoutColumnInfo.OriginX = 0;
            TemperatureUnit.RowLayoutColumnInfo.OriginY = 39;
            TemperatureUnit.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TemperatureUnit.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TemperatureUnit.RowLayoutColumnInfo.SpanX = 2;
            TemperatureUnit.RowLayoutColumnInfo.SpanY = 2;
            TemperatureUnit.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance82.TextHAlignAsString = "Left";
            appearance82.TextVAlignAsString = "Middle";
            TemperatureGraphDisplayMinimum.CellAppearance = appearance82;
            TemperatureGraphDisplayMinimum.Header.VisiblePosition = 35;
            TemperatureGraphDisplayMinimum.MaxValue = 200;
            TemperatureGraphDisplayMinimum.MinValue = -100;
            TemperatureGraphDisplayMinimum.PromptChar = ' ';
            TemperatureGraphDisplayMinimum.RowLayoutColumnInfo.OriginX = 0;
            TemperatureGraphDisplayMinimum.RowLayoutColumnInfo.OriginY = 41;
            TemperatureGraphDisplayMinimum.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TemperatureGraphDisplayMinimum.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TemperatureGraphDisplayMinimum.RowLayoutColumnInfo.SpanX = 2;
            TemperatureGraphDisplayMinimum.RowLayoutColumnInfo.SpanY = 2;
            TemperatureGraphDisplayMinimum.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Integer;
            appearance84.TextHAlignAsString = "Left";
            appearance84.TextVAlignAsString = "Middle";
            TemperatureGraphDisplayMaximum.CellAppearance = appearance84;
            TemperatureGraphDisplayMaximum.Header.VisiblePosition = 36;
            TemperatureGraphDisplayMaximum.MaxValue = 200;
            TemperatureGraphDisplayMaximum.MinValue = -100;
            TemperatureGraphDisplayMaximum.PromptChar = ' ';
            TemperatureGraphDisplayMaximum.RowLayoutColumnInfo.OriginX = 0;
            TemperatureGraphDisplayMaximum.RowLayoutColumnInfo.OriginY = 43;
            TemperatureGraphDisplayMaximum.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TemperatureGraphDisplayMaximum.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TemperatureGraphDisplayMaximum.RowLayoutColumnInfo.SpanX = 2;
            TemperatureGraphDisplayMaximum.RowLayoutColumnInfo.SpanY = 2;
            TemperatureGraphDisplayMaximum.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Integer;
            appearance86.TextHAlignAsString = "Left";
            appearance86.TextVAlignAsString = "Middle";
            SignalLogic.CellAppearance = appearance86;
            SignalLogic.Header.VisiblePosition = 37;
            SignalLogic.Hidden = true;
            SignalLogic.RowLayoutColumnInfo.OriginX = 0;
            SignalLogic.RowLayoutColumnInfo.OriginY = 69;
            SignalLogic.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            SignalLogic.RowLayoutColumnInfo.SpanX = 2;
            SignalLogic.RowLayoutColumnInfo.SpanY = 2;
            appearance88.TextHAlignAsString = "Left";
            appearance88.TextVAlignAsString = "Middle";
            ProcessFireAlarm.CellAppearance = appearance88;
            ProcessFireAlarm.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ProcessFireAlarm.Header.VisiblePosition = 38;
            ProcessFireAlarm.RowLayoutColumnInfo.OriginX = 0;
            ProcessFireAlarm.RowLayoutColumnInfo.OriginY = 49;
            ProcessFireAlarm.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ProcessFireAlarm.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ProcessFireAlarm.RowLayoutColumnInfo.SpanX = 2;
            ProcessFireAlarm.RowLayoutColumnInfo.SpanY = 2;
            ProcessFireAlarm.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance90.TextHAlignAsString = "Left";
            appearance90.TextVAlignAsString = "Middle";
            ProcessPowerOutage.CellAppearance = appearance90;
            ProcessPowerOutage.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ProcessPowerOutage.Header.VisiblePosition = 39;
            ProcessPowerOutage.RowLayoutColumnInfo.OriginX = 0;
            ProcessPowerOutage.RowLayoutColumnInfo.OriginY = 51;
            ProcessPowerOutage.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ProcessPowerOutage.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ProcessPowerOutage.RowLayoutColumnInfo.SpanX = 2;
            ProcessPowerOutage.RowLayoutColumnInfo.SpanY = 2;
            ProcessPowerOutage.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance92.TextHAlignAsString = "Left";
            appearance92.TextVAlignAsString = "Middle";
            ProcessPrivatePowerGeneration.CellAppearance = appearance92;
            ProcessPrivatePowerGeneration.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ProcessPrivatePowerGeneration.Header.VisiblePosition = 40;
            ProcessPrivatePowerGeneration.RowLayoutColumnInfo.OriginX = 0;
            ProcessPrivatePowerGeneration.RowLayoutColumnInfo.OriginY = 53;
            ProcessPrivatePowerGeneration.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ProcessPrivatePowerGeneration.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ProcessPrivatePowerGeneration.RowLayoutColumnInfo.SpanX = 2;
            ProcessPrivatePowerGeneration.RowLayoutColumnInfo.SpanY = 2;
            ProcessPrivatePowerGeneration.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance94.TextHAlignAsString = "Left";
            appearance94.TextVAlignAsString = "Middle";
            ProcessSecurity.CellAppearance = appearance94;
            ProcessSecurity.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ProcessSecurity.Header.VisiblePosition = 41;
            ProcessSecurity.RowLayoutColumnInfo.OriginX = 0;
            ProcessSecurity.RowLayoutColumnInfo.OriginY = 55;
            ProcessSecurity.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ProcessSecurity.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ProcessSecurity.RowLayoutColumnInfo.SpanX = 2;
            ProcessSecurity.RowLayoutColumnInfo.SpanY = 2;
            ProcessSecurity.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance96.TextHAlignAsString = "Left";
            appearance96.TextVAlignAsString = "Middle";
            ProcessGeneral.CellAppearance = appearance96;
            ProcessGeneral.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ProcessGeneral.Header.VisiblePosition = 42;
            ProcessGeneral.RowLayoutColumnInfo.OriginX = 0;
            ProcessGeneral.RowLayoutColumnInfo.OriginY = 57;
            ProcessGeneral.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ProcessGeneral.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ProcessGeneral.RowLayoutColumnInfo.SpanX = 2;
            ProcessGeneral.RowLayoutColumnInfo.SpanY = 2;
            ProcessGeneral.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance98.TextHAlignAsString = "Left";
            appearance98.TextVAlignAsString = "Middle";
            ProcessDemand.CellAppearance = appearance98;
            ProcessDemand.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ProcessDemand.Header.VisiblePosition = 43;
            ProcessDemand.RowLayoutColumnInfo.OriginX = 0;
            ProcessDemand.RowLayoutColumnInfo.OriginY = 59;
            ProcessDemand.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ProcessDemand.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ProcessDemand.RowLayoutColumnInfo.SpanX = 2;
            ProcessDemand.RowLayoutColumnInfo.SpanY = 2;
            ProcessDemand.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance100.TextHAlignAsString = "Left";
            appearance100.TextVAlignAsString = "Middle";
            ReturnMethodFireAlarm.CellAppearance = appearance100;
            ReturnMethodFireAlarm.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ReturnMethodFireAlarm.Header.VisiblePosition = 44;
            ReturnMethodFireAlarm.RowLayoutColumnInfo.OriginX = 0;
            ReturnMethodFireAlarm.RowLayoutColumnInfo.OriginY = 61;
            ReturnMethodFireAlarm.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ReturnMethodFireAlarm.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ReturnMethodFireAlarm.RowLayoutColumnInfo.SpanX = 2;
            ReturnMethodFireAlarm.RowLayoutColumnInfo.SpanY = 2;
            ReturnMethodFireAlarm.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance102.TextHAlignAsString = "Left";
            appearance102.TextVAlignAsString = "Middle";
            ReturnMethodPowerOutage.CellAppearance = appearance102;
            ReturnMethodPowerOutage.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ReturnMethodPowerOutage.Header.VisiblePosition = 45;
            ReturnMethodPowerOutage.RowLayoutColumnInfo.OriginX = 0;
            ReturnMethodPowerOutage.RowLayoutColumnInfo.OriginY = 63;
            ReturnMethodPowerOutage.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ReturnMethodPowerOutage.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ReturnMethodPowerOutage.RowLayoutColumnInfo.SpanX = 2;
            ReturnMethodPowerOutage.RowLayoutColumnInfo.SpanY = 2;
            ReturnMethodPowerOutage.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance104.TextHAlignAsString = "Left";
            appearance104.TextVAlignAsString = "Middle";
            PriorityArrayDetect.CellAppearance = appearance104;
            PriorityArrayDetect.Header.VisiblePosition = 46;
            PriorityArrayDetect.Hidden = true;
            PriorityArrayDetect.RowLayoutColumnInfo.OriginX = 0;
            PriorityArrayDetect.RowLayoutColumnInfo.OriginY = 87;
            PriorityArrayDetect.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            PriorityArrayDetect.RowLayoutColumnInfo.SpanX = 2;
            PriorityArrayDetect.RowLayoutColumnInfo.SpanY = 2;
            appearance106.TextHAlignAsString = "Left";
            appearance106.TextVAlignAsString = "Middle";
            EventPriority.CellAppearance = appearance106;
            EventPriority.Header.VisiblePosition = 47;
            EventPriority.MaxValue = 255;
            EventPriority.MinValue = 0;
            EventPriority.PromptChar = ' ';
            EventPriority.RowLayoutColumnInfo.OriginX = 0;
            EventPriority.RowLayoutColumnInfo.OriginY = 65;
            EventPriority.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            EventPriority.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            EventPriority.RowLayoutColumnInfo.SpanX = 2;
            EventPriority.RowLayoutColumnInfo.SpanY = 2;
            EventPriority.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance108.TextHAlignAsString = "Left";
            appearance108.TextVAlignAsString = "Middle";
            TogetherSmartManager.CellAppearance = appearance108;
            TogetherSmartManager.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            TogetherSmartManager.Header.VisiblePosition = 48;
            TogetherSmartManager.RowLayoutColumnInfo.OriginX = 0;
            TogetherSmartManager.RowLayoutColumnInfo.OriginY = 67;
            TogetherSmartManager.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TogetherSmartManager.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TogetherSmartManager.RowLayoutColumnInfo.SpanX = 2;
            TogetherSmartManager.RowLayoutColumnInfo.SpanY = 2;
            TogetherSmartManager.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance110.TextHAlignAsString = "Left";
            appearance110.TextVAlignAsString = "Middle";
            TogetherTouchController.CellAppearance = appearance110;
            TogetherTouchController.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            TogetherTouchController.Header.VisiblePosition = 49;
            TogetherTouchController.RowLayoutColumnInfo.OriginX = 0;
            TogetherTouchController.RowLayoutColumnInfo.OriginY = 69;
            TogetherTouchController.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TogetherTouchController.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TogetherTouchController.RowLayoutColumnInfo.SpanX = 2;
            TogetherTouchController.RowLayoutColumnInfo.SpanY = 2;
            TogetherTouchController.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance112.TextHAlignAsString = "Left";
            appearance112.TextVAlignAsString = "Middle";
            TogetherRemoteMonitoring.CellAppearance = appearance112;
            TogetherRemoteMonitoring.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            TogetherRemoteMonitoring.Header.VisiblePosition = 50;
            TogetherRemoteMonitoring.RowLayoutColumnInfo.OriginX = 0;
            TogetherRemoteMonitoring.RowLayoutColumnInfo.OriginY = 71;
            TogetherRemoteMonitoring.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TogetherRemoteMonitoring.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TogetherRemoteMonitoring.RowLayoutColumnInfo.SpanX = 2;
            TogetherRemoteMonitoring.RowLayoutColumnInfo.SpanY = 2;
            TogetherRemoteMonitoring.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance114.TextHAlignAsString = "Left";
            appearance114.TextVAlignAsString = "Middle";
            TogetherRemoteMonitoringType.CellAppearance = appearance114;
            TogetherRemoteMonitoringType.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            TogetherRemoteMonitoringType.Header.VisiblePosition = 51;
            TogetherRemoteMonitoringType.RowLayoutColumnInfo.OriginX = 0;
            TogetherRemoteMonitoringType.RowLayoutColumnInfo.OriginY = 73;
            TogetherRemoteMonitoringType.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            TogetherRemoteMonitoringType.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            TogetherRemoteMonitoringType.RowLayoutColumnInfo.SpanX = 2;
            TogetherRemoteMonitoringType.RowLayoutColumnInfo.SpanY = 2;
            TogetherRemoteMonitoringType.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance116.TextHAlignAsString = "Left";
            appearance116.TextVAlignAsString = "Middle";
            AllowedSchedule.CellAppearance = appearance116;
            AllowedSchedule.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedSchedule.Header.VisiblePosition = 52;
            AllowedSchedule.RowLayoutColumnInfo.OriginX = 0;
            AllowedSchedule.RowLayoutColumnInfo.OriginY = 75;
            AllowedSchedule.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedSchedule.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedSchedule.RowLayoutColumnInfo.SpanX = 2;
            AllowedSchedule.RowLayoutColumnInfo.SpanY = 2;
            AllowedSchedule.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance118.TextHAlignAsString = "Left";
            appearance118.TextVAlignAsString = "Middle";
            AllowedCalendar.CellAppearance = appearance118;
            AllowedCalendar.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedCalendar.Header.VisiblePosition = 53;
            AllowedCalendar.RowLayoutColumnInfo.OriginX = 0;
            AllowedCalendar.RowLayoutColumnInfo.OriginY = 77;
            AllowedCalendar.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedCalendar.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedCalendar.RowLayoutColumnInfo.SpanX = 2;
            AllowedCalendar.RowLayoutColumnInfo.SpanY = 2;
            AllowedCalendar.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance120.TextHAlignAsString = "Left";
            appearance120.TextVAlignAsString = "Middle";
            AllowedTrendLogReadRange.CellAppearance = appearance120;
            AllowedTrendLogReadRange.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedTrendLogReadRange.Header.VisiblePosition = 54;
            AllowedTrendLogReadRange.RowLayoutColumnInfo.OriginX = 0;
            AllowedTrendLogReadRange.RowLayoutColumnInfo.OriginY = 79;
            AllowedTrendLogReadRange.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedTrendLogReadRange.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedTrendLogReadRange.RowLayoutColumnInfo.SpanX = 2;
            AllowedTrendLogReadRange.RowLayoutColumnInfo.SpanY = 2;
            AllowedTrendLogReadRange.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance122.TextHAlignAsString = "Left";
            appearance122.TextVAlignAsString = "Middle";
            AllowedAccumulator.CellAppearance = appearance122;
            AllowedAccumulator.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedAccumulator.Header.VisiblePosition = 55;
            AllowedAccumulator.RowLayoutColumnInfo.OriginX = 0;
            AllowedAccumulator.RowLayoutColumnInfo.OriginY = 81;
            AllowedAccumulator.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedAccumulator.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedAccumulator.RowLayoutColumnInfo.SpanX = 2;
            AllowedAccumulator.RowLayoutColumnInfo.SpanY = 2;
            AllowedAccumulator.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance124.TextHAlignAsString = "Left";
            appearance124.TextVAlignAsString = "Middle";
            AllowedSubscribeCOV.CellAppearance = appearance124;
            AllowedSubscribeCOV.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedSubscribeCOV.Header.VisiblePosition = 56;
            AllowedSubscribeCOV.RowLayoutColumnInfo.OriginX = 0;
            AllowedSubscribeCOV.RowLayoutColumnInfo.OriginY = 83;
            AllowedSubscribeCOV.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedSubscribeCOV.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedSubscribeCOV.RowLayoutColumnInfo.SpanX = 2;
            AllowedSubscribeCOV.RowLayoutColumnInfo.SpanY = 2;
            AllowedSubscribeCOV.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance126.TextHAlignAsString = "Left";
            appearance126.TextVAlignAsString = "Middle";
            AllowedCommandFailuerNotice.CellAppearance = appearance126;
            AllowedCommandFailuerNotice.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedCommandFailuerNotice.Header.VisiblePosition = 57;
            AllowedCommandFailuerNotice.RowLayoutColumnInfo.OriginX = 0;
            AllowedCommandFailuerNotice.RowLayoutColumnInfo.OriginY = 85;
            AllowedCommandFailuerNotice.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedCommandFailuerNotice.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedCommandFailuerNotice.RowLayoutColumnInfo.SpanX = 2;
            AllowedCommandFailuerNotice.RowLayoutColumnInfo.SpanY = 2;
            AllowedCommandFailuerNotice.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance128.TextHAlignAsString = "Left";
            appearance128.TextVAlignAsString = "Middle";
            DefaultPresentValue.CellAppearance = appearance128;
            DefaultPresentValue.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DefaultPresentValue.Header.VisiblePosition = 58;
            DefaultPresentValue.RowLayoutColumnInfo.OriginX = 0;
            DefaultPresentValue.RowLayoutColumnInfo.OriginY = 87;
            DefaultPresentValue.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            DefaultPresentValue.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            DefaultPresentValue.RowLayoutColumnInfo.SpanX = 2;
            DefaultPresentValue.RowLayoutColumnInfo.SpanY = 2;
            DefaultPresentValue.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance130.TextHAlignAsString = "Left";
            appearance130.TextVAlignAsString = "Middle";
            CorrectSummerTime.CellAppearance = appearance130;
            CorrectSummerTime.Header.VisiblePosition = 59;
            CorrectSummerTime.MaxValue = 180;
            CorrectSummerTime.MinValue = 1;
            CorrectSummerTime.PromptChar = ' ';
            CorrectSummerTime.RowLayoutColumnInfo.OriginX = 0;
            CorrectSummerTime.RowLayoutColumnInfo.OriginY = 91;
            CorrectSummerTime.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            CorrectSummerTime.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            CorrectSummerTime.RowLayoutColumnInfo.SpanX = 2;
            CorrectSummerTime.RowLayoutColumnInfo.SpanY = 2;
            CorrectSummerTime.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance132.TextHAlignAsString = "Left";
            appearance132.TextVAlignAsString = "Middle";
            AllowedSummerTime.CellAppearance = appearance132;
            AllowedSummerTime.Header.VisiblePosition = 60;
            AllowedSummerTime.Hidden = true;
            appearance134.TextHAlignAsString = "Left";
            appearance134.TextVAlignAsString = "Middle";
            AssignAllFlapInGroup.CellAppearance = appearance134;
            AssignAllFlapInGroup.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AssignAllFlapInGroup.Header.VisiblePosition = 61;
            AssignAllFlapInGroup.RowLayoutColumnInfo.OriginX = 0;
            AssignAllFlapInGroup.RowLayoutColumnInfo.OriginY = 93;
            AssignAllFlapInGroup.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AssignAllFlapInGroup.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AssignAllFlapInGroup.RowLayoutColumnInfo.SpanX = 2;
            AssignAllFlapInGroup.RowLayoutColumnInfo.SpanY = 2;
            AssignAllFlapInGroup.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance136.TextHAlignAsString = "Left";
            appearance136.TextVAlignAsString = "Middle";
            MemoryRefresh.CellAppearance = appearance136;
            MemoryRefresh.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            MemoryRefresh.Header.VisiblePosition = 62;
            MemoryRefresh.RowLayoutColumnInfo.OriginX = 0;
            MemoryRefresh.RowLayoutColumnInfo.OriginY = 95;
            MemoryRefresh.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            MemoryRefresh.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            MemoryRefresh.RowLayoutColumnInfo.SpanX = 2;
            MemoryRefresh.RowLayoutColumnInfo.SpanY = 2;
            MemoryRefresh.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance138.TextHAlignAsString = "Left";
            appearance138.TextVAlignAsString = "Middle";
            WebRebootTime.CellAppearance = appearance138;
            WebRebootTime.Header.VisiblePosition = 63;
            WebRebootTime.MaskInput = "hh:mm";
            WebRebootTime.RowLayoutColumnInfo.OriginX = 0;
            WebRebootTime.RowLayoutColumnInfo.OriginY = 99;
            WebRebootTime.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            WebRebootTime.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            WebRebootTime.RowLayoutColumnInfo.SpanX = 2;
            WebRebootTime.RowLayoutColumnInfo.SpanY = 2;
            WebRebootTime.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Time;
            appearance140.TextHAlignAsString = "Left";
            appearance140.TextVAlignAsString = "Middle";
            SwitchStartMode.CellAppearance = appearance140;
            SwitchStartMode.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            SwitchStartMode.Header.VisiblePosition = 64;
            SwitchStartMode.RowLayoutColumnInfo.OriginX = 0;
            SwitchStartMode.RowLayoutColumnInfo.OriginY = 109;
            SwitchStartMode.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            SwitchStartMode.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            SwitchStartMode.RowLayoutColumnInfo.SpanX = 2;
            SwitchStartMode.RowLayoutColumnInfo.SpanY = 2;
            SwitchStartMode.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance142.TextHAlignAsString = "Left";
            appearance142.TextVAlignAsString = "Middle";
            SwitchCentralAddress.CellAppearance = appearance142;
            SwitchCentralAddress.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            SwitchCentralAddress.Header.VisiblePosition = 65;
            SwitchCentralAddress.RowLayoutColumnInfo.OriginX = 0;
            SwitchCentralAddress.RowLayoutColumnInfo.OriginY = 111;
            SwitchCentralAddress.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            SwitchCentralAddress.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            SwitchCentralAddress.RowLayoutColumnInfo.SpanX = 2;
            SwitchCentralAddress.RowLayoutColumnInfo.SpanY = 2;
            SwitchCentralAddress.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance144.TextHAlignAsString = "Left";
            appearance144.TextVAlignAsString = "Middle";
            SwitchCommandIndoorConnection.CellAppearance = appearance144;
            SwitchCommandIndoorConnection.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            SwitchCommandIndoorConnection.Header.VisiblePosition = 66;
            SwitchCommandIndoorConnection.RowLayoutColumnInfo.OriginX = 0;
            SwitchCommandIndoorConnection.RowLayoutColumnInfo.OriginY = 113;
            SwitchCommandIndoorConnection.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            SwitchCommandIndoorConnection.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            SwitchCommandIndoorConnection.RowLayoutColumnInfo.SpanX = 2;
            SwitchCommandIndoorConnection.RowLayoutColumnInfo.SpanY = 2;
            SwitchCommandIndoorConnection.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance146.TextHAlignAsString = "Left";
            appearance146.TextVAlignAsString = "Middle";
            AllowedOutputAlertHistory.CellAppearance = appearance146;
            AllowedOutputAlertHistory.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedOutputAlertHistory.Header.VisiblePosition = 67;
            AllowedOutputAlertHistory.RowLayoutColumnInfo.OriginX = 0;
            AllowedOutputAlertHistory.RowLayoutColumnInfo.OriginY = 115;
            AllowedOutputAlertHistory.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedOutputAlertHistory.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedOutputAlertHistory.RowLayoutColumnInfo.SpanX = 2;
            AllowedOutputAlertHistory.RowLayoutColumnInfo.SpanY = 2;
            AllowedOutputAlertHistory.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance148.TextHAlignAsString = "Left";
            appearance148.TextVAlignAsString = "Middle";
            EnabledWindVelocity5Speed.CellAppearance = appearance148;
            EnabledWindVelocity5Speed.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            EnabledWindVelocity5Speed.Header.VisiblePosition = 68;
            EnabledWindVelocity5Speed.RowLayoutColumnInfo.OriginX = 0;
            EnabledWindVelocity5Speed.RowLayoutColumnInfo.OriginY = 117;
            EnabledWindVelocity5Speed.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            EnabledWindVelocity5Speed.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            EnabledWindVelocity5Speed.RowLayoutColumnInfo.SpanX = 2;
            EnabledWindVelocity5Speed.RowLayoutColumnInfo.SpanY = 2;
            EnabledWindVelocity5Speed.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance150.TextHAlignAsString = "Left";
            appearance150.TextVAlignAsString = "Middle";
            DetailSettingMode.CellAppearance = appearance150;
            DetailSettingMode.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DetailSettingMode.Header.VisiblePosition = 69;
            DetailSettingMode.RowLayoutColumnInfo.OriginX = 0;
            DetailSettingMode.RowLayoutColumnInfo.OriginY = 119;
            DetailSettingMode.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            DetailSettingMode.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            DetailSettingMode.RowLayoutColumnInfo.SpanX = 2;
            DetailSettingMode.RowLayoutColumnInfo.SpanY = 2;
            DetailSettingMode.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance152.TextHAlignAsString = "Left";
            appearance152.TextVAlignAsString = "Middle";
            ConnectionSiteRegion.CellAppearance = appearance152;
            ConnectionSiteRegion.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ConnectionSiteRegion.Header.VisiblePosition = 70;
            ConnectionSiteRegion.RowLayoutColumnInfo.OriginX = 0;
            ConnectionSiteRegion.RowLayoutColumnInfo.OriginY = 121;
            ConnectionSiteRegion.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            ConnectionSiteRegion.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            ConnectionSiteRegion.RowLayoutColumnInfo.SpanX = 2;
            ConnectionSiteRegion.RowLayoutColumnInfo.SpanY = 2;
            ConnectionSiteRegion.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance154.TextHAlignAsString = "Left";
            appearance154.TextVAlignAsString = "Middle";
            UsageCloud.CellAppearance = appearance154;
            UsageCloud.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            UsageCloud.Header.VisiblePosition = 71;
            UsageCloud.RowLayoutColumnInfo.OriginX = 0;
            UsageCloud.RowLayoutColumnInfo.OriginY = 123;
            UsageCloud.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            UsageCloud.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            UsageCloud.RowLayoutColumnInfo.SpanX = 2;
            UsageCloud.RowLayoutColumnInfo.SpanY = 2;
            UsageCloud.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance156.TextHAlignAsString = "Left";
            appearance156.TextVAlignAsString = "Middle";
            AllowedDualSetPointSchedule.CellAppearance = appearance156;
            AllowedDualSetPointSchedule.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedDualSetPointSchedule.Header.VisiblePosition = 72;
            AllowedDualSetPointSchedule.RowLayoutColumnInfo.OriginX = 0;
            AllowedDualSetPointSchedule.RowLayoutColumnInfo.OriginY = 125;
            AllowedDualSetPointSchedule.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedDualSetPointSchedule.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedDualSetPointSchedule.RowLayoutColumnInfo.SpanX = 2;
            AllowedDualSetPointSchedule.RowLayoutColumnInfo.SpanY = 2;
            AllowedDualSetPointSchedule.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance158.TextHAlignAsString = "Left";
            appearance158.TextVAlignAsString = "Middle";
            DecimalSeparator.CellAppearance = appearance158;
            DecimalSeparator.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DecimalSeparator.Header.VisiblePosition = 73;
            DecimalSeparator.RowLayoutColumnInfo.OriginX = 0;
            DecimalSeparator.RowLayoutColumnInfo.OriginY = 89;
            DecimalSeparator.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            DecimalSeparator.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            DecimalSeparator.RowLayoutColumnInfo.SpanX = 2;
            DecimalSeparator.RowLayoutColumnInfo.SpanY = 2;
            DecimalSeparator.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance160.TextHAlignAsString = "Left";
            appearance160.TextVAlignAsString = "Middle";
            AllowedMiddleEastESMA.CellAppearance = appearance160;
            AllowedMiddleEastESMA.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedMiddleEastESMA.Header.VisiblePosition = 74;
            AllowedMiddleEastESMA.RowLayoutColumnInfo.OriginX = 0;
            AllowedMiddleEastESMA.RowLayoutColumnInfo.OriginY = 127;
            AllowedMiddleEastESMA.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedMiddleEastESMA.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedMiddleEastESMA.RowLayoutColumnInfo.SpanX = 2;
            AllowedMiddleEastESMA.RowLayoutColumnInfo.SpanY = 2;
            AllowedMiddleEastESMA.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance162.TextHAlignAsString = "Left";
            appearance162.TextVAlignAsString = "Middle";
            PowerPeakcutCondition.CellAppearance = appearance162;
            PowerPeakcutCondition.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            PowerPeakcutCondition.Header.VisiblePosition = 75;
            PowerPeakcutCondition.RowLayoutColumnInfo.OriginX = 0;
            PowerPeakcutCondition.RowLayoutColumnInfo.OriginY = 129;
            PowerPeakcutCondition.RowLayoutColumnInfo.SpanX = 2;
            PowerPeakcutCondition.RowLayoutColumnInfo.SpanY = 2;
            PowerPeakcutCondition.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance164.TextHAlignAsString = "Left";
            appearance164.TextVAlignAsString = "Middle";
            PowerPeakcutMeasurement.CellAppearance = appearance164;
            PowerPeakcutMeasurement.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            PowerPeakcutMeasurement.Header.VisiblePosition = 77;
            PowerPeakcutMeasurement.RowLayoutColumnInfo.OriginX = 0;
            PowerPeakcutMeasurement.RowLayoutColumnInfo.OriginY = 131;
            PowerPeakcutMeasurement.RowLayoutColumnInfo.SpanX = 2;
            PowerPeakcutMeasurement.RowLayoutColumnInfo.SpanY = 2;
            PowerPeakcutMeasurement.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance166.TextHAlignAsString = "Left";
            appearance166.TextVAlignAsString = "Middle";
            CentralID.CellAppearance = appearance166;
            CentralID.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            CentralID.Header.VisiblePosition = 78;
            CentralID.RowLayoutColumnInfo.OriginX = 0;
            CentralID.RowLayoutColumnInfo.OriginY = 133;
            CentralID.RowLayoutColumnInfo.SpanX = 2;
            CentralID.RowLayoutColumnInfo.SpanY = 2;
            CentralID.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance168.TextHAlignAsString = "Left";
            appearance168.TextVAlignAsString = "Middle";
            LocalID.CellAppearance = appearance168;
            LocalID.Header.VisiblePosition = 76;
            LocalID.MaskClipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            LocalID.MaskDataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
            LocalID.MaskDisplayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeBoth;
            LocalID.RowLayoutColumnInfo.OriginX = 0;
            LocalID.RowLayoutColumnInfo.OriginY = 141;
            LocalID.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            LocalID.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            LocalID.RowLayoutColumnInfo.SpanX = 2;
            LocalID.RowLayoutColumnInfo.SpanY = 2;
            LocalID.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance170.TextHAlignAsString = "Left";
            appearance170.TextVAlignAsString = "Middle";
            Contacts.CellAppearance = appearance170;
            Contacts.Header.VisiblePosition = 79;
            Contacts.Hidden = true;
            appearance172.TextHAlignAsString = "Left";
            appearance172.TextVAlignAsString = "Middle";
            ServiceCompanyID.CellAppearance = appearance172;
            ServiceCompanyID.Header.VisiblePosition = 80;
            ServiceCompanyID.Hidden = true;
            appearance174.TextHAlignAsString = "Left";
            appearance174.TextVAlignAsString = "Middle";
            CenterServerIpAddress.CellAppearance = appearance174;
            CenterServerIpAddress.Header.VisiblePosition = 81;
            CenterServerIpAddress.Hidden = true;
            appearance176.TextHAlignAsString = "Left";
            appearance176.TextVAlignAsString = "Middle";
            WattsConversion.CellAppearance = appearance176;
            WattsConversion.Header.VisiblePosition = 82;
            WattsConversion.Hidden = true;
            appearance178.TextHAlignAsString = "Left";
            appearance178.TextVAlignAsString = "Middle";
            Building.CellAppearance = appearance178;
            Building.Header.VisiblePosition = 83;
            Building.Hidden = true;
            appearance180.TextHAlignAsString = "Left";
            appearance180.TextVAlignAsString = "Middle";
            PropertyNo.CellAppearance = appearance180;
            PropertyNo.Header.VisiblePosition = 84;
            PropertyNo.Hidden = true;
            appearance182.TextHAlignAsString = "Left";
            appearance182.TextVAlignAsString = "Middle";
            PropertyName.CellAppearance = appearance182;
            PropertyName.Header.VisiblePosition = 85;
            PropertyName.Hidden = true;
            appearance184.TextHAlignAsString = "Left";
            appearance184.TextVAlignAsString = "Middle";
            CustomerName.CellAppearance = appearance184;
            CustomerName.Header.VisiblePosition = 86;
            CustomerName.Hidden = true;
            appearance186.TextHAlignAsString = "Left";
            appearance186.TextVAlignAsString = "Middle";
            ContactName.CellAppearance = appearance186;
            ContactName.Header.VisiblePosition = 87;
            ContactName.Hidden = true;
            appearance188.TextHAlignAsString = "Left";
            appearance188.TextVAlignAsString = "Middle";
            Address.CellAppearance = appearance188;
            Address.Header.VisiblePosition = 88;
            Address.Hidden = true;
            appearance190.TextHAlignAsString = "Left";
            appearance190.TextVAlignAsString = "Middle";
            InstallerName.CellAppearance = appearance190;
            InstallerName.Header.VisiblePosition = 89;
            InstallerName.Hidden = true;
            appearance192.TextHAlignAsString = "Left";
            appearance192.TextVAlignAsString = "Middle";
            InstallDate.CellAppearance = appearance192;
            InstallDate.Header.VisiblePosition = 90;
            InstallDate.Hidden = true;
            appearance194.TextHAlignAsString = "Left";
            appearance194.TextVAlignAsString = "Middle";
            CommissioningDate.CellAppearance = appearance194;
            CommissioningDate.Header.VisiblePosition = 91;
            CommissioningDate.Hidden = true;
            appearance196.TextHAlignAsString = "Left";
            appearance196.TextVAlignAsString = "Middle";
            PersonInCharge.CellAppearance = appearance196;
            PersonInCharge.Header.VisiblePosition = 92;
            PersonInCharge.Hidden = true;
            appearance198.TextHAlignAsString = "Left";
            appearance198.TextVAlignAsString = "Middle";
            Comments.CellAppearance = appearance198;
            Comments.Header.VisiblePosition = 93;
            Comments.Hidden = true;
            appearance200.TextHAlignAsString = "Left";
            appearance200.TextVAlignAsString = "Middle";
            Version.CellAppearance = appearance200;
            Version.Header.VisiblePosition = 94;
            Version.Hidden = true;
            appearance202.TextHAlignAsString = "Left";
            appearance202.TextVAlignAsString = "Middle";
            SystemSelection.CellAppearance = appearance202;
            SystemSelection.Header.VisiblePosition = 95;
            SystemSelection.Hidden = true;
            appearance204.TextHAlignAsString = "Left";
            appearance204.TextVAlignAsString = "Middle";
            CoolingTemperature.CellAppearance = appearance204;
            CoolingTemperature.Header.VisiblePosition = 96;
            CoolingTemperature.Hidden = true;
            appearance206.TextHAlignAsString = "Left";
            appearance206.TextVAlignAsString = "Middle";
            HeatingTemperature.CellAppearance = appearance206;
            HeatingTemperature.Header.VisiblePosition = 97;
            HeatingTemperature.Hidden = true;
            appearance208.TextHAlignAsString = "Left";
            appearance208.TextVAlignAsString = "Middle";
            CommonPipeToBranch.CellAppearance = appearance208;
            CommonPipeToBranch.Header.VisiblePosition = 98;
            CommonPipeToBranch.Hidden = true;
            appearance210.TextHAlignAsString = "Left";
            appearance210.TextVAlignAsString = "Middle";
            CommonHeightBetweenIndoor.CellAppearance = appearance210;
            CommonHeightBetweenIndoor.Header.VisiblePosition = 99;
            CommonHeightBetweenIndoor.Hidden = true;
            MonthlyMeterReadings.Header.VisiblePosition = 127;
            MonthlyMeterReadings.Hidden = true;
            appearance212.TextHAlignAsString = "Left";
            appearance212.TextVAlignAsString = "Middle";
            AllowedRefrigerantLeakage.CellAppearance = appearance212;
            AllowedRefrigerantLeakage.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedRefrigerantLeakage.Header.VisiblePosition = 100;
            AllowedRefrigerantLeakage.RowLayoutColumnInfo.OriginX = 0;
            AllowedRefrigerantLeakage.RowLayoutColumnInfo.OriginY = 97;
            AllowedRefrigerantLeakage.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            AllowedRefrigerantLeakage.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            AllowedRefrigerantLeakage.RowLayoutColumnInfo.SpanX = 2;
            AllowedRefrigerantLeakage.RowLayoutColumnInfo.SpanY = 2;
            AllowedRefrigerantLeakage.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance214.TextHAlignAsString = "Left";
            appearance214.TextVAlignAsString = "Middle";
            CalcTargetMultiTenantSetting.CellAppearance = appearance214;
            CalcTargetMultiTenantSetting.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            CalcTargetMultiTenantSetting.Header.VisiblePosition = 102;
            CalcTargetMultiTenantSetting.RowLayoutColumnInfo.OriginX = 0;
            CalcTargetMultiTenantSetting.RowLayoutColumnInfo.OriginY = 25;
            CalcTargetMultiTenantSetting.RowLayoutColumnInfo.SpanX = 2;
            CalcTargetMultiTenantSetting.RowLayoutColumnInfo.SpanY = 2;
            CalcTargetMultiTenantSetting.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance216.TextHAlignAsString = "Left";
            appearance216.TextVAlignAsString = "Middle";
            BACnetProtocolVersion.CellAppearance = appearance216;
            BACnetProtocolVersion.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            BACnetProtocolVersion.Header.VisiblePosition = 103;
            BACnetProtocolVersion.RowLayoutColumnInfo.OriginX = 0;
            BACnetProtocolVersion.RowLayoutColumnInfo.OriginY = 135;
            BACnetProtocolVersion.RowLayoutColumnInfo.SpanX = 2;
            BACnetProtocolVersion.RowLayoutColumnInfo.SpanY = 2;
            BACnetProtocolVersion.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance218.TextHAlignAsString = "Left";
            appearance218.TextVAlignAsString = "Middle";
            ProhibitRequest.CellAppearance = appearance218;
            ProhibitRequest.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            ProhibitRequest.Header.VisiblePosition = 104;
            ProhibitRequest.RowLayoutColumnInfo.OriginX = 0;
            ProhibitRequest.RowLayoutColumnInfo.OriginY = 137;
            ProhibitRequest.RowLayoutColumnInfo.SpanX = 2;
            ProhibitRequest.RowLayoutColumnInfo.SpanY = 2;
            ProhibitRequest.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance220.TextHAlignAsString = "Left";
            appearance220.TextVAlignAsString = "Middle";
            WhohasService.CellAppearance = appearance220;
            WhohasService.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            WhohasService.Header.VisiblePosition = 105;
            WhohasService.RowLayoutColumnInfo.OriginX = 0;
            WhohasService.RowLayoutColumnInfo.OriginY = 139;
            WhohasService.RowLayoutColumnInfo.SpanX = 2;
            WhohasService.RowLayoutColumnInfo.SpanY = 2;
            WhohasService.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance222.TextHAlignAsString = "Left";
            appearance222.TextVAlignAsString = "Middle";
            DisplayOfSettingGridConnectedDefrost.CellAppearance = appearance222;
            DisplayOfSettingGridConnectedDefrost.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DisplayOfSettingGridConnectedDefrost.Header.VisiblePosition = 106;
            DisplayOfSettingGridConnectedDefrost.RowLayoutColumnInfo.OriginX = 0;
            DisplayOfSettingGridConnectedDefrost.RowLayoutColumnInfo.OriginY = 143;
            DisplayOfSettingGridConnectedDefrost.RowLayoutColumnInfo.SpanX = 2;
            DisplayOfSettingGridConnectedDefrost.RowLayoutColumnInfo.SpanY = 2;
            DisplayOfSettingGridConnectedDefrost.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance224.TextHAlignAsString = "Left";
            appearance224.TextVAlignAsString = "Middle";
            AllowedDualSetPointSetting.CellAppearance = appearance224;
            AllowedDualSetPointSetting.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedDualSetPointSetting.Header.VisiblePosition = 107;
            AllowedDualSetPointSetting.RowLayoutColumnInfo.OriginX = 0;
            AllowedDualSetPointSetting.RowLayoutColumnInfo.OriginY = 145;
            AllowedDualSetPointSetting.RowLayoutColumnInfo.SpanX = 2;
            AllowedDualSetPointSetting.RowLayoutColumnInfo.SpanY = 2;
            AllowedDualSetPointSetting.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance226.TextHAlignAsString = "Left";
            appearance226.TextVAlignAsString = "Middle";
            DeviceObjectNameSetting.CellAppearance = appearance226;
            DeviceObjectNameSetting.Header.VisiblePosition = 109;
            DeviceObjectNameSetting.RowLayoutColumnInfo.OriginX = 0;
            DeviceObjectNameSetting.RowLayoutColumnInfo.OriginY = 147;
            DeviceObjectNameSetting.RowLayoutColumnInfo.SpanX = 2;
            DeviceObjectNameSetting.RowLayoutColumnInfo.SpanY = 2;
            DeviceObjectNameSetting.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance228.TextHAlignAsString = "Left";
            appearance228.TextVAlignAsString = "Middle";
            AllowedReliabilityProperty.CellAppearance = appearance228;
            AllowedReliabilityProperty.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            AllowedReliabilityProperty.Header.VisiblePosition = 110;
            AllowedReliabilityProperty.RowLayoutColumnInfo.OriginX = 0;
            AllowedReliabilityProperty.RowLayoutColumnInfo.OriginY = 149;
            AllowedReliabilityProperty.RowLayoutColumnInfo.SpanX = 2;
            AllowedReliabilityProperty.RowLayoutColumnInfo.SpanY = 2;
            AllowedReliabilityProperty.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance230.TextHAlignAsString = "Left";
            appearance230.TextVAlignAsString = "Middle";
            EnergymonitorUnitgraphExtendDisplaySetting.CellAppearance = appearance230;
            EnergymonitorUnitgraphExtendDisplaySetting.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            EnergymonitorUnitgraphExtendDisplaySetting.Header.VisiblePosition = 111;
            EnergymonitorUnitgraphExtendDisplaySetting.RowLayoutColumnInfo.OriginX = 0;
            EnergymonitorUnitgraphExtendDisplaySetting.RowLayoutColumnInfo.OriginY = 45;
            EnergymonitorUnitgraphExtendDisplaySetting.RowLayoutColumnInfo.SpanX = 2;
            EnergymonitorUnitgraphExtendDisplaySetting.RowLayoutColumnInfo.SpanY = 2;
            EnergymonitorUnitgraphExtendDisplaySetting.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance232.TextHAlignAsString = "Left";
            appearance232.TextVAlignAsString = "Middle";
            EstimatedEerCopDisplayScopeSetting.CellAppearance = appearance232;
            EstimatedEerCopDisplayScopeSetting.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            EstimatedEerCopDisplayScopeSetting.Header.VisiblePosition = 112;
            EstimatedEerCopDisplayScopeSetting.RowLayoutColumnInfo.OriginX = 0;
            EstimatedEerCopDisplayScopeSetting.RowLayoutColumnInfo.OriginY = 47;
            EstimatedEerCopDisplayScopeSetting.RowLayoutColumnInfo.SpanX = 2;
            EstimatedEerCopDisplayScopeSetting.RowLayoutColumnInfo.SpanY = 2;
            EstimatedEerCopDisplayScopeSetting.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance234.TextHAlignAsString = "Left";
            appearance234.TextVAlignAsString = "Middle";
            CodeFileAndTreeLanguage.CellAppearance = appearance234;
            CodeFileAndTreeLanguage.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            CodeFileAndTreeLanguage.Header.VisiblePosition = 101;
            CodeFileAndTreeLanguage.RowLayoutColumnInfo.OriginX = 0;
            CodeFileAndTreeLanguage.RowLayoutColumnInfo.OriginY = 35;
            CodeFileAndTreeLanguage.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            CodeFileAndTreeLanguage.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            CodeFileAndTreeLanguage.RowLayoutColumnInfo.SpanX = 2;
            CodeFileAndTreeLanguage.RowLayoutColumnInfo.SpanY = 2;
            CodeFileAndTreeLanguage.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance236.TextHAlignAsString = "Left";
            appearance236.TextVAlignAsString = "Middle";
            BACnetListeningPort.CellAppearance = appearance236;
            BACnetListeningPort.Header.VisiblePosition = 108;
            BACnetListeningPort.MaxValue = PortNoMax2;
            BACnetListeningPort.MinValue = 0;
            BACnetListeningPort.PromptChar = ' ';
            BACnetListeningPort.RowLayoutColumnInfo.OriginX = 0;
            BACnetListeningPort.RowLayoutColumnInfo.OriginY = 101;
            BACnetListeningPort.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            BACnetListeningPort.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            BACnetListeningPort.RowLayoutColumnInfo.SpanX = 2;
            BACnetListeningPort.RowLayoutColumnInfo.SpanY = 2;
            BACnetListeningPort.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance238.TextHAlignAsString = "Left";
            appearance238.TextVAlignAsString = "Middle";
            BACnetBroadcastPort.CellAppearance = appearance238;
            BACnetBroadcastPort.Header.VisiblePosition = 113;
            BACnetBroadcastPort.MaxValue = PortNoMax2;
            BACnetBroadcastPort.MinValue = 0;
            BACnetBroadcastPort.PromptChar = ' ';
            BACnetBroadcastPort.RowLayoutColumnInfo.OriginX = 0;
            BACnetBroadcastPort.RowLayoutColumnInfo.OriginY = 103;
            BACnetBroadcastPort.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            BACnetBroadcastPort.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            BACnetBroadcastPort.RowLayoutColumnInfo.SpanX = 2;
            BACnetBroadcastPort.RowLayoutColumnInfo.SpanY = 2;
            BACnetBroadcastPort.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance240.TextHAlignAsString = "Left";
            appearance240.TextVAlignAsString = "Middle";
            BACnetDeviceInstanceNumber.CellAppearance = appearance240;
            BACnetDeviceInstanceNumber.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            BACnetDeviceInstanceNumber.Header.VisiblePosition = 114;
            BACnetDeviceInstanceNumber.RowLayoutColumnInfo.OriginX = 0;
            BACnetDeviceInstanceNumber.RowLayoutColumnInfo.OriginY = 105;
            BACnetDeviceInstanceNumber.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            BACnetDeviceInstanceNumber.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            BACnetDeviceInstanceNumber.RowLayoutColumnInfo.SpanX = 2;
            BACnetDeviceInstanceNumber.RowLayoutColumnInfo.SpanY = 2;
            BACnetDeviceInstanceNumber.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            appearance242.TextHAlignAsString = "Left";
            appearance242.TextVAlignAsString = "Middle";
            BACnetInstanceNumberSetting.CellAppearance = appearance242;
            BACnetInstanceNumberSetting.Header.VisiblePosition = 115;
            BACnetInstanceNumberSetting.MaxValue = 4194303;
            BACnetInstanceNumberSetting.MinValue = 0;
            BACnetInstanceNumberSetting.PromptChar = ' ';
            BACnetInstanceNumberSetting.RowLayoutColumnInfo.OriginX = 0;
            BACnetInstanceNumberSetting.RowLayoutColumnInfo.OriginY = 107;
            BACnetInstanceNumberSetting.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 0);
            BACnetInstanceNumberSetting.RowLayoutColumnInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            BACnetInstanceNumberSetting.RowLayoutColumnInfo.SpanX = 2;
            BACnetInstanceNumberSetting.RowLayoutColumnInfo.SpanY = 2;
            BACnetInstanceNumberSetting.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.IntegerNonNegativeWithSpin;
            appearance244.TextHAlignAsString = "Left";
            appearance244.TextVAlignAsString = "Middle";
            Contacts1.CellAppearance = appearance244;
            Contacts1.Header.VisiblePosition = 116;
            Contacts1.MaxLength = 100;
            Contacts1.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts1.RowLayoutColumnInfo.OriginX = 0;
            Contacts1.RowLayoutColumnInfo.OriginY = 0;
            Contacts1.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts1.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts1.RowLayoutColumnInfo.PreferredCellSize = new System.Drawing.Size(232, 20);
            Contacts1.RowLayoutColumnInfo.SpanX = 2;
            Contacts1.RowLayoutColumnInfo.SpanY = 1;
            Contacts1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance246.TextHAlignAsString = "Left";
            appearance246.TextVAlignAsString = "Middle";
            Contacts2.CellAppearance = appearance246;
            Contacts2.Header.VisiblePosition = 117;
            Contacts2.MaxLength = 100;
            Contacts2.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts2.RowLayoutColumnInfo.OriginX = 0;
            Contacts2.RowLayoutColumnInfo.OriginY = 1;
            Contacts2.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts2.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts2.RowLayoutColumnInfo.SpanX = 2;
            Contacts2.RowLayoutColumnInfo.SpanY = 2;
            Contacts2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance248.TextHAlignAsString = "Left";
            appearance248.TextVAlignAsString = "Middle";
            Contacts3.CellAppearance = appearance248;
            Contacts3.Header.VisiblePosition = 118;
            Contacts3.MaxLength = 100;
            Contacts3.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts3.RowLayoutColumnInfo.OriginX = 0;
            Contacts3.RowLayoutColumnInfo.OriginY = 3;
            Contacts3.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts3.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts3.RowLayoutColumnInfo.SpanX = 2;
            Contacts3.RowLayoutColumnInfo.SpanY = 3;
            Contacts3.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance250.TextHAlignAsString = "Left";
            appearance250.TextVAlignAsString = "Middle";
            Contacts4.CellAppearance = appearance250;
            Contacts4.Header.VisiblePosition = 119;
            Contacts4.MaxLength = 100;
            Contacts4.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts4.RowLayoutColumnInfo.OriginX = 0;
            Contacts4.RowLayoutColumnInfo.OriginY = 6;
            Contacts4.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts4.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts4.RowLayoutColumnInfo.SpanX = 2;
            Contacts4.RowLayoutColumnInfo.SpanY = 1;
            Contacts4.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance252.TextHAlignAsString = "Left";
            appearance252.TextVAlignAsString = "Middle";
            Contacts5.CellAppearance = appearance252;
            Contacts5.Header.VisiblePosition = 120;
            Contacts5.MaxLength = 100;
            Contacts5.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts5.RowLayoutColumnInfo.OriginX = 0;
            Contacts5.RowLayoutColumnInfo.OriginY = 7;
            Contacts5.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts5.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts5.RowLayoutColumnInfo.SpanX = 2;
            Contacts5.RowLayoutColumnInfo.SpanY = 2;
            Contacts5.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance254.TextHAlignAsString = "Left";
            appearance254.TextVAlignAsString = "Middle";
            Contacts6.CellAppearance = appearance254;
            Contacts6.Header.VisiblePosition = 121;
            Contacts6.MaxLength = 100;
            Contacts6.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts6.RowLayoutColumnInfo.OriginX = 0;
            Contacts6.RowLayoutColumnInfo.OriginY = 9;
            Contacts6.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts6.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts6.RowLayoutColumnInfo.SpanX = 2;
            Contacts6.RowLayoutColumnInfo.SpanY = 2;
            Contacts6.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance256.TextHAlignAsString = "Left";
            appearance256.TextVAlignAsString = "Middle";
            Contacts7.CellAppearance = appearance256;
            Contacts7.Header.VisiblePosition = 122;
            Contacts7.MaxLength = 100;
            Contacts7.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts7.RowLayoutColumnInfo.OriginX = 0;
            Contacts7.RowLayoutColumnInfo.OriginY = 11;
            Contacts7.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts7.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts7.RowLayoutColumnInfo.SpanX = 2;
            Contacts7.RowLayoutColumnInfo.SpanY = 2;
            Contacts7.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance258.TextHAlignAsString = "Left";
            appearance258.TextVAlignAsString = "Middle";
            Contacts8.CellAppearance = appearance258;
            Contacts8.Header.VisiblePosition = 123;
            Contacts8.MaxLength = 100;
            Contacts8.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts8.RowLayoutColumnInfo.OriginX = 0;
            Contacts8.RowLayoutColumnInfo.OriginY = 13;
            Contacts8.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts8.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts8.RowLayoutColumnInfo.SpanX = 2;
            Contacts8.RowLayoutColumnInfo.SpanY = 2;
            Contacts8.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance260.TextHAlignAsString = "Left";
            appearance260.TextVAlignAsString = "Middle";
            Contacts9.CellAppearance = appearance260;
            Contacts9.Header.VisiblePosition = 124;
            Contacts9.MaxLength = 100;
            Contacts9.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts9.RowLayoutColumnInfo.OriginX = 0;
            Contacts9.RowLayoutColumnInfo.OriginY = 15;
            Contacts9.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts9.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts9.RowLayoutColumnInfo.SpanX = 2;
            Contacts9.RowLayoutColumnInfo.SpanY = 2;
            Contacts9.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance262.TextHAlignAsString = "Left";
            appearance262.TextVAlignAsString = "Middle";
            Contacts10.CellAppearance = appearance262;
            Contacts10.Header.VisiblePosition = 125;
            Contacts10.MaxLength = 100;
            Contacts10.RowLayoutColumnInfo.LabelPosition = Infragistics.Win.UltraWinGrid.LabelPosition.None;
            Contacts10.RowLayoutColumnInfo.OriginX = 0;
            Contacts10.RowLayoutColumnInfo.OriginY = 17;
            Contacts10.RowLayoutColumnInfo.ParentGroupIndex = 2;
            Contacts10.RowLayoutColumnInfo.ParentGroupKey = Key_GroupContacts;
            Contacts10.RowLayoutColumnInfo.SpanX = 2;
            Contacts10.RowLayoutColumnInfo.SpanY = 2;
            Contacts10.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.Edit;
            appearance264.TextHAlignAsString = "Left";
            appearance264.TextVAlignAsString = "Middle";
            DayMonthYearFormatPatternType2.CellAppearance = appearance264;
            DayMonthYearFormatPatternType2.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.PlainText;
            DayMonthYearFormatPatternType2.Header.VisiblePosition = 126;
            DayMonthYearFormatPatternType2.Hidden = true;
            DayMonthYearFormatPatternType2.RowLayoutColumnInfo.OriginX = 0;
            DayMonthYearFormatPatternType2.RowLayoutColumnInfo.OriginY = 135;
            DayMonthYearFormatPatternType2.RowLayoutColumnInfo.SpanX = 2;
            DayMonthYearFormatPatternType2.RowLayoutColumnInfo.SpanY = 2;
            DayMonthYearFormatPatternType2.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            ultraGridBand1.Columns.AddRange(new object[] {
            BuildingName,
            SystemName,
            ControllerID,
            ControllerNo,
            IntegrationServer,
            GatewayCount,
            LocalServerCount,
            RemoteWatchServerCount,
            ControllerBuiltInIO,
            IOKitCount,
            IndoorUnitCount,
            DailyReport,
            MonthlyReport,
            LinkageLockCentralizedControl,
            DateTimeFormat,
            FirstDayOfWeek,
            ScheduleOperationCentralizedControl,
            ScheduleSettingUnit,
            SimpleSettingMode,
            TouchController128GroupSetting,
            EnergyMonitoring,
            PulseConstants,
            DivideType,
            ReportByBill,
            FilterSignView,
            WholeBuildingDisplayMode,
            NumberOfBlockDisplayButtons,
            NumberOfTenantDisplayButtons,
            NumberOfAreaDisplayButtons,
            NumberOfRCGroupIndoorDisplayButtons,
            BackLightSaveCount,
            DisplayLanguage,
            CodeFileLanguage,
            TemperatureInterval,
            TemperatureUnit,
            TemperatureGraphDisplayMinimum,
            TemperatureGraphDisplayMaximum,
            SignalLogic,
            ProcessFireAlarm,
            ProcessPowerOutage,
            ProcessPrivatePowerGeneration,
            ProcessSecurity,
            ProcessGeneral,
            ProcessDemand,
            ReturnMethodFireAlarm,
            ReturnMethodPowerOutage,
            PriorityArrayDetect,
            EventPriority,
            TogetherSmartManager,
            TogetherTouchController,
            TogetherRemoteMonitoring,
            TogetherRemoteMonitoringType,
            AllowedSchedule,
            AllowedCalendar,
            AllowedTrendLogReadRange,
            AllowedAccumulator,
            AllowedSubscribeCOV,
            AllowedCommandFailuerNotice,
            DefaultPresentValue,
            CorrectSummerTime,
            AllowedSummerTime,
            AssignAllFlapInGroup,
            MemoryRefresh,
            WebRebootTime,
            SwitchStartMode,
            SwitchCentralAddress,
            SwitchCommandIndoorConnection,
            AllowedOutputAlertHistory,
            EnabledWindVelocity5Speed,
            DetailSettingMode,
            ConnectionSiteRegion,
            UsageCloud,
            AllowedDualSetPointSchedule,
            DecimalSeparator,
            AllowedMiddleEastESMA,
            PowerPeakcutCondition,
            PowerPeakcutMeasurement,
            CentralID,
            LocalID,
            Contacts,
            ServiceCompanyID,
            CenterServerIpAddress,
            WattsConversion,
            Building,
            PropertyNo,
            PropertyName,
            CustomerName,
            ContactName,
            Address,
            InstallerName,
            InstallDate,
            CommissioningDate,
            PersonInCharge,
            Comments,
            Version,
            SystemSelection,
            CoolingTemperature,
            HeatingTemperature,
            CommonPipeToBranch,
            CommonHeightBetweenIndoor,
            MonthlyMeterReadings,
            AllowedRefrigerantLeakage,
            CalcTargetMultiTenantSetting,
            BACnetProtocolVersion,
            ProhibitRequest,
            WhohasService,
            DisplayOfSettingGridConnectedDefrost,
            AllowedDualSetPointSetting,
            DeviceObjectNameSetting,
            AllowedReliabilityProperty,
            EnergymonitorUnitgraphExtendDisplaySetting,
            EstimatedEerCopDisplayScopeSetting,
            CodeFileAndTreeLanguage,
            BACnetListeningPort,
            BACnetBroadcastPort,
            BACnetDeviceInstanceNumber,
            BACnetInstanceNumberSetting,
            Contacts1,
            Contacts2,
            Contacts3,
            Contacts4,
            Contacts5,
            Contacts6,
            Contacts7,
            Contacts8,
            Contacts9,
            Contacts10,
            DayMonthYearFormatPatternType2});
            cardLayoutGroup1.Header.Fixed = true;
            cardLayoutGroup1.Key = "item";
            cardLayoutGroup1.RowLayoutGroupInfo.AllowLabelSizing = Infragistics.Win.UltraWinGrid.RowLayoutSizing.Horizontal;
            cardLayoutGroup1.RowLayoutGroupInfo.LabelSpan = 1;
            cardLayoutGroup1.RowLayoutGroupInfo.OriginX = 0;
            cardLayoutGroup1.RowLayoutGroupInfo.OriginY = 0;
            cardLayoutGroup1.RowLayoutGroupInfo.PreferredLabelSize = new System.Drawing.Size(300, 0);
            cardLayoutGroup1.RowLayoutGroupInfo.SpanX = 1;
            cardLayoutGroup1.RowLayoutGroupInfo.SpanY = 1;
            cardLayoutGroup2.Header.Fixed = true;
            cardLayoutGroup2.Key = "data";
            cardLayoutGroup2.RowLayoutGroupInfo.LabelSpan = 1;
            cardLayoutGroup2.RowLayoutGroupInfo.OriginX = 1;
            cardLayoutGroup2.RowLayoutGroupInfo.OriginY = 0;
            cardLayoutGroup2.RowLayoutGroupInfo.PreferredLabelSize = new System.Drawing.Size(360, 0);
            cardLayoutGroup2.RowLayoutGroupInfo.SpanX = 1;
            cardLayoutGroup2.RowLayoutGroupInfo.SpanY = 1;
            GroupContacts.Key = Key_GroupContacts;
            GroupContacts.RowLayoutGroupInfo.LabelSpan = 1;
            GroupContacts.RowLayoutGroupInfo.OriginX = 0;
            GroupContacts.RowLayoutGroupInfo.OriginY = 151;
            GroupContacts.RowLayoutGroupInfo.PreferredLabelSize = new System.Drawing.Size(254, 0);
            GroupContacts.RowLayoutGroupInfo.SpanX = 3;
            GroupContacts.RowLayoutGroupInfo.SpanY = 19;
            ultraGridBand1.Groups.AddRange(new Infragistics.Win.UltraWinGrid.UltraGridGroup[] {
            cardLayoutGroup1,
            cardLayoutGroup2,
            GroupContacts});
            appearance2.BackColor = System.Drawing.SystemColors.AppWorkspace;
            appearance2.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            ultraGridBand1.Override.CardAreaAppearance = appearance2;
            ultraGridBand1.Override.CardSpacing = 0;
            ultraGridBand1.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect;
            ultraGridBand1.Override.CellDisplayStyle = Infragistics.Win.UltraWinGrid.CellDisplayStyle.FormattedText;
            ultraGridBand1.Override.CellMultiLine = Infragistics.Win.DefaultableBoolean.False;
            appearance1.TextHAlignAsString = "Left";
            ultraGridBand1.Override.EditCellAppearance = appearance1;
            appearance3.BorderColor = System.Drawing.SystemColors.Control;
            appearance3.TextHAlignAsString = "Center";
            ultraGridBand1.Override.HeaderAppearance = appearance3;
            ultraGridBand1.Override.MaxSelectedCells = 1;
            ultraGridBand1.Override.MaxSelectedRows = 0;
            rowLayout26.CardView = true;
            rowLayout26.CardViewStyle = Infragistics.Win.UltraWinGrid.CardStyle.StandardLabels;
            rowLayoutColumnInfo1.OriginX = 0;
            rowLayoutColumnInfo1.OriginY = 0;
            rowLayoutColumnInfo1.SpanX = 2;
            rowLayoutColumnInfo1.SpanY = 2;
            rowLayoutColumnInfo2.OriginX = 2;
            rowLayoutColumnInfo2.OriginY = 0;
            rowLayoutColumnInfo2.SpanX = 2;
            rowLayoutColumnInfo2.SpanY = 2;
            rowLayoutColumnInfo4.OriginX = 0;
            rowLayoutColumnInfo4.OriginY = 2;
            rowLayoutColumnInfo4.SpanX = 2;
            rowLayoutColumnInfo4.SpanY = 2;
            rowLayoutColumnInfo5.OriginX = 0;
            rowLayoutColumnInfo5.OriginY = 4;
            rowLayoutColumnInfo5.SpanX = 2;
            rowLayoutColumnInfo5.SpanY = 2;
            rowLayout26.ColumnInfos.AddRange(new Infragistics.Win.UltraWinGrid.RowLayoutColumnInfo[] {
            rowLayoutColumnInfo1,
            rowLayoutColumnInfo2,
            rowLayoutColumnInfo3,
            rowLayoutColumnInfo4,
            rowLayoutColumnInfo5,
            rowLayoutColumnInfo6,
            rowLayoutColumnInfo7,
            rowLayoutColumnInfo8,
            rowLayoutColumnInfo9,
            rowLayoutColumnInfo10,
            rowLayoutColumnInfo11,
            rowLayoutColumnInfo12,
            rowLayoutColumnInfo13,
            rowLayoutColumnInfo14,
            rowLayoutColumnInfo15,
            rowLayoutColumnInfo16,
            rowLayoutColumnInfo17,
            rowLayoutColumnInfo18,
            rowLayoutColumnInfo19,
            rowLayoutColumnInfo20,
            rowLayoutColumnInfo21,
            rowLayoutColumnInfo22,
            rowLayoutColumnInfo23,
            rowLayoutColumnInfo24,
            rowLayoutColumnInfo25,
            rowLayoutColumnInfo26,
            rowLayoutColumnInfo27,
            rowLayoutColumnInfo28,
            rowLayoutColumnInfo29,
            rowLayoutColumnInfo30,
            rowLayoutColumnInfo31,
            rowLayoutColumnInfo32,
            rowLayoutColumnInfo33,
            rowLayoutColumnInfo34,
            rowLayoutColumnInfo35,
            rowLayoutColumnInfo36,
            rowLayoutColumnInfo37,
            rowLayoutColumnInfo38,
            rowLayoutColumnInfo39,
            rowLayoutColumnInfo40,
            rowLayoutColumnInfo41,
            rowLayoutColumnInfo42,
            rowLayoutColumnInfo43,
            rowLayoutColumnInfo44,
            rowLayoutColumnInfo45,
            rowLayoutColumnInfo46,
            rowLayoutColumnInfo47,
            rowLayoutColumnInfo48,
            rowLayoutColumnInfo49,
            rowLayoutColumnInfo50,
            rowLayoutColumnInfo51,
            rowLayoutColumnInfo52,
            rowLayoutColumnInfo53,
            rowLayoutColumnInfo54,
            rowLayoutColumnInfo55,
            rowLayoutColumnInfo56,
            rowLayoutColumnInfo57,
            rowLayoutColumnInfo58,
            rowLayoutColumnInfo59,
            rowLayoutColumnInfo60,
            rowLayoutColumnInfo61,
            rowLayoutColumnInfo62,
            rowLayoutColumnInfo63,
            rowLayoutColumnInfo64,
            rowLayoutColumnInfo65,
            rowLayoutColumnInfo66,
            rowLayoutColumnInfo67,
            rowLayoutColumnInfo68,
            rowLayoutColumnInfo69,
            rowLayoutColumnInfo70,
            rowLayoutColumnInfo71,
            rowLayoutColumnInfo72,
            rowLayoutColumnInfo73,
            rowLayoutColumnInfo74,
            rowLayoutColumnInfo75,
            rowLayoutColumnInfo76,
            rowLayoutColumnInfo77,
            rowLayoutColumnInfo78,
            rowLayoutColumnInfo79,
            rowLayoutColumnInfo80,
            rowLayoutColumnInfo81,
            rowLayoutColumnInfo82,
            rowLayoutColumnInfo83,
            rowLayoutColumnInfo84,
            rowLayoutColumnInfo85,
            rowLayoutColumnInfo86,
            rowLayoutColumnInfo87,
            rowLayoutColumnInfo88,
            rowLayoutColumnInfo89,
            rowLayoutColumnInfo90,
            rowLayoutColumnInfo91,
            rowLayoutColumnInfo92,
            rowLayoutColumnInfo93,
            rowLayoutColumnInfo94,
            rowLayoutColumnInfo95,
            rowLayoutColumnInfo96,
            rowLayoutColumnInfo97,
            rowLayoutColumnInfo98,
            rowLayoutColumnInfo99,
            rowLayoutColumnInfo100,
            rowLayoutColumnInfo101,
            rowLayoutColumnInfo102,
            rowLayoutColumnInfo103,
            rowLayoutColumnInfo104,
            rowLayoutColumnInfo105,
            rowLayoutColumnInfo106,
            rowLayoutColumnInfo107,
            rowLayoutColumnInfo108,
            rowLayoutColumnInfo109,
            rowLayoutColumnInfo110,
            rowLayoutColumnInfo111,
            rowLayoutColumnInfo112,
            rowLayoutColumnInfo113,
            rowLayoutColumnInfo114,
            rowLayoutColumnInfo115,
            rowLayoutColumnInfo116,
            rowLayoutColumnInfo117,
            rowLayoutColumnInfo118,
            rowLayoutColumnInfo119,
            rowLayoutColumnInfo120,
            rowLayoutColumnInfo121,
            rowLayoutColumnInfo122,
            rowLayoutColumnInfo123,
            rowLayoutColumnInfo124,
            rowLayoutColumnInfo125,
            rowLayoutColumnInfo126,
            rowLayoutColumnInfo127,
            rowLayoutColumnInfo128,
            rowLayoutColumnInfo129,
            rowLayoutColumnInfo130,
            rowLayoutColumnInfo131});
            rowLayout26.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            ultraGridBand1.RowLayouts.AddRange(new Infragistics.Win.UltraWinGrid.RowLayout[] {
            rowLayout26});
            ultraGridBand1.RowLayoutStyle = Infragistics.Win.UltraWinGrid.RowLayoutStyle.GroupLayout;
            YearMonth.Header.VisiblePosition = 0;
            FirstDay.Header.VisiblePosition = 1;
            SecondDay.Header.VisiblePosition = 2;
            ultraGridBand2.Columns.AddRange(new object[] {
            YearMonth,
            FirstDay,
            SecondDay});
            ultraGridBand2.Hidden = true;
            this.SystemGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.SystemGrid.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            this.SystemGrid.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.SystemGrid.DisplayLayout.DefaultSelectedBackColor = System.Drawing.Color.Empty;
            this.SystemGrid.DisplayLayout.DefaultSelectedForeColor = System.Drawing.Color.Empty;
            this.SystemGrid.DisplayLayout.MaxColScrollRegions = 1;
            this.SystemGrid.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.AlphaLevel = ((short)(240));
            appearance5.BorderColor = System.Drawing.SystemColors.ControlDarkDark;
            this.SystemGrid.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            this.SystemGrid.DisplayLayout.Override.ActiveCellBorderThickness = 2;
            this.SystemGrid.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.SystemGrid.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.SystemGrid.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.SystemGrid.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            appearance6.BackColor = System.Drawing.SystemColors.ControlLight;
            this.SystemGrid.DisplayLayout.Override.CardAreaAppearance = appearance6;
            appearance7.BorderColor = System.Drawing.SystemColors.ControlDark;
            this.SystemGrid.DisplayLayout.Override.CellAppearance = appearance7;
            appearance8.TextHAlignAsString = "Left";
            appearance8.TextVAlignAsString = "Middle";
            this.SystemGrid.DisplayLayout.Override.EditCellAppearance = appearance8;
            this.SystemGrid.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.Standard;
            this.SystemGrid.DisplayLayout.Override.MaxSelectedCells = 1;
            this.SystemGrid.DisplayLayout.Override.MaxSelectedRows = 0;
            this.SystemGrid.DisplayLayout.Override.MinRowHeight = 22;
            this.SystemGrid.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.SystemGrid.DisplayLayout.Override.RowSizingArea = Infragistics.Win.UltraWinGrid.RowSizingArea.RowSelectorsOnly;
            this.SystemGrid.DisplayLayout.Override.TipStyleScroll = Infragistics.Win.UltraWinGrid.TipStyle.Hide;
            this.SystemGrid.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToLastItem;
            this.SystemGrid.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            this.SystemGrid.DisplayLayout.UseFixedHeaders = true;
            this.SystemGrid.DisplayLayout.ViewStyle = Infragistics.Win.UltraWinGrid.ViewStyle.SingleBand;
            this.SystemGrid.Dock = System.Windows.Forms.DockStyle.Fill;
            this.SystemGrid.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.SystemGrid.Location = new System.Drawing.Point(0, 0);
            this.SystemGrid.Name = "SystemGrid";
            this.SystemGrid.SheetKey = null;
            this.SystemGrid.Size = new System.Drawing.Size(650, 245);
            this.SystemGrid.TabIndex = 0;
            this.SystemGrid.Text = "system";
            this.SystemGrid.TextRenderingMode = Infragistics.Win.TextRenderingMode.GDI;
            this.SystemGrid.UseFlatMode = Infragistics.Win.DefaultableBoolean.True;
            // 
            // SystemSettingBindingSource
            // 
            this.SystemSettingBindingSource.DataSource = typeof(Midarel.Entity.SystemSetting);
            // 
            // SystemGridView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.Controls.Add(this.SystemGrid);
            this.Name = "SystemGridView";
            this.Size = new System.Drawing.Size(650, 245);
            ((System.ComponentModel.ISupportInitialize)(this.SystemGrid)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.SystemSettingBindingSource)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.BindingSource SystemSettingBindingSource;
    }
}
