' Fills a Settings object with per-system defaults and answers questions about it, branching on
' its system type, server type and country. The Initialize methods set system options, build the
' server list with default network addresses, and copy communication link timings, using the
' model-default and BMS managers as the source of defaults. InitializeSystemSetting reads
' SystemType, CountryType, ServerType and SystemModelNo, so these must be assigned before it runs.
' Other helpers pack system and server type into one stored integer, set control-mode flags for
' indoor units, hand out equipment serial numbers from a counter kept in OptionSetting, and walk
' the in-use digital I/O and pulse interfaces to find channels by function. Several helpers throw
' InvalidOperationException when given a system type they do not handle.
Imports System.Globalization
Imports System.Reflection
Imports System.Windows.Forms
Imports VALRIVIA.Framework.Attribute
Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Entity

Namespace Utility
    ''' <summary>
    ''' 機器設定情報ユーティリティークラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class SettingUtility
        ''' <summary>MakeバージョンキーKey</summary>
        Private Const MakeVersionKey As String = "MakeVersion"

        ''' <summary>
        ''' WEB再起動の初期値(01:00)
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared ReadOnly WebRebootDefaultTime As DateTime = DateTime.Parse("01:00", CultureInfo.InvariantCulture)

        ''' <summary>
        ''' システム種別毎のデフォルト情報をSettingをセットする。
        ''' </summary>
        ''' <param name="settings">Settings</param>
        ''' <remarks></remarks>
        Public Shared Sub InitializeSystemSetting(ByVal settings As Settings)
            ' Branches for TouchScreen1Series/TouchScreen128, BACnet and ChillerRemote end with
            ' Return. The other branches fall through to the end of the Select. System types
            ' without a Case here, such as WebBased, leave SystemSetting exactly as it was.
            Select Case settings.SystemType
                ' The code file language is "ja" only for Japan and "en" for every other country.
                ' The same rule is repeated in the Compliant and Compliant1Series branches.
                Case SystemTypes.TouchScreen0Series
                    settings.SystemSetting.IndoorUnitCount = 1
                    settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.VoidWithCapacityDemand
                    settings.SystemSetting.DivideType = DivideTypes.ProportionalPower
                    If settings.CountryType = CountryTypes.Japan Then
                        settings.SystemSetting.CodeFileLanguage = "ja"
                    Else
                        settings.SystemSetting.CodeFileLanguage = "en"
                    End If
                ' Starts with the same three base defaults as the 0 series. IsTouchScreenCT is
                ' always True for TouchScreen128, but for TouchScreen1Series it is True only when
                ' ServerType is TouchScreenTypeCT, so ServerType must already be set for the
                ' CT-only defaults to apply.
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    settings.SystemSetting.IndoorUnitCount = 1
                    settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.VoidWithCapacityDemand
                    settings.SystemSetting.DivideType = DivideTypes.ProportionalPower
                    If settings.CountryType = CountryTypes.Japan Then
                        settings.SystemSetting.CodeFileLanguage = "ja"
                    Else
                        settings.SystemSetting.CodeFileLanguage = "en"
                    End If

                    If IsTouchScreenCT(settings) = True Then
                        ' Japan keeps whatever DateTimeFormat and FirstDayOfWeek SystemSetting
                        ' already holds. Every other country is switched to Pattern2 and a Sunday
                        ' week start.
                        If settings.CountryType <> CountryTypes.Japan Then
                            settings.SystemSetting.DateTimeFormat = DateTimeFormats.Pattern2
                            settings.SystemSetting.FirstDayOfWeek = FirstDayOfWeeks.Sunday
                        End If
                        If settings.CountryType = CountryTypes.NorthAmerica Then
                            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
                        Else
                            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
                        End If
                        ' The graph minimum and maximum come from the model default together with
                        ' TemperatureUnit. The unit must therefore be assigned above, before these
                        ' lines. If the order were reversed, the limits would be computed for the
                        ' unit that was there before.
                        Dim manager As New SystemModelDefaultManager
                        Dim defaultModel As SystemModelDefault = manager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
                        settings.SystemSetting.TemperatureGraphDisplayMinimum = TemperatureUtility.GetGraphDisplayMinimum(settings.SystemSetting.TemperatureUnit, defaultModel)
                        settings.SystemSetting.TemperatureGraphDisplayMaximum = TemperatureUtility.GetGraphDisplayMaximum(settings.SystemSetting.TemperatureUnit, defaultModel)
                        If settings.CountryType = CountryTypes.Japan Then
                            settings.SystemSetting.DisplayLanguage = "ja-JP"
                        Else
                            settings.SystemSetting.DisplayLanguage = "en-US"
                        End If
                        ' Uses the shared 01:00 default rather than a separate value, so every CT
                        ' setup starts with the same reboot time.
                        settings.SystemSetting.WebRebootTime = WebRebootDefaultTime


                        ' When the entry assembly comes back as Nothing, the executing assembly is
                        ' used instead. This means a version string is still available for the
                        ' Options entry below.
                        Dim asm As Assembly = AppUtils.GetEntryAssembly
                        If (asm Is Nothing) Then
                            asm = AppUtils.GetExecutingAssembly
                        End If
                        ' The key's presence is what CheckTouchScreenNewVersion later reports as a
                        ' new-version setup. Non-CT touch screens get no such entry.
                        settings.Options.Add(New KeyValueEntity(MakeVersionKey, asm.GetName().Version.ToString))
                    End If

                    ' Runs for every TouchScreen1Series and TouchScreen128 setup, CT or not. This
                    ' is the only branch that applies the communication link defaults, and the
                    ' Return skips the rest of the method.
                    InitializeTccLinkSettingEntity(settings)
                    Return
                ' Compliant uses Celsius whatever the country, unlike Compliant0Series, which
                ' picks Fahrenheit for North America.
                Case SystemTypes.Compliant
                    settings.SystemSetting.IndoorUnitCount = 1
                    settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.VoidWithCapacityDemand
                    settings.SystemSetting.DivideType = DivideTypes.ProportionalPower
                    If settings.CountryType = CountryTypes.Japan Then
                        settings.SystemSetting.CodeFileLanguage = "ja"
                    Else
                        settings.SystemSetting.CodeFileLanguage = "en"
                    End If
                    settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
                ' Unlike the other Compliant types, the date format, week start and "en" code file
                ' language are applied for every country, including Japan.
                Case SystemTypes.Compliant0Series
                    settings.SystemSetting.IndoorUnitCount = 1
                    settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.VoidWithCapacityDemand
                    settings.SystemSetting.DateTimeFormat = DateTimeFormats.Pattern2
                    settings.SystemSetting.FirstDayOfWeek = FirstDayOfWeeks.Sunday
                    settings.SystemSetting.DivideType = DivideTypes.ProportionalPower
                    settings.SystemSetting.CodeFileLanguage = "en"

                    If settings.CountryType = CountryTypes.NorthAmerica Then
                        settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
                    Else
                        settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
                    End If
                ' Only CountryTypes.Other is switched to Pattern2 and Sunday. Japan and North
                ' America keep their existing values, and all countries get Celsius.
                Case SystemTypes.Compliant1Series
                    settings.SystemSetting.IndoorUnitCount = 1
                    settings.SystemSetting.EnergyMonitoring = EnergyMonitorings.VoidWithCapacityDemand
                    settings.SystemSetting.DivideType = DivideTypes.ProportionalPower
                    If settings.CountryType = CountryTypes.Japan Then
                        settings.SystemSetting.CodeFileLanguage = "ja"
                    Else
                        settings.SystemSetting.CodeFileLanguage = "en"
                    End If
                    settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
                    If settings.CountryType = CountryTypes.Other Then
                        settings.SystemSetting.DateTimeFormat = DateTimeFormats.Pattern2
                        settings.SystemSetting.FirstDayOfWeek = FirstDayOfWeeks.Sunday
                    End If
                Case SystemTypes.BACnet
                    settings.SystemSetting.IndoorUnitCount = 1
                    ' For BACnet, North America uses Fahrenheit and every other country uses Celsius.
                    If settings.CountryType = CountryTypes.NorthAmerica Then
                        settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
                    Else
                        settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
                    End If
                    ' The sheet is built with Nothing as its first argument and this Settings
                    ' object. It runs after the temperature unit has been chosen just above.
                    Dim manager As New Sheets.BACnetSettingSheets(Nothing, settings)
                    manager.InitializeBACnetSetting()

                    ' For the five server types in the first Case, the control object and priority
                    ' lists are built. For Stbn08e and Stbn09ul, only the five permissions are
                    ' disabled. Any other server type gets neither.
                    Select Case settings.ServerType
                        Case ServerTypes.Stbn10, ServerTypes.Stbn10e, ServerTypes.Stbn10ul, ServerTypes.Lsv6e, ServerTypes.Lsv4e
                            ' Creates one ControlObjectEntity for each member of ControlObjects.
                            ' Its ObjectType is read from the member's value attribute and cast to
                            ' ControlObjectTypes. Nothing clears Objects first, so entries are
                            ' appended after whatever the list already holds.
                            For Each objectSerial As ControlObjects In [Enum].GetValues(GetType(ControlObjects))
                                Dim item As New ControlObjectEntity With {.Objects = objectSerial, .ObjectType = DirectCast(ValueAttribute.GetValueAttribute(objectSerial), ControlObjectTypes)}

                                ' Baseline for every object: INALARM and FAULT status flags,
                                ' NORMAL, OFFNORMAL and FAULT in both EventState and Events,
                                ' priority 7 and a judge time of 0. The Select below then
                                ' overrides only some of these per object.
                                item.StatusFlags = New ControlObjectStatusEntity With {.INALARM = True, .FAULT = True}
                                item.EventState = New ControlObjectEventEntity With {.NORMAL = True, .OFFNORMAL = True, .FAULT = True}
                                item.Events = New ControlObjectEventEntity With {.NORMAL = True, .OFFNORMAL = True, .FAULT = True}
                                item.EventPriority = 7
                                item.EventJudgeTime = 0

                                Select Case objectSerial
                                    ' These objects drop FAULT from Events but keep it in
                                    ' EventState, and they wait 120 before judging an event.
                                    Case ControlObjects.Alarm, ControlObjects.CommunicationErrorDIO, ControlObjects.NightLowNoiseRefer, ControlObjects.CommunicationErrorObject, ControlObjects.FilterSign, ControlObjects.ManeuveringState
                                        item.Events = New ControlObjectEventEntity With {.NORMAL = True, .OFFNORMAL = True}
                                        item.EventJudgeTime = 120
                                    ' These objects also drop FAULT from Events, but their judge
                                    ' time stays at the baseline of 0.
                                    Case ControlObjects.VentilationOperationRefer, ControlObjects.Maneuvering, ControlObjects.FilterSignReset
                                        item.Events = New ControlObjectEventEntity With {.NORMAL = True, .OFFNORMAL = True}

                                    ' The judge time becomes 120 only on Lsv4e and Lsv6e. The
                                    ' Stbn10 family keeps 0 for these two objects.
                                    Case ControlObjects.TemperatureSettingRefer, ControlObjects.AirTemperature
                                        item.Events = New ControlObjectEventEntity With {.NORMAL = True, .OFFNORMAL = True}
                                        If settings.ServerType = ServerTypes.Lsv4e OrElse settings.ServerType = ServerTypes.Lsv6e Then
                                            item.EventJudgeTime = 120
                                        End If

                                    ' TemperatureSetting keeps all three event flags and enables
                                    ' both limits. It is the only object given change-of-value
                                    ' reporting.
                                    Case ControlObjects.TemperatureSetting
                                        item.LimitEnable = New ControlObjectLimitEntity With {.lowLimitEnable = True, .highLimitEnable = True}
                                        item.CovOnOff = Permissions.Allowed

                                    ' VentilationCapacity drops FAULT from Events and enables both
                                    ' limits. AirCapacity below enables the limits but keeps the
                                    ' full event set.
                                    Case ControlObjects.VentilationCapacity

                                        item.Events = New ControlObjectEventEntity With {.NORMAL = True, .OFFNORMAL = True}
                                        item.LimitEnable = New ControlObjectLimitEntity With {.lowLimitEnable = True, .highLimitEnable = True}

                                    Case ControlObjects.AirCapacity
                                        item.LimitEnable = New ControlObjectLimitEntity With {.lowLimitEnable = True, .highLimitEnable = True}

                                End Select
                                settings.ControlCommunicationSetting.Objects.Add(item)
                            Next

                            ' Creates one priority entry per ControlPriorityObjects member. An
                            ' enum member with no Case keeps 0, the same value as Control. For
                            ' example, FireAlarm maps to 2, PowerOutage to 5 and Scheduler to 8.
                            For Each objectSerial As ControlPriorityObjects In [Enum].GetValues(GetType(ControlPriorityObjects))
                                Dim item As Integer = 0
                                Select Case objectSerial
                                    Case ControlPriorityObjects.Control
                                        item = 0
                                    Case ControlPriorityObjects.Scheduler
                                        item = 8
                                    Case ControlPriorityObjects.FireAlarm
                                        item = 2
                                    Case ControlPriorityObjects.PowerOutage
                                        item = 5
                                    Case ControlPriorityObjects.PrivatePowerGeneration
                                        item = 5
                                    Case ControlPriorityObjects.Security
                                        item = 8
                                    Case ControlPriorityObjects.Demand
                                        item = 8
                                    Case ControlPriorityObjects.General
                                        item = 7
                                End Select
                                settings.ControlCommunicationSetting.Priorites.Add(New ControlPriorityEntity With {.Objects = objectSerial, .Priority = item})
                            Next
                            ' Stbn10e, Stbn10ul and Lsv6e turn off the five optional services and
                            ' DefaultPresentValue. SwitchStartMode becomes Warm only for Lsv6e;
                            ' the other two keep their current mode. Stbn10 keeps all of these
                            ' settings unchanged.
                            If settings.ServerType = ServerTypes.Stbn10e OrElse settings.ServerType = ServerTypes.Stbn10ul OrElse settings.ServerType = ServerTypes.Lsv6e Then
                                settings.SystemSetting.AllowedSchedule = Permissions.NotAllowed
                                settings.SystemSetting.AllowedCalendar = Permissions.NotAllowed
                                settings.SystemSetting.AllowedTrendLogReadRange = Permissions.NotAllowed
                                settings.SystemSetting.AllowedAccumulator = Permissions.NotAllowed
                                settings.SystemSetting.AllowedSubscribeCOV = Permissions.NotAllowed
                                settings.SystemSetting.DefaultPresentValue = False
                                settings.SystemSetting.SwitchStartMode = If(settings.ServerType = ServerTypes.Lsv6e, StartModeTypes.Warm, settings.SystemSetting.SwitchStartMode)
                            End If
                            ' Lsv4e only turns off DefaultPresentValue and leaves the five service
                            ' permissions as they were.
                            If settings.ServerType = ServerTypes.Lsv4e Then
                                settings.SystemSetting.DefaultPresentValue = False
                            End If
                            Return
                        ' These two server types get no control objects and no priorities, only
                        ' the same five permissions switched off.
                        Case ServerTypes.Stbn08e, ServerTypes.Stbn09ul
                            settings.SystemSetting.AllowedSchedule = Permissions.NotAllowed
                            settings.SystemSetting.AllowedCalendar = Permissions.NotAllowed
                            settings.SystemSetting.AllowedTrendLogReadRange = Permissions.NotAllowed
                            settings.SystemSetting.AllowedAccumulator = Permissions.NotAllowed
                            settings.SystemSetting.AllowedSubscribeCOV = Permissions.NotAllowed
                            Return
                    End Select
                    Return
                ' Only LocalID is set, and IndoorUnitCount is left untouched. The result of
                ' GetSystemModelDefault is read directly, so SystemModelNo must match a model
                ' default for this system type.
                Case SystemTypes.ChillerRemote
                    Dim manager As New SystemModelDefaultManager
                    Dim defaultModel As SystemModelDefault = manager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
                    settings.SystemSetting.LocalID = defaultModel.DefaultLocalID

                    Return
                ' Same LocalID lookup as ChillerRemote, plus one indoor unit. This branch falls
                ' through to the end of the Select instead of returning.
                Case SystemTypes.MultiRemote
                    settings.SystemSetting.IndoorUnitCount = 1
                    Dim manager As New SystemModelDefaultManager
                    Dim defaultModel As SystemModelDefault = manager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
                    settings.SystemSetting.LocalID = defaultModel.DefaultLocalID

            End Select
        End Sub

        ''' <summary>
        ''' サーバー設定情報のデフォルト値をセットする。
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <remarks></remarks>
        Public Shared Sub InitializeServerSetting(ByVal settings As Settings)
            ' Entries are appended to ServerSettings, and some branches then index
            ' ServerSettings(i) or ServerSettings(0) and (1) directly. This assumes the list was
            ' empty on entry, so that the i-th entry added sits at index i.
            Select Case settings.SystemType
                Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    ' Creates five server entries numbered 0–4, each given one TCS-net interface
                    ' numbered 1.
                    For i As Integer = 0 To 5 - 1
                        settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
                        settings.ServerSettings(i).TcsNetCount = 1
                        settings.ServerSettings(i).TcsNetInterface(0).InterfaceNo = 1
                    Next

                    ' Adds eight I/O kit entries, each built with 16 and positive signal logic.
                    ' GetUsingDigitalIOInterfaces later takes the first IOKitCount of these, so
                    ' IOKitCount must not exceed the number created here.
                    For i As Integer = 0 To 8 - 1
                        Dim ioInterface As New IOKitInterface(16, SignalLogics.Positive)
                        settings.IOKitSettings.Add(ioInterface)
                    Next

                    ' CT setups take the controller's network defaults from the BMS entry. The IP
                    ' address is copied only when DefaultAddress has at least one entry, while the
                    ' subnet mask and gateway are always copied.
                    If IsTouchScreenCT(settings) = True Then
                        Dim bms As BmsEntity = New Midarel.Manager.BmsManager().GetBmsEntity(settings.SystemType, settings.ServerType)
                        If 0 < bms.DefaultAddress.Count Then
                            settings.ControllerSetting.IPAddress = bms.DefaultAddress(0)
                        End If
                        settings.ControllerSetting.SubnetMask = bms.DefaultNetMask
                        settings.ControllerSetting.DefaultGateway = bms.DefaultGateway
                    End If
                ' Compliant types get a single server entry, number 0.
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    settings.ServerSettings.Add(New ServerSetting(0, settings.SystemType))
                ' Creates nine entries numbered 0–8, the same as the Case Else branch.
                Case SystemTypes.WebBased
                    For i As Integer = 0 To 9 - 1
                        settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
                    Next

                Case SystemTypes.BACnet
                    ' Creates two entries, 0 and 1. Each gets one TCS-net interface numbered 1,
                    ' and every channel of every digital I/O interface is set to positive logic.
                    For i As Integer = 0 To 1
                        Dim serverSetting As New ServerSetting(i, settings.SystemType)
                        serverSetting.TcsNetCount = 1
                        serverSetting.TcsNetInterface(0).InterfaceNo = 1
                        For interfaceNo As Integer = 0 To serverSetting.DigitalIOInterface.Length - 1
                            For channelNo As Integer = 0 To serverSetting.DigitalIOInterface(interfaceNo).Channels.Length - 1
                                serverSetting.DigitalIOInterface(interfaceNo).Channels(channelNo).SignalLogic = SignalLogics.Positive
                            Next
                        Next
                        ' For Lsv4e, the TCS-net array is padded with new RelayInterface objects
                        ' until it holds 12. Existing entries stay at the front in their original
                        ' order. For example, an array of 1 gains 11 new entries, and an array
                        ' that already has 12 or more is left as is.
                        If settings.ServerType = ServerTypes.Lsv4e Then
                            Dim tcsNetList As New List(Of RelayInterface)(serverSetting.TcsNetInterface)
                            Do While (tcsNetList.Count < 12)
                                tcsNetList.Add(New RelayInterface)
                            Loop
                            serverSetting.TcsNetInterface = tcsNetList.ToArray
                        End If
                        settings.ServerSettings.Add(serverSetting)
                    Next
                    ' Server 0 receives only the first default address, while server 1 receives
                    ' the second address plus the mask and gateway. DefaultAddress must therefore
                    ' hold at least two entries. GetServerSettings returns ServerSettings(1) for
                    ' this system type, the entry that carries the full network settings.
                    Dim bms As BmsEntity = New Midarel.Manager.BmsManager().GetBmsEntity(settings.SystemType, settings.ServerType)
                    settings.ServerSettings(0).IPAddress = bms.DefaultAddress(0)
                    settings.ServerSettings(1).IPAddress = bms.DefaultAddress(1)
                    settings.ServerSettings(1).SubnetMask = bms.DefaultNetMask
                    settings.ServerSettings(1).DefaultGateway = bms.DefaultGateway

                ' Creates two plain entries with no TCS-net setup, then applies the same
                ' two-address layout as BACnet.
                Case SystemTypes.ChillerRemote
                    For i As Integer = 0 To 1
                        settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
                    Next
                    Dim bms As BmsEntity = New Midarel.Manager.BmsManager().GetBmsEntity(settings.SystemType, settings.ServerType)
                    settings.ServerSettings(0).IPAddress = bms.DefaultAddress(0)
                    settings.ServerSettings(1).IPAddress = bms.DefaultAddress(1)
                    settings.ServerSettings(1).SubnetMask = bms.DefaultNetMask
                    settings.ServerSettings(1).DefaultGateway = bms.DefaultGateway

                ' Each of the two entries gets one TCS-net interface numbered 1, but unlike
                ' BACnet, no digital I/O logic is changed. The addresses follow the same two-entry
                ' layout.
                Case SystemTypes.MultiRemote
                    For i As Integer = 0 To 1
                        Dim serverSetting As New ServerSetting(i, settings.SystemType)
                        serverSetting.TcsNetCount = 1
                        serverSetting.TcsNetInterface(0).InterfaceNo = 1
                        settings.ServerSettings.Add(serverSetting)
                    Next
                    Dim bms As BmsEntity = New Midarel.Manager.BmsManager().GetBmsEntity(settings.SystemType, settings.ServerType)
                    settings.ServerSettings(0).IPAddress = bms.DefaultAddress(0)
                    settings.ServerSettings(1).IPAddress = bms.DefaultAddress(1)
                    settings.ServerSettings(1).SubnetMask = bms.DefaultNetMask
                    settings.ServerSettings(1).DefaultGateway = bms.DefaultGateway

                ' Any other system type gets nine entries numbered 0–8.
                Case Else
                    For i As Integer = 0 To 9 - 1
                        settings.ServerSettings.Add(New ServerSetting(i, settings.SystemType))
                    Next
            End Select
        End Sub


        ''' <summary>
        ''' 機器設定??の確認・自動補正を実行する
        ''' </summary>
        ''' <param name="settings"></param>
        ''' <remarks></remarks>
        Public Shared Sub CheckCorrectionSetting(ByVal settings As Settings)
            ' Repairs loaded settings. Only BACnet with Lsv4e is touched: every server's TCS-net
            ' array is padded to 12 entries in the same way as InitializeServerSetting. Running it
            ' again changes nothing, because the loop stops once the count reaches 12.
            Select Case settings.SystemType
                Case SystemTypes.BACnet
                    Select Case settings.ServerType
                        Case ServerTypes.Lsv4e
                            For Each serverSetting As ServerSetting In settings.ServerSettings
                                Dim tcsNetList As New List(Of RelayInterface)(serverSetting.TcsNetInterface)
                                Do While (tcsNetList.Count < 12)
                                    tcsNetList.Add(New RelayInterface)
                                Loop
                                serverSetting.TcsNetInterface = tcsNetList.ToArray
                            Next
                    End Select
            End Select
        End Sub


        ''' <summary>
        ''' DIO設定から、屋内設定情報を作成する
        ''' </summary>
        ''' <param name="settings"></param>
        ''' <returns>屋内設定情報(DIO設定番号/屋内設定)</returns>
        ''' <remarks></remarks>
        Public Shared Function MakeDioInformation(ByVal settings As Settings) As Dictionary(Of Integer, IndoorCapacity)
            ' The dictionary is keyed by the channel's interface unique number. System types other
            ' than TouchScreen1Series and TouchScreen128 return an empty dictionary.
            Dim retValue As New Dictionary(Of Integer, IndoorCapacity)

            Select Case settings.SystemType
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    ' Collects the CapacityNo of every indoor unit modelled as DigitalIO. These
                    ' values are matched against channel unique numbers below.
                    Dim modelNoList As New List(Of Integer)
                    For Each indoorSetting As IndoorSetting In settings.ZoneSetting.GetIndoorList
                        If indoorSetting.ModelType = ModelTypes.DigitalIO Then
                            modelNoList.Add(indoorSetting.CapacityNo)
                        End If
                    Next

                    ' Only the first DigitalIOCount interfaces of the controller are scanned, even
                    ' if the array is longer.
                    For interfaceNo As Integer = 0 To settings.ControllerSetting.DigitalIOCount - 1
                        Dim digitalIOInterface As RelayInterface = settings.ControllerSetting.DigitalIOInterface(interfaceNo)
                        For channelNo As Integer = 0 To digitalIOInterface.Channels.Length - 1
                            Dim channel As Channel = digitalIOInterface.Channels(channelNo)
                            ' Only channels whose function is ExternalDevice become entries. Other
                            ' channels are skipped.
                            If channel.IOFunction = IOFunctions.ExternalDevice Then
                                Dim info As New IndoorCapacity
                                ' The unique number is always computed for server 0, the
                                ' controller.
                                info.No = settings.GetInterfaceUniqueNo(0, interfaceNo, channelNo, IFFunctions.DigitalIO)
                                info.Name = channel.Name
                                ' Convert.ToInt32 of a Boolean gives 1 or 0. OutdoorNo is
                                ' therefore 1 when some DigitalIO indoor unit has this unique
                                ' number as its CapacityNo, and 0 otherwise.
                                info.OutdoorNo = Convert.ToInt32(modelNoList.Contains(info.No))

                                ' Dictionary.Add throws ArgumentException on a repeated key, so
                                ' every scanned channel must produce a distinct unique number.
                                retValue.Add(info.No, info)
                            End If
                        Next
                    Next

                Case Else
                    ' The dictionary was just created, so the result is simply empty.
                    retValue.Clear()
            End Select

            Return retValue
        End Function

        ''' <summary>
        ''' システム、サーバー数値を割り次第数値に変換
        ''' </summary>
        ''' <param name="systemType"></param>
        ''' <param name="serverType"></param>
        ''' <returns></returns>
        ''' <remarks>DB保存数値を取得</remarks>
        Public Shared Function GetSystemServerType(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes) As Integer
            ' Packs both types into one number: system type times 100 plus server type. For
            ' example, system 3 with server 5 gives 305. The Integer overload of
            ' SetSystemServerType recovers both only when the server type value is between 0 and
            ' 99.
            Return (CType(systemType, Integer)) * 100 + CType(serverType, Integer)
        End Function

        ''' <summary>
        ''' 割り次第数値を数値から変換する
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="systemType"></param>
        ''' <param name="serverType"></param>
        ''' <remarks>DB保存数値を数値変換</remarks>
        Public Shared Sub SetSystemServerType(ByVal value As Object, ByRef systemType As SystemTypes, ByRef serverType As ServerTypes)
            ' Only a boxed Integer is converted. Nothing, DBNull, Long or any other type leaves
            ' both ByRef arguments unchanged, so callers should set defaults before calling.
            If TypeOf value Is Integer Then
                SetSystemServerType(Convert.ToInt32(value), systemType, serverType)
            End If
        End Sub

        ''' <summary>
        ''' 割り次第数値を数値から変換する
        ''' </summary>
        ''' <param name="value"></param>
        ''' <param name="systemType"></param>
        ''' <param name="serverType"></param>
        ''' <remarks>DB保存数値を数値変換</remarks>
        Public Shared Sub SetSystemServerType(ByVal value As Integer, ByRef systemType As SystemTypes, ByRef serverType As ServerTypes)
            ' Integer division and Mod split the packed value. For example, 305 gives system 3 and
            ' server 5. Because \ truncates toward zero and Mod keeps the dividend's sign, -5
            ' gives 0 and -5.
            systemType = CType(value \ 100, SystemTypes)
            serverType = CType(value Mod 100, ServerTypes)
        End Sub

        ''' <summary>
        ''' 室内機設定に対して制御モードを初期化する
        ''' </summary>
        ''' <param name="indoorSetting"></param>
        ''' <param name="temperature">温度単位</param>
        ''' <param name="serverType">サーバー種別</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function InitializeControlModeEntity(ByVal indoorSetting As IndoorSetting, ByVal temperature As TemperatureUnits, ByVal serverType As ServerTypes) As ControlModeEntity
            ' Returns a fresh entity. Server types with no Case here, and units that match no
            ' inner Case, get the ControlModeEntity defaults unchanged.
            Dim retValue As New ControlModeEntity()

            Select Case serverType
                Case ServerTypes.Stbn10, ServerTypes.Stbn10e, ServerTypes.Stbn10ul
                    ' Select Case True runs the first Case whose expression is True. Here only
                    ' multi or custom units receive flags, and other units keep the defaults.
                    Select Case True
                        Case indoorSetting.IsMulti, indoorSetting.IsCustom
                            retValue.ModeHeat = True
                            retValue.ModeCool = True
                            retValue.ModeDry = True
                            retValue.ModeFan = True
                            retValue.ModeAuto = True
                            ' This family sets the single AirCapacity flag, whereas Lsv6e below
                            ' sets individual Auto, HH, H and L capacity flags.
                            retValue.AirCapacity = True

                            ' Only Celsius and Fahrenheit set a range. Other units leave
                            ' TemperatureMIN and TemperatureMAX at the ControlModeEntity defaults.
                            Select Case temperature
                                Case TemperatureUnits.Celsius
                                    retValue.TemperatureMIN = 18
                                    retValue.TemperatureMAX = 29
                                Case TemperatureUnits.Fahrenheit
                                    retValue.TemperatureMIN = 64
                                    retValue.TemperatureMAX = 84
                            End Select
                    End Select


                ' Multi or custom units are tested first. A heat exchange unit that is also multi
                ' or custom therefore gets the air-conditioning flags and none of the
                ' ventilation-capacity flags below.
                Case ServerTypes.Lsv6e
                    Select Case True
                        Case indoorSetting.IsMulti, indoorSetting.IsCustom
                            retValue.ModeHeat = True
                            retValue.ModeCool = True
                            retValue.ModeDry = True
                            retValue.ModeFan = True
                            retValue.ModeAuto = True
                            retValue.AirCapacityAuto = True
                            retValue.AirCapacityHH = True
                            retValue.AirCapacityH = True
                            retValue.AirCapacityL = True
                            retValue.VentilationStatus = True
                            Select Case temperature
                                Case TemperatureUnits.Celsius
                                    retValue.TemperatureMIN = 18
                                    retValue.TemperatureMAX = 29
                                Case TemperatureUnits.Fahrenheit
                                    retValue.TemperatureMIN = 64
                                    retValue.TemperatureMAX = 84
                            End Select
                        ' Heat exchange units that are neither multi nor custom get only
                        ' ventilation capacity and mode flags, with no temperature range.
                        Case indoorSetting.ModelType = ModelTypes.HeatExchange
                            retValue.VentilationCapacityH = True
                            retValue.VentilationCapacityL = True
                            retValue.VentilationModeNormal = True
                            retValue.VentilationModeHeat = True
                            retValue.VentilationModeAuto = True
                    End Select
                ' Same mode and temperature setup as the Stbn10 family, but without any air
                ' capacity flag. The inner If blocks then adjust it by model type.
                Case ServerTypes.Lsv4e
                    Select Case True
                        Case indoorSetting.IsMulti, indoorSetting.IsCustom
                            retValue.ModeHeat = True
                            retValue.ModeCool = True
                            retValue.ModeDry = True
                            retValue.ModeFan = True
                            retValue.ModeAuto = True
                            Select Case temperature
                                Case TemperatureUnits.Celsius
                                    retValue.TemperatureMIN = 18
                                    retValue.TemperatureMAX = 29
                                Case TemperatureUnits.Fahrenheit
                                    retValue.TemperatureMIN = 64
                                    retValue.TemperatureMAX = 84
                            End Select
                            ' Only multi direct-expansion units gain ventilation flags. A custom
                            ' unit with the same model type does not.
                            If indoorSetting.IsMulti AndAlso indoorSetting.ModelType = ModelTypes.DirectExpansion Then
                                retValue.VentilationStatus = True
                                retValue.VentilationModeHeat = True
                                retValue.VentilationModeAuto = True
                                retValue.VentilationCapacityH = True
                                retValue.VentilationCapacityL = True
                            End If
                            ' Hot water modules override the modes set above: Auto and Dry go off,
                            ' while Heat, Cool and Fan stay on. The temperature range set earlier
                            ' is kept.
                            If (indoorSetting.ModelType = ModelTypes.HotWaterModule) Then
                                retValue.ModeAuto = False
                                retValue.ModeHeat = True
                                retValue.ModeCool = True
                                retValue.ModeDry = False
                                retValue.ModeFan = True
                            End If
                        ' Unlike Lsv6e, Lsv4e heat exchange units also get the 24H ventilation
                        ' mode.
                        Case indoorSetting.ModelType = ModelTypes.HeatExchange
                            retValue.VentilationModeNormal = True
                            retValue.VentilationModeHeat = True
                            retValue.VentilationModeAuto = True
                            retValue.VentilationMode24H = True
                            retValue.VentilationCapacityH = True
                            retValue.VentilationCapacityL = True
                    End Select
            End Select

            Return retValue
        End Function


        ''' <summary>
        ''' 通信線設定のデフォルト設定を初期化する
        ''' </summary>
        ''' <param name="settings">本体設定情報</param>
        ''' <remarks>
        ''' システム形名Noにしたがってデフォルト情報をセットする
        ''' </remarks>
        Public Shared Sub InitializeTccLinkSettingEntity(ByVal settings As Settings)
            ' Reads the model default for the current system type and model number, and picks the
            ' link setting that matches TouchController128GroupSetting as it is at call time. The
            ' nine timing values are copied into the existing TccLinkSetting. When no link setting
            ' is returned, the existing values stay as they are.
            Dim manager As New SystemModelDefaultManager
            Dim defaultModel As SystemModelDefault = manager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)
            Dim tccLinkEntity As TccLinkSettingEntity = defaultModel.GetTccLinkSetting(settings.SystemSetting.TouchController128GroupSetting)
            If Nothing IsNot tccLinkEntity Then
                With settings.TccLinkSetting
                    .CommunicationErrorCount = tccLinkEntity.CommunicationErrorCount
                    .ResendCount = tccLinkEntity.ResendCount
                    .TransmissionProhibitedTime = tccLinkEntity.TransmissionProhibitedTime
                    .IndoorCommand1Interval = tccLinkEntity.IndoorCommand1Interval
                    .IndoorCommand1ContinuousInterval = tccLinkEntity.IndoorCommand1ContinuousInterval
                    .IndoorCommand2ContinuousInterval = tccLinkEntity.IndoorCommand2ContinuousInterval
                    .OutdoorSendableJudgeTime = tccLinkEntity.OutdoorSendableJudgeTime
                    .OutdoorCommand1ContinuousInterval = tccLinkEntity.OutdoorCommand1ContinuousInterval
                    .TransmissionProhibitSetting = tccLinkEntity.TransmissionProhibitSetting
                End With
            End If
        End Sub

        ''' <summary>
        ''' 指定された機器に対する制御モードの設定を変更する
        ''' </summary>
        ''' <param name="indoorSetting"></param>
        ''' <param name="outdoorSetting"></param>
        ''' <param name="serverType"></param>
        ''' <remarks></remarks>
        Public Shared Sub ChangeControlMode(ByVal indoorSetting As IndoorSetting, ByVal outdoorSetting As OutdoorSetting, ByVal serverType As ServerTypes)
            ' Adjusts the ControlLink.Mode the unit already has instead of building a new one.
            ' Server types other than Lsv4e are left unchanged.
            Select Case serverType
                Case ServerTypes.Lsv4e
                    ' Dry mode is switched off for multi or custom vertical duct units. Nothing
                    ' here turns it back on, so changing the model type later does not restore it.
                    If True = indoorSetting.IsMulti OrElse True = indoorSetting.IsCustom Then
                        If indoorSetting.ModelType = ModelTypes.VerticalDuct Then
                            indoorSetting.ControlLink.Mode.ModeDry = False
                        End If
                    End If
                    ' With no connected outdoor unit, ModeAuto is left alone. SHRM and SHRMI
                    ' outdoor types turn Auto off, Ice and Other turn it on, and any other unit
                    ' type leaves it as it is.
                    If Nothing IsNot outdoorSetting Then
                        If (indoorSetting.IsMulti = True) Then
                            Select Case outdoorSetting.UnitType
                                Case UnitTypes.SHRM, UnitTypes.SHRMI
                                    indoorSetting.ControlLink.Mode.ModeAuto = False
                                Case UnitTypes.Ice, UnitTypes.Other
                                    indoorSetting.ControlLink.Mode.ModeAuto = True
                            End Select
                        End If
                    End If
            End Select

        End Sub
        ''' <summary>
        ''' 指定された機器に対する制御モードの設定を変更する
        ''' </summary>
        ''' <param name="settings"></param>
        ''' <param name="indoorSetting"></param>
        ''' <remarks></remarks>
        Public Shared Sub ChangeControlMode(ByVal settings As Settings, ByVal indoorSetting As IndoorSetting)
            ' The connected outdoor setting may be Nothing. The core overload handles that case by
            ' skipping the outdoor-based rules.
            Dim outdoorSetting As OutdoorSetting = settings.OutdoorSettings.GetConnectedOutdoorSetting(indoorSetting)
            ChangeControlMode(indoorSetting, outdoorSetting, settings.ServerType)
        End Sub
        ''' <summary>
        ''' 指定された機器に対する制御モードの設定を変更する
        ''' </summary>
        ''' <param name="settings"></param>
        ''' <param name="outdoorSetting"></param>
        ''' <remarks></remarks>
        Public Shared Sub ChangeControlMode(ByVal settings As Settings, ByVal outdoorSetting As OutdoorSetting)
            ' Applies the core overload to every indoor unit in the list, all with the same
            ' outdoor setting and the server type from settings.
            Dim list As List(Of IndoorSetting) = settings.ZoneSetting.GetConnectedIndoorList(outdoorSetting, True) '親機でなくても全てをリストアップするよう変更
            For Each IndoorSetting As IndoorSetting In list
                ChangeControlMode(IndoorSetting, outdoorSetting, settings.ServerType)
            Next
        End Sub

        ''' <summary>
        ''' 接続台数を取得する
        ''' </summary>
        ''' <param name="settings"></param>
        ''' <param name="indoorList"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetIndoorCount(ByVal settings As Settings, ByVal indoorList As List(Of IndoorSetting)) As Integer
            ' Only BACnet in ParentOnly mode counts parent units. For example, five units of which
            ' two are parents count as 2. Every other case returns the full list count.
            Dim count As Integer = 0
            Select Case settings.SystemType
                Case SystemTypes.BACnet
                    If settings.BACnetSetting.IndoorCountType = IndoorCountTypes.ParentOnly Then
                        For Each item As IndoorSetting In indoorList
                            If item.IsParent = True Then
                                count += 1
                            End If
                        Next
                    Else
                        count = indoorList.Count
                    End If
                Case Else
                    count = indoorList.Count
            End Select

            Return count
        End Function

        ''' <summary>
        ''' メニューINDEXからサーバー種別を取得
        ''' </summary>
        ''' <param name="menuIndex"></param>
        ''' <returns></returns>
        ''' <remarks>BACnet設定画面専用</remarks>
        Public Shared Function GetBACnetServerType(ByVal menuIndex As Integer) As ServerTypes
            ' The country comes from the BACnet BMS entry, not from any Settings object. A
            ' menuIndex of 1 selects Stbn08e or Stbn09ul, and any other index selects Stbn10e or
            ' Stbn10ul.
            Dim bms As BmsEntity = New Midarel.Manager.BmsManager().GetBmsEntity(SystemTypes.BACnet)
            ' Country types other than JPN, ASIA and USA return ServerTypes.None. Japan ignores
            ' menuIndex.
            Dim serverType As ServerTypes = ServerTypes.None

            Select Case bms.CountryType
                Case CountryTypes.Japan
                    serverType = ServerTypes.Stbn10
                Case CountryTypes.Other
                    If menuIndex = 1 Then
                        serverType = ServerTypes.Stbn08e
                    Else
                        serverType = ServerTypes.Stbn10e
                    End If
                Case CountryTypes.NorthAmerica
                    If menuIndex = 1 Then
                        serverType = ServerTypes.Stbn09ul
                    Else
                        serverType = ServerTypes.Stbn10ul
                    End If
            End Select

            Return serverType
        End Function

        ''' <summary>
        ''' タッチスクリーンの新システムか確認する
        ''' </summary>
        ''' <param name="settings"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function CheckTouchScreenNewVersion(ByVal settings As Settings) As Boolean
            ' True whenever Options has an entry under MakeVersionKey, whatever version string it
            ' holds.
            Return (Nothing IsNot settings.Options.GetKeyValueEntity(MakeVersionKey))
        End Function

        ''' <summary>
        ''' 機能が設定されていないチャンネルが存在するか？
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>True:機能が設定されていないチャンネルが存在する／False:それ以外</returns>
        ''' <remarks></remarks>
        Public Shared Function HasNoFunctionChannel(ByVal settings As Settings) As Boolean
            ' Returns True as soon as any in-use digital I/O group, checked first, or any pulse
            ' group has an interface with no channel function set. The interface lists come from
            ' iterators that throw InvalidOperationException for unsupported system types when
            ' they are enumerated here.
            For Each relayInterfaces As RelayInterface() In GetUsingDigitalIOInterfaces(settings)
                If HasNoFunctionChannel(relayInterfaces) Then
                    Return True
                End If
            Next

            For Each relayInterfaces As RelayInterface() In GetUsingPulseInterfaces(settings)
                If HasNoFunctionChannel(relayInterfaces) Then
                    Return True
                End If
            Next

            Return False
        End Function
        ''' <summary>
        ''' 指定されたチャンネルの中に機能が設定されていないチャンネルが存在するか？
        ''' </summary>
        ''' <param name="relayInterfaces">リレーチャンネル設定</param>
        ''' <returns>True:機能が設定されていないチャンネルが存在する／False:それ以外</returns>
        ''' <remarks></remarks>
        Private Shared Function HasNoFunctionChannel(ByVal relayInterfaces As RelayInterface()) As Boolean
            For Each relayInterface As RelayInterface In relayInterfaces
                ' Array.TrueForAll returns True for an empty array, so an interface with no
                ' channels counts as having no function. A single channel with a function clears
                ' the whole interface.
                If Array.TrueForAll(relayInterface.Channels, Function(channel As Channel) channel.IOFunction = IOFunctions.None) Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' システム設定からシステム形名Noを取得する
        ''' </summary>
        ''' <param name="systemType">システム種別</param>
        ''' <param name="serverType">サーバー種別</param>
        ''' <param name="throwException">例外をスローする場合はTrue</param>
        ''' <returns>システム形名No</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSystemModelNo(ByVal systemType As SystemTypes, ByVal serverType As ServerTypes, Optional ByVal throwException As Boolean = True) As Integer
            ' Looks up the BMS entity and parses its DefaultModelNo option as an integer. A
            ' missing entity, a missing option or a non-numeric value returns 0 when
            ' throwException is False and raises ArgumentException otherwise. For example, "12"
            ' gives 12. A stored "0" cannot be told apart from a failure.
            Dim entity As BmsEntity = New Midarel.Manager.BmsManager().GetBmsEntity(systemType, serverType)
            If Nothing Is entity Then
                If throwException = False Then
                    Return 0
                Else
                    Throw New ArgumentException("対応するシステム設定が存在しません。")
                End If
            End If
            Dim defaultModelNo As KeyValueEntity = entity.Options.GetKeyValueEntity("DefaultModelNo")
            Dim value As Integer = 0

            If Nothing Is defaultModelNo OrElse Not Integer.TryParse(defaultModelNo.Value, value) Then
                If throwException = False Then
                    Return 0
                Else
                    Throw New ArgumentException("対応するシステム設定にデフォルトのシステム形名Noが存在しません。")
                End If
            End If

            Return value
        End Function

        ''' <summary>
        ''' システム名称の取得
        ''' </summary>
        ''' <param name="systemType">システム種別</param>
        ''' <param name="messageManager">メッセージ管理</param>
        ''' <returns>システム名称</returns>
        ''' <remarks></remarks>
        Public Shared Function GetSystemName(ByVal systemType As SystemTypes, ByVal messageManager As VALRIVIA.Framework.UI.Forms.Control.MessageManager) As String
            ' Maps each system type to a message number in messageManager. TouchScreen0Series and
            ' TouchScreen1Series share the same message. System types not listed, such as
            ' TouchScreen, return an empty string.
            Dim systemName As String = String.Empty
            Select Case systemType
                Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series
                    systemName = messageManager.GetMessage(7)
                Case SystemTypes.TouchScreen128
                    systemName = messageManager.GetMessage(25)
                Case SystemTypes.Compliant
                    systemName = messageManager.GetMessage(8)
                Case SystemTypes.Compliant0Series
                    systemName = messageManager.GetMessage(9)
                Case SystemTypes.Compliant1Series
                    systemName = messageManager.GetMessage(10)
                Case SystemTypes.WebBased
                    systemName = messageManager.GetMessage(11)
                Case SystemTypes.BACnet
                    systemName = messageManager.GetMessage(15)
                Case SystemTypes.ChillerRemote
                    systemName = messageManager.GetMessage(20)
                Case SystemTypes.MultiRemote
                    systemName = messageManager.GetMessage(22)
            End Select

            Return systemName
        End Function

        ''' <summary>
        ''' The order of the returned array sets the serverNo that GetTargetInterfaces uses in
        ''' unique numbers. For TouchScreen0Series outside Japan, the controller comes first,
        ''' followed by the intelligent servers. BACnet, ChillerRemote and MultiRemote return only
        ''' ServerSettings(1), so InitializeServerSetting's two entries must already exist.
        ''' </summary>
        Public Shared Function GetServerSettings(ByVal settings As Settings) As ServerSetting()
            Dim list As New List(Of ServerSetting)
            Select Case settings.SystemType
                Case SystemTypes.TouchScreen0Series
                    list.Add(settings.ControllerSetting)
                    If settings.CountryType <> CountryTypes.Japan Then
                        list.AddRange(settings.IntelligentServerSettings)
                    End If
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    list.Add(settings.ControllerSetting)
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    list.Add(settings.CompliantSetting)
                Case SystemTypes.WebBased
                    ' Without an integration server, only the single web server is used. With one,
                    ' all gateway servers are returned and the web server is left out.
                    If settings.SystemSetting.IntegrationServer = Permissions.NotAllowed Then
                        list.Add(settings.WebServerSetting)
                    Else
                        list.AddRange(settings.GatawayServerSettings)
                    End If
                Case SystemTypes.BACnet, SystemTypes.ChillerRemote, SystemTypes.MultiRemote
                    list.Add(settings.ServerSettings(1))
                Case Else
                    Throw New InvalidOperationException("対応しないシステム種別が指定されました。")
            End Select

            Return list.ToArray
        End Function

        ''' <summary>
        ''' 需要制御用室内機選択を変更する
        ''' </summary>
        ''' <param name="settings">設定モデル</param>
        ''' <param name="targetComboBox">使用するコンボボックスのコントロールオブジェクト</param>
        ''' <remarks></remarks>
        Public Shared Sub ChangeDemandIndoorComboBox(ByVal settings As Settings, ByVal targetComboBox As VALRIVIA.Framework.UI.Forms.Control.BasicComboBox)
            ' Filters the combo box's current items by their numeric Value and assigns the
            ' filtered list back. If the DataSource is not a List of ResourceItem, the loop sees
            ' no items and the box ends up with an empty list.
            Dim itemList As New List(Of VALRIVIA.Framework.Globalization.Localizer.ResourceItem)
            Dim newList As New List(Of VALRIVIA.Framework.Globalization.Localizer.ResourceItem)

            If TypeOf CType(targetComboBox, ComboBox).DataSource Is List(Of VALRIVIA.Framework.Globalization.Localizer.ResourceItem) Then
                itemList = CType(CType(targetComboBox, ComboBox).DataSource, List(Of VALRIVIA.Framework.Globalization.Localizer.ResourceItem))
            End If

            ' The filter reads the current DataSource, so repeated calls can only remove more
            ' items. Items removed by an earlier call are never brought back. Each Value goes
            ' through Convert.ToInt32, so it must be numeric.
            For Each item As VALRIVIA.Framework.Globalization.Localizer.ResourceItem In itemList
                ' Compliant1Series and TouchScreen1Series CT drop 3, 21 and 22. TouchScreen128
                ' drops only 3, and every other system drops 1, 2, 3, 21 and 22. For example,
                ' values 1, 2, 3 and 4 on TouchScreen128 leave 1, 2 and 4.
                If settings.SystemType = SystemTypes.Compliant1Series Then
                    '言語・項目表示のWCリモコンの処理
                    Select Case Convert.ToInt32(item.Value)
                        Case 3, 21, 22
                            Continue For
                    End Select
                ElseIf settings.SystemType = SystemTypes.TouchScreen1Series AndAlso settings.ServerType = ServerTypes.TouchScreenTypeCT Then
                    Select Case Convert.ToInt32(item.Value)
                        Case 3, 21, 22
                            Continue For
                    End Select
                ElseIf settings.SystemType = SystemTypes.TouchScreen128 Then
                    Select Case Convert.ToInt32(item.Value)
                        Case 3
                            Continue For
                    End Select
                Else
                    Select Case Convert.ToInt32(item.Value)
                        Case 1, 2, 3, 21, 22
                            Continue For
                    End Select
                End If

                newList.Add(item)
            Next

            ' A new list object is assigned, so the combo box rebinds instead of seeing edits to
            ' the old list.
            CType(targetComboBox, ComboBox).DataSource = newList
        End Sub

        ''' <summary>
        ''' タッチスクリーンCTか判定する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>対象の場合はTrueを返す</returns>
        ''' <remarks></remarks>
        Public Shared Function IsTouchScreenCT(ByVal settings As Settings) As Boolean
            ' TouchScreen128 counts as CT regardless of ServerType. TouchScreen1Series needs
            ' ServerType TouchScreenTypeCT.
            If (settings.SystemType = SystemTypes.TouchScreen1Series AndAlso settings.ServerType = ServerTypes.TouchScreenTypeCT) _
            OrElse (settings.SystemType = SystemTypes.TouchScreen128) Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' タッチスクリーン１系列以降の機器か判定する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>対象の場合はTrueを返す</returns>
        ''' <remarks></remarks>
        Public Shared Function IsTouchScreen1SeriesOrLater(ByVal settings As Settings) As Boolean
            ' Of the four touch screen types, only TouchScreen1Series and TouchScreen128 pass.
            If True = IsTouchScreen(settings) _
            AndAlso settings.SystemType <> SystemTypes.TouchScreen _
            AndAlso settings.SystemType <> SystemTypes.TouchScreen0Series Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' タッチスクリーンか判定する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>対象の場合はTrueを返す</returns>
        ''' <remarks></remarks>
        Public Shared Function IsTouchScreen(ByVal settings As Settings) As Boolean
            ' True for exactly the four touch screen system types listed.
            If settings.SystemType = SystemTypes.TouchScreen _
            OrElse settings.SystemType = SystemTypes.TouchScreen0Series _
            OrElse settings.SystemType = SystemTypes.TouchScreen1Series _
            OrElse settings.SystemType = SystemTypes.TouchScreen128 Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' 日本向けタッチスクリーンか判定する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>対象の場合はTrueを返す</returns>
        ''' <remarks></remarks>
        Public Shared Function IsTouchScreenJapan(ByVal settings As Settings) As Boolean
            ' Only the 0 and 1 series count. TouchScreen128 is never treated as a Japanese touch
            ' screen, even when the country is Japan.
            If settings.SystemType = SystemTypes.TouchScreen0Series _
            OrElse settings.SystemType = SystemTypes.TouchScreen1Series Then
                If settings.CountryType = CountryTypes.Japan Then Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' 内蔵DIOのマージ済みデータ
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>リレー出力</returns>
        ''' <remarks></remarks>
        Private Shared Function MergeBuildInDigitalIO(ByVal settings As Settings) As RelayInterface
            ' Concatenates the channels of every built-in interface, in interface order, into one
            ' RelayInterface. HasNoFunctionChannel therefore flags the built-in I/O only when
            ' every built-in channel lacks a function. The Channel objects themselves are shared,
            ' not copied.
            Dim channnels As New List(Of Channel)
            For Each intface As RelayInterface In settings.ControllerBuildInSetting.IOInterface
                channnels.AddRange(intface.Channels)
            Next
            Return New RelayInterface With {.Channels = channnels.ToArray}
        End Function
        ''' <summary>
        ''' 配列からlength分の要素を取得し、新しい配列を返す
        ''' </summary>
        ''' <param name="source">取得元</param>
        ''' <param name="length">サイズ</param>
        ''' <returns>配列</returns>
        ''' <remarks></remarks>
        Private Shared Function ArrayTake(Of T)(ByVal source As T(), ByVal length As Integer) As T()
            ' Copies the first length elements into a new array. The copy is shallow, so elements
            ' that are objects are shared with source. A length of 0 gives an empty array, and a
            ' length longer than source makes Array.Copy throw ArgumentException.
            Dim dest As T() = New T(length - 1) {}

            Array.Copy(source, dest, length)

            Return dest
        End Function

        ''' <summary>
        ''' 使用機器顧客機器番号の自動採番
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <param name="equipment"></param>
        ''' <remarks></remarks>
        Public Shared Sub NumberingObjectSerialNo(ByVal settings As Settings, ByVal equipment As EquipmentEntity)
            ' Resizes each outdoor unit's serial list to its number of combined models, treating
            ' zero models as one. For example, with 3 models, a list of 1 gains 2 new numbers, and
            ' a list of 5 loses indexes 4 and 3. Removed numbers do not lower the counter.
            For Each outdoorSetting As OutdoorSetting In settings.OutdoorSettings
                Dim capacity As OutdoorCapacity = equipment.GetOutdoorCapacity(CType(outdoorSetting.UnitType, Integer), outdoorSetting.CapacityNo)
                Dim serialLength As Integer = If(capacity.CombinedModel.Count = 0, 1, capacity.CombinedModel.Count)

                If outdoorSetting.ObjectSerialNoList.Count = 0 Then
                    For no As Integer = 1 To serialLength
                        outdoorSetting.ObjectSerialNoList.Add(GetFreeObjectSerialNo(settings))
                    Next
                ElseIf serialLength > outdoorSetting.ObjectSerialNoList.Count Then
                    For no As Integer = outdoorSetting.ObjectSerialNoList.Count + 1 To serialLength
                        outdoorSetting.ObjectSerialNoList.Add(GetFreeObjectSerialNo(settings))
                    Next
                ElseIf serialLength < outdoorSetting.ObjectSerialNoList.Count Then
                    ' Steps down from the last index, so each RemoveAt leaves the lower indexes
                    ' still valid and the earliest numbers are kept.
                    For No As Integer = outdoorSetting.ObjectSerialNoList.Count - 1 To serialLength Step -1
                        outdoorSetting.ObjectSerialNoList.RemoveAt(No)
                    Next
                End If
            Next

            ' Only indoor units still at 0 get a number, so existing numbers are never reassigned.
            For Each indoorSetting As IndoorSetting In settings.ZoneSetting.GetIndoorList
                If indoorSetting.ObjectSerialNo = 0 Then
                    indoorSetting.ObjectSerialNo = GetFreeObjectSerialNo(settings)
                End If
            Next
        End Sub

        ''' <summary>
        ''' 空き番号を取得する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>使用機器顧客機器番号の番号</returns>
        ''' <remarks></remarks>
        Private Shared Function GetFreeObjectSerialNo(ByVal settings As Settings) As Integer
            ' Below the maximum, the method bumps LastObjectSerialNo and returns it without
            ' checking whether it is in use. Once the counter reaches the maximum, it stays there,
            ' and each call instead scans 1 to the maximum for the lowest number no unit holds,
            ' returning 0 when every number is taken.
            Dim MaxObjectSerialNo = ConstUtility.GetMaxObjectSerialNo()
            If settings.OptionSetting.LastObjectSerialNo < MaxObjectSerialNo Then
                settings.OptionSetting.LastObjectSerialNo += 1
                Return settings.OptionSetting.LastObjectSerialNo
            Else
                Dim list As New List(Of Integer)
                For Each outdoorSetting As OutdoorSetting In settings.OutdoorSettings
                    If outdoorSetting.ObjectSerialNoList.Count > 0 Then
                        list.AddRange(outdoorSetting.ObjectSerialNoList)
                    End If
                Next
                For Each indoorSetting As IndoorSetting In settings.ZoneSetting.GetIndoorList
                    ' Indoor units at 0 have no number yet and are not counted as using one.
                    If indoorSetting.ObjectSerialNo > 0 Then
                        list.Add(indoorSetting.ObjectSerialNo)
                    End If
                Next
                For No As Integer = 1 To MaxObjectSerialNo
                    If Not list.Contains(No) Then
                        Return No
                    End If
                Next
            End If

            Return 0
        End Function

        ''' <summary>
        ''' 対象インターフェースの情報を取得する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <param name="targetIO">対象とするインターフェース情報</param>
        ''' <returns>対象インターフェースの情報</returns>
        ''' <remarks></remarks>
        Public Shared Iterator Function GetTargetInterfaces(ByVal settings As Settings, ByVal targetIO As IOFunctions) As IEnumerable(Of InterfaceDetail)
            ' Lazily yields every channel whose function equals targetIO. Nothing, including
            ' GetServerSettings and its exception, runs until the result is enumerated.
            ' TouchScreen128 first yields its built-in channels, the pulse ones for PowerMeter and
            ' the digital ones otherwise, typed ControllerIO and left with ServerNo 0.
            If settings.SystemType = SystemTypes.TouchScreen128 Then
                Dim buildInInterfaces As IEnumerable(Of InterfaceDetail)
                If targetIO = IOFunctions.PowerMeter Then
                    buildInInterfaces = GetTargetInterfaces(settings.ControllerBuildInSetting.IOInterfacePulse, settings.ControllerBuildInSetting.IOInterfacePulse.Length, targetIO)
                Else
                    buildInInterfaces = GetTargetInterfaces(settings.ControllerBuildInSetting.IOInterface, settings.ControllerBuildInSetting.IOInterface.Length, targetIO)
                End If
                For Each interfaceDetail As InterfaceDetail In buildInInterfaces
                    interfaceDetail.Type = IFFunctions.ControllerIO
                    interfaceDetail.UniqueNo = settings.GetInterfaceUniqueNo(0, interfaceDetail.InterfaceNo, interfaceDetail.ChannelNo, interfaceDetail.Type)
                    Yield interfaceDetail
                Next
            End If

            ' serverNo is the position in the GetServerSettings array, not a number stored in the
            ' ServerSetting itself.
            Dim serverSettings As ServerSetting() = GetServerSettings(settings)
            For serverNo As Integer = 0 To serverSettings.Length - 1
                Dim serverSetting As ServerSetting = serverSettings(serverNo)
                Dim targetInterfaces As IEnumerable(Of InterfaceDetail)
                If targetIO = IOFunctions.PowerMeter Then
                    ' In Japan, the 0 and 1 series read the controller's built-in pulse interfaces
                    ' but take the count from each server's PulseCount. All other cases use the
                    ' server's own pulse interfaces.
                    If settings.CountryType = CountryTypes.Japan Then
                        If settings.SystemType = SystemTypes.TouchScreen0Series OrElse settings.SystemType = SystemTypes.TouchScreen1Series Then
                            targetInterfaces = GetTargetInterfaces(settings.ControllerBuildInSetting.PulseInterface, serverSetting.PulseCount, targetIO)
                        Else
                            targetInterfaces = GetTargetInterfaces(serverSetting.PulseInterface, serverSetting.PulseCount, targetIO)
                        End If
                    Else
                        targetInterfaces = GetTargetInterfaces(serverSetting.PulseInterface, serverSetting.PulseCount, targetIO)
                    End If
                Else
                    targetInterfaces = GetTargetInterfaces(serverSetting.DigitalIOInterface, serverSetting.DigitalIOCount, targetIO)
                End If
                ' PowerMeter channels are typed as Pulse, and every other function is typed as
                ' DigitalIO.
                Dim type As IFFunctions = If(targetIO = IOFunctions.PowerMeter, IFFunctions.Pulse, IFFunctions.DigitalIO)

                For Each interfaceDetail As InterfaceDetail In targetInterfaces
                    interfaceDetail.ServerNo = serverNo
                    interfaceDetail.Type = type
                    If settings.SystemType = SystemTypes.WebBased Then
                        ' Packs 4 interfaces per server and 8 channels per interface, numbered
                        ' from 1. For example, server 1, interface 2, channel 3 gives
                        ' (1*4+2)*8+3+1 = 52.
                        interfaceDetail.UniqueNo = (serverNo * 4 + interfaceDetail.InterfaceNo) * 8 + interfaceDetail.ChannelNo + 1
                    Else
                        ' All other system types leave the numbering to
                        ' Settings.GetInterfaceUniqueNo, with the same server, interface, channel
                        ' and type.
                        interfaceDetail.UniqueNo = settings.GetInterfaceUniqueNo(serverNo, interfaceDetail.InterfaceNo, interfaceDetail.ChannelNo, type)
                    End If
                    Yield interfaceDetail
                Next
            Next
        End Function

        ''' <summary>
        ''' 対象インターフェースの情報を取得する
        ''' </summary>
        ''' <param name="interfaces">チャンネル情報</param>
        ''' <param name="length">I/Fの枚数</param>
        ''' <param name="targetIO">対象とするインターフェース情報</param>
        ''' <returns>対象インターフェースの情報</returns>
        ''' <remarks></remarks>
        Private Shared Iterator Function GetTargetInterfaces(ByVal interfaces As RelayInterface(), ByVal length As Integer, ByVal targetIO As IOFunctions) As IEnumerable(Of InterfaceDetail)
            ' Scans only the first length interfaces. A length larger than the array raises
            ' IndexOutOfRangeException during enumeration. ServerNo starts at 0, and the public
            ' overload overwrites it for server interfaces.
            For interfaceNo As Integer = 0 To length - 1
                Dim ioInterface As RelayInterface = interfaces(interfaceNo)
                For channelNo As Integer = 0 To ioInterface.Channels.Length - 1
                    Dim channel As Channel = ioInterface.Channels(channelNo)
                    If channel.IOFunction = targetIO Then
                        Yield New InterfaceDetail With {.ServerNo = 0, .InterfaceNo = interfaceNo, .ChannelNo = channelNo, .RelayInterface = ioInterface, .Channel = channel}
                    End If
                Next
            Next
        End Function

        ''' <summary>
        ''' 使用中DIOインターフェースのチャンネル情報を取得する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>使用中DIOインターフェースのチャンネル情報</returns>
        ''' <remarks></remarks>
        Private Shared Iterator Function GetUsingDigitalIOInterfaces(ByVal settings As Settings) As IEnumerable(Of RelayInterface())
            ' Yields one array per group of in-use digital I/O interfaces. For TouchScreen0Series
            ' in Japan, the groups are the merged built-in channels when allowed, then the first
            ' IOKitCount kits. Outside Japan, each intelligent server's first DigitalIOCount
            ' interfaces form a group. GetRange throws if IOKitCount exceeds the kits that exist.
            Select Case settings.SystemType
                Case SystemTypes.TouchScreen0Series
                    If settings.CountryType = CountryTypes.Japan Then
                        If settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                            Yield New RelayInterface() {MergeBuildInDigitalIO(settings)}
                        End If
                        ' ConvertAll casts each IOKitInterface to RelayInterface, so kits are
                        ' checked like any other relay interface.
                        Yield settings.IOKitSettings.GetRange(0, settings.SystemSetting.IOKitCount).ConvertAll(Of RelayInterface)(Function(ioKid As IOKitInterface) CType(ioKid, RelayInterface)).ToArray
                    Else
                        For Each serverSetting As ServerSetting In settings.IntelligentServerSettings
                            Yield ArrayTake(serverSetting.DigitalIOInterface, serverSetting.DigitalIOCount)
                        Next
                    End If
                ' These series yield up to three groups: built-in I/O when allowed, the kits, and
                ' the controller's own digital I/O.
                Case SystemTypes.TouchScreen1Series, SystemTypes.TouchScreen128
                    If settings.SystemSetting.ControllerBuiltInIO = Permissions.Allowed Then
                        Yield New RelayInterface() {MergeBuildInDigitalIO(settings)}
                    End If
                    Yield settings.IOKitSettings.GetRange(0, settings.SystemSetting.IOKitCount).ConvertAll(Of RelayInterface)(Function(ioKid As IOKitInterface) CType(ioKid, RelayInterface)).ToArray
                    Yield ArrayTake(settings.ControllerSetting.DigitalIOInterface, settings.ControllerSetting.DigitalIOCount)
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    Yield ArrayTake(settings.CompliantSetting.DigitalIOInterface, settings.CompliantSetting.DigitalIOCount)
                Case SystemTypes.WebBased
                    If settings.SystemSetting.IntegrationServer = Permissions.Allowed Then
                        For Each serverSetting As ServerSetting In settings.GatawayServerSettings
                            Yield ArrayTake(serverSetting.DigitalIOInterface, serverSetting.DigitalIOCount)
                        Next
                    Else
                        Yield ArrayTake(settings.WebServerSetting.DigitalIOInterface, settings.WebServerSetting.DigitalIOCount)
                    End If
                Case SystemTypes.BACnet
                    ' Server index 0 is skipped, and GatewayCount entries are taken starting at
                    ' index 1. GetRange throws ArgumentException when 1 plus GatewayCount exceeds
                    ' the list count.
                    For Each serverSetting As ServerSetting In settings.ServerSettings.GetRange(1, settings.SystemSetting.GatewayCount)
                        Yield ArrayTake(serverSetting.DigitalIOInterface, serverSetting.DigitalIOCount)
                    Next
                Case Else
                    ' Because this is an iterator, the exception is raised when the caller first
                    ' enumerates, not when the method is called.
                    Throw New InvalidOperationException("対応しないシステム種別が指定されました。")
            End Select
        End Function

        ''' <summary>
        ''' 使用中パルスインターフェースのチャンネル情報を取得する
        ''' </summary>
        ''' <param name="settings">設定情報</param>
        ''' <returns>使用中パルスインターフェースのチャンネル情報</returns>
        ''' <remarks></remarks>
        Private Shared Iterator Function GetUsingPulseInterfaces(ByVal settings As Settings) As IEnumerable(Of RelayInterface())
            ' Yields one array per server entry. In Japan, each entry yields the controller's
            ' built-in pulse interfaces sized by that server's PulseCount, so the same built-in
            ' array can be checked once per server.
            Select Case settings.SystemType
                Case SystemTypes.TouchScreen0Series, SystemTypes.TouchScreen1Series
                    For Each serverSetting As ServerSetting In settings.ServerSettings
                        If settings.CountryType = CountryTypes.Japan Then
                            Yield ArrayTake(settings.ControllerBuildInSetting.PulseInterface, serverSetting.PulseCount)
                        Else
                            Yield ArrayTake(serverSetting.PulseInterface, serverSetting.PulseCount)
                        End If
                    Next
                ' TouchScreen128 always uses each server's own pulse interfaces, whatever the
                ' country.
                Case SystemTypes.TouchScreen128
                    For Each serverSetting As ServerSetting In settings.ServerSettings
                        Yield ArrayTake(serverSetting.PulseInterface, serverSetting.PulseCount)
                    Next
                Case SystemTypes.Compliant, SystemTypes.Compliant0Series, SystemTypes.Compliant1Series
                    Yield ArrayTake(settings.CompliantSetting.PulseInterface, settings.CompliantSetting.PulseCount)
                Case SystemTypes.WebBased
                    If settings.SystemSetting.IntegrationServer = Permissions.Allowed Then
                        For Each serverSetting As ServerSetting In settings.GatawayServerSettings
                            Yield ArrayTake(serverSetting.PulseInterface, serverSetting.PulseCount)
                        Next
                    Else
                        Yield ArrayTake(settings.WebServerSetting.PulseInterface, settings.WebServerSetting.PulseCount)
                    End If
                Case SystemTypes.BACnet
                    ' Uses the same server range as the digital I/O case: GatewayCount entries
                    ' starting after index 0.
                    For Each serverSetting As ServerSetting In settings.ServerSettings.GetRange(1, settings.SystemSetting.GatewayCount)
                        Yield ArrayTake(serverSetting.PulseInterface, serverSetting.PulseCount)
                    Next
                Case Else
                    Throw New InvalidOperationException("対応しないシステム種別が指定されました。")
            End Select
        End Function
    End Class
End Namespace
