Imports Midarel.Entity
Imports Midarel.Manager
Imports VALRIVIA.Framework.Serialization

''' <summary>
''' The data-model jobs of 008: the settings file, the equipment catalogue, the BMS definitions and
''' the site-server schedule rules.
''' </summary>
Public Class MidarelEntityTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of this class for each test, so every test gets its own
    ''' MidarelTestData object.
    ''' </summary>
    Private ReadOnly _data As New MidarelTestData()

    ''' <summary>
    ''' xUnit calls Dispose after each test, which hands clean-up on to the test data object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _data.Dispose()
    End Sub

    ''' <summary>
    ''' Sets one distinct value in each part of Settings that AssertSameSettings checks, so a
    ''' serializer or clone that drops or resets any part makes a test fail.
    ''' </summary>
    Private Shared Function NewSettings() As Settings
        Dim settings As New Settings(SystemTypes.TouchScreen0Series) With {.CountryType = CountryTypes.NorthAmerica}
        settings.SystemSetting.BuildingName = "Tower"
        settings.SystemSetting.IOKitCount = 1
        settings.SystemSetting.CentralID = CentralIDType.UniqueId
        settings.SystemSetting.MonthlyMeterReadings.Add(New MonthlyMeterReadingEntity() With {.YearMonth = New Date(2016, 2, 1), .FirstDay = 10, .SecondDay = 25})
        settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity() With {.No = 1, .Name = "1F"})
        settings.IOKitSettings.Add(New IOKitInterface(8, SignalLogics.Positive) With {.IPAddress = "127.0.0.1"})
        ' Writes into the built-in IO interfaces that the Settings constructor already holds, so
        ' interface 1 and its channel 0 must exist without being added here.
        settings.ControllerBuildInSetting.IOInterface(1).Channels(0).IOFunction = IOFunctions.FireAlarm

        Dim floor As New ZoneComposite("1F")
        Dim indoor As New IndoorSetting() With {.UnitName = "Room 101"}
        ' ServerNo and ChannelNo are the keys AssertSameSettings later uses to look this entry up;
        ' Level is set but not checked.
        indoor.ControlLink.FireAlarm.Add(New ControlInputEntity() With {.ServerNo = 0, .ChannelNo = 3, .Level = 1})
        indoor.ControlLink.Mode.ModeCool = True
        indoor.ControlLink.AtwMode.Zone1ControlTempMAX = 55
        ' AssertSameSettings looks this entry up by ServerNo -1, InterfaceNo 1 and ChannelNo 2, so
        ' a negative key has to survive the round trip for DemandAlarm 3 to be found.
        indoor.DemandAlarmSetting.Add(New DemandAlarmEntity() With {.ServerNo = -1, .InterfaceNo = 1, .ChannelNo = 2, .DemandAlarm = 3})
        ' The indoor unit sits inside the floor, one level below ZoneSetting, so GetIndoorList has
        ' to search nested zones to find it.
        floor.Add(indoor)
        settings.ZoneSetting.Add(floor)

        settings.ControlCommunicationSetting.Links.Add(New ControlLinkEntity() With {.No = 1, .IPAddress = "127.0.0.1", .IOFunction = IOFunctions.Demand})
        settings.ControlCommunicationSetting.Priorites.Add(New ControlPriorityEntity() With {.Objects = ControlPriorityObjects.Demand, .Priority = 8})
        settings.BACnetSetting.DeviceInstanceNumber = DeviceInstanceNumberTypes.UserSetting
        settings.PeakCutSetting.ElectricEnergyThreshold2 = 120
        Return settings
    End Function

    ''' <summary>
    ''' Most checks compare actual with the fixed values set in NewSettings; only the pulse
    ''' interface count, which NewSettings leaves at its constructor default, is taken from
    ''' expected.
    ''' </summary>
    Private Shared Sub AssertSameSettings(ByVal expected As Settings, ByVal actual As Settings)
        Assert.Equal(SystemTypes.TouchScreen0Series, actual.SystemType)
        Assert.Equal(CountryTypes.NorthAmerica, actual.CountryType)
        Assert.Equal(CentralIDType.UniqueId, actual.SystemSetting.CentralID)
        Assert.Equal(1, actual.SystemSetting.IOKitCount)
        Assert.Equal(25, actual.SystemSetting.MonthlyMeterReadings.Single().SecondDay)
        Assert.Equal("1F", actual.ZoneNameSetting.FloorNames.Single().Name)
        Assert.Equal("127.0.0.1", actual.IOKitSettings.Single().IPAddress)
        Assert.Equal(IOFunctions.FireAlarm, actual.ControllerBuildInSetting.IOInterface(1).Channels(0).IOFunction)
        Assert.Equal(expected.ControllerBuildInSetting.PulseInterface.Length, actual.ControllerBuildInSetting.PulseInterface.Length)

        ' Single fails if the indoor unit is lost or duplicated, not only if its fields differ.
        Dim indoor As IndoorSetting = actual.ZoneSetting.GetIndoorList().Single()
        Assert.Equal("Room 101", indoor.UnitName)
        ' GetEntity is given a probe that holds only key fields, and the assertion reads the
        ' stored entry it finds.
        Assert.Equal(3, indoor.ControlLink.FireAlarm.GetEntity(New ControlInputEntity() With {.ServerNo = 0, .ChannelNo = 3}).ChannelNo)
        Assert.True(indoor.ControlLink.Mode.ModeCool)
        Assert.Equal(55, indoor.ControlLink.AtwMode.Zone1ControlTempMAX)
        ' DemandAlarm is not in the probe, so the 3 read here can only come from the stored entry.
        Assert.Equal(3, indoor.DemandAlarmSetting.GetEntity(New DemandAlarmEntity() With {.ServerNo = -1, .InterfaceNo = 1, .ChannelNo = 2}).DemandAlarm)

        ' Links are found by No alone and Priorites by Objects alone, so the address and the
        ' priority 8 come from the stored entries.
        Assert.Equal("127.0.0.1", actual.ControlCommunicationSetting.Links.GetEntity(New ControlLinkEntity() With {.No = 1}).IPAddress)
        Assert.Equal(8, actual.ControlCommunicationSetting.Priorites.GetEntity(New ControlPriorityEntity() With {.Objects = ControlPriorityObjects.Demand}).Priority)
        Assert.Equal(DeviceInstanceNumberTypes.UserSetting, actual.BACnetSetting.DeviceInstanceNumber)
        Assert.Equal(120, actual.PeakCutSetting.ElectricEnergyThreshold2)
    End Sub

    <Fact>
    Public Sub SettingsFileIsWrittenAndReadBackThroughXmlFileSerializer()
        Dim settings As Settings = NewSettings()
        ' WorkPath gives a file path inside this test's own work directory.
        Dim path As String = _data.WorkPath("settings.xml")
        Dim serializer As New XmlFileSerializer(Of Settings)()

        ' Serialize writes the file and Deserialize builds a new Settings from it, so
        ' AssertSameSettings sees only what went through the XML.
        serializer.Serialize(path, settings)
        AssertSameSettings(settings, serializer.Deserialize(path))
    End Sub

    <Fact>
    Public Sub SettingsCloneKeepsEveryPartAndSharesNone()
        Dim settings As Settings = NewSettings()
        Dim copy As Settings = settings.Clone()

        AssertSameSettings(settings, copy)
        ' After the content check, one nested zone value and one built-in channel value are
        ' changed in the copy; the source keeping 55 and FireAlarm shows that neither part is
        ' shared.
        copy.ZoneSetting.GetIndoorList().Single().ControlLink.AtwMode.Zone1ControlTempMAX = 40
        copy.ControllerBuildInSetting.IOInterface(1).Channels(0).IOFunction = IOFunctions.None
        Assert.Equal(55, settings.ZoneSetting.GetIndoorList().Single().ControlLink.AtwMode.Zone1ControlTempMAX)
        Assert.Equal(IOFunctions.FireAlarm, settings.ControllerBuildInSetting.IOInterface(1).Channels(0).IOFunction)
    End Sub

    <Fact>
    Public Sub EquipmentCatalogueIsQueriedByModelCapacityAndHorsePower()
        ' Single requires the test catalogue file to hold exactly one equipment entry; all the
        ' expected names and numbers below are fixed by that file.
        Dim catalog As EquipmentEntity = New XmlFileSerializer(Of EquipmentCollection)().Deserialize(MidarelTestData.DataPath("Equipment.xml")).Items.Single()

        Assert.Equal("MMY-100", catalog.GetOutdoorCapacity(2, 3).Name)
        Assert.Equal(10.0, catalog.GetOutdoorCapacityHp(2, "MMY-100"))
        Assert.Equal({"MMY-080C"}, catalog.GetOutdoorSetCollection(2, 8.0, True).Select(Function(x) x.Name))
        ' An outdoor model number with no entry gives Nothing rather than an exception.
        Assert.Null(catalog.GetOutdoorModel(7))
        Assert.Equal({"MMU-AP0071", "GENERAL-01"}, catalog.GetIndoorCapacityCollection(UnitTypes.SMMS, 1).Select(Function(x) x.Name))
        ' Adding Permissions.Allowed narrows the same query from two capacities to one.
        Assert.Equal({"GENERAL-01"}, catalog.GetIndoorCapacityCollection(UnitTypes.SMMS, 1, Permissions.Allowed).Select(Function(x) x.Name))
        Assert.Equal(11, catalog.GetIndoorCapacity(1, 11).No)

        ' A clone is an equal catalogue, and capacities equal by content.
        Dim copy As EquipmentEntity = catalog.Clone()
        ' Equals compares content here, since the clone is a separate object.
        Assert.True(copy.Equals(catalog))
        ' Assert.Equal uses the capacity type's own equality, so two distinct objects with the
        ' same content pass.
        Assert.Equal(catalog.GetOutdoorCapacity(2, 1), copy.GetOutdoorCapacity(2, 1))
    End Sub

    <Fact>
    Public Sub BmsDefinitionsAreFoundBySystemAndServerType()
        Dim manager As New BmsManager()
        ' With only a system type, GetBmsEntity returns the web-server entry, although this system
        ' has two entries, as GetBmsCollection shows below; passing ServerTypes.Gateway picks the
        ' other one.
        Dim entity As BmsEntity = manager.GetBmsEntity(SystemTypes.TouchScreen)
        Assert.Equal(ServerTypes.WebServer, entity.ServerType)
        Assert.Equal({"1-1", "1-2"}, entity.DefaultAddress.ToArray())
        Assert.Equal({UnitTypes.SMMS, UnitTypes.SHRM}, entity.ConnectableIndoorUnit.ToArray())
        Assert.Equal(64, manager.GetBmsEntity(SystemTypes.TouchScreen, ServerTypes.Gateway).MaximumIndoorCount)
        Assert.Equal(2, manager.GetBmsCollection(SystemTypes.TouchScreen).Items.Count)
        ' A system type with no definition gives Nothing.
        Assert.Null(manager.GetBmsEntity(SystemTypes.Modbus))

        ' The template path of the BMS entry leads to the templates.
        Assert.NotNull(New TemplateManager().Load(SystemTypes.TouchScreen).GetTemplate("Log"))
    End Sub

    <Fact>
    Public Sub ServerScheduleRulesBlockProhibitedTimesAndRunBackupAndDownloadOnTheirSchedule()
        Dim server As New ServerEntity("ts")
        ' Only slot 1 is set; slot 0 keeps its default time, which the next comment takes as
        ' 00:00.
        server.ProhibitedTime(1) = "03:00"
        ' Slot 0 ("00:00") blocks 23:50 to 00:10 and slot 1 blocks 02:30 to 03:30.
        Const margins As String = "10-10,30-30"
        ' 23:55 is blocked only if slot 0's window runs back across midnight into the previous
        ' evening.
        Assert.True(server.IsProhibitedTime(margins, "23:55"))
        ' 03:30, the window's last minute, is still blocked, so the end is inclusive, and 03:31 is
        ' the first free minute.
        Assert.True(server.IsProhibitedTime(margins, "03:30"))
        Assert.False(server.IsProhibitedTime(margins, "03:31"))

        ' The default 00:00 schedules move out of the first window to 00:11; as that is before
        ' the daily report, the monthly day moves on (31 wraps to 1).
        server.SetDefaultSchedule(margins)
        Assert.Equal("00:11", server.BackupSchedule(0).ToString())
        ' Index 2 holds the monthly day and index 1 the weekly day, as the Weekly and Monthly
        ' cases below use them.
        Assert.Equal(1, server.DownloadSchedule(2).No)
        ' Backup runs only at its exact scheduled minute: 00:11 passes and 00:12 on the same day
        ' does not.
        Assert.True(server.IsBackupRunnable(New Date(2016, 1, 5, 0, 11, 0)))
        Assert.False(server.IsBackupRunnable(New Date(2016, 1, 5, 0, 12, 0)))

        ' Weekly runs on the schedule's day of week; monthly day 31 runs on the 30th of April.
        server.DownloadScheduling = Scheduling.Weekly
        ' No takes a DayOfWeek value here; the first date below is a Tuesday and the second is the
        ' following Wednesday at the same minute.
        server.DownloadSchedule(1).No = DayOfWeek.Tuesday
        Assert.True(server.IsDownloadRunnable(New Date(2016, 1, 5, 0, 11, 0)))
        Assert.False(server.IsDownloadRunnable(New Date(2016, 1, 6, 0, 11, 0)))
        server.DownloadScheduling = Scheduling.Monthly
        server.DownloadSchedule(2).No = 31
        ' Only the month's last day runs; the day before it does not.
        Assert.True(server.IsDownloadRunnable(New Date(2016, 4, 30, 0, 11, 0)))
        Assert.False(server.IsDownloadRunnable(New Date(2016, 4, 29, 0, 11, 0)))
    End Sub

    <Fact>
    Public Sub ProhibitedWindowThatCrossesMidnightBlocksTimesShortlyAfterIt()
        Dim server As New ServerEntity("ts")
        ' Slot 0 ("23:55") with "10-10" blocks 23:45 to 00:05 of the next day.
        server.ProhibitedTime(0) = "23:55"
        ' 00:02 is blocked only if the window's end wraps past midnight instead of being compared
        ' as a plain time that comes before 23:45.
        Assert.True(server.IsProhibitedTime("10-10", "00:02"))
        Assert.False(server.IsProhibitedTime("10-10", "00:06"))

        ' The default 00:00 schedules move out of that window to 00:06.
        server.SetDefaultSchedule("10-10")
        ' 00:06 is the first minute after the window's end of 00:05, the same one-minute step as
        ' in the other schedule test.
        Assert.Equal("00:06", server.BackupSchedule(0).ToString())
    End Sub

    <Fact>
    Public Sub UnitBranchAndReturnSettingOfOneAreReadBackFromTheSettingsFile()
        ' Branch and ReturnSetting are set only here, not in NewSettings, so this test alone
        ' covers them in the XML round trip.
        Dim settings As Settings = NewSettings()
        Dim indoor As IndoorSetting = settings.ZoneSetting.GetIndoorList().Single()
        indoor.Branch = 1
        indoor.ReturnSetting = 1
        ' NewSettings adds no outdoor unit itself, so Single below finds the one added here.
        settings.OutdoorSettings.Add(New OutdoorSetting() With {.No = 1, .Branch = 1})
        Dim path As String = _data.WorkPath("settings.xml")
        Dim serializer As New XmlFileSerializer(Of Settings)()

        serializer.Serialize(path, settings)
        Dim actual As Settings = serializer.Deserialize(path)
        Assert.Equal(1, actual.ZoneSetting.GetIndoorList().Single().Branch)
        Assert.Equal(1, actual.ZoneSetting.GetIndoorList().Single().ReturnSetting)
        Assert.Equal(1, actual.OutdoorSettings.Single().Branch)
    End Sub

    <Fact>
    Public Sub IndoorSettingsAddToTheZoneAndClearOnlyTheirOwnEntries()
        ' The zone tree starts with one floor, so the order of Children after Add shows where
        ' IndoorSettings puts the unit.
        Dim settings As New Settings(SystemTypes.TouchScreen0Series)
        Dim floor As New ZoneComposite("1F")
        settings.ZoneSetting.Add(floor)
        Dim indoor As New IndoorSetting() With {.UnitName = "Room 101"}

        ' Adding through IndoorSettings puts the unit at the top level of ZoneSetting, after the
        ' floor and not inside it.
        settings.IndoorSettings.Add(indoor)
        ' Assert.Equal compares the arrays element by element in order, so both membership and
        ' position count.
        Assert.Equal(New ZoneComponent() {floor, indoor}, settings.ZoneSetting.Children)

        ' Clear removes the indoor unit and keeps the floor, and IndoorSettings itself then reads
        ' as empty.
        settings.IndoorSettings.Clear()
        Assert.Equal(New ZoneComponent() {floor}, settings.ZoneSetting.Children)
        Assert.Empty(settings.IndoorSettings)
    End Sub

    <Fact>
    Public Sub HumidifierEqualsItsCloneByTheCapacityRanksItHolds()
        Dim humidifier As New HumidifierEntity() With {.No = 1, .Name = "HUM-1"}
        humidifier.CapacityRank.Add("071")
        Dim copy As HumidifierEntity = humidifier.Clone()

        ' The = operator compares content, the capacity ranks included.
        Assert.True(copy = humidifier)
        copy.CapacityRank.Add("090")
        ' If the clone shared the rank list with the source, adding to it would change both and
        ' they would stay equal; the inequality shows the list was copied.
        Assert.True(copy <> humidifier)
    End Sub

    <Fact>
    Public Sub IndoorCapacityEqualsItsCloneButNotOneOfAnotherManufacturer()
        Dim capacity As New IndoorCapacity() With {.No = 11, .Name = "MMU-AP0071", .CapacityRank = "071", .Manufacturer = "T"}
        capacity.CombinedModel.Add("MMU-AP0071")
        capacity.OperationMode.Add("Cool")
        Dim copy As IndoorCapacity = capacity.Clone()

        Assert.True(copy = capacity)
        ' Manufacturer takes part in equality: the combined models and operation modes still
        ' match, yet the copy differs once only the manufacturer changes.
        copy.Manufacturer = "U"
        Assert.True(copy <> capacity)
    End Sub

    <Fact>
    Public Sub RemoteControllerEqualsItsCloneByTheImagesItHolds()
        Dim remote As New RemoteController() With {.No = 1, .Name = "RBC-1"}
        remote.Images.Add("rbc.png")
        remote.Metafiles.Add("rbc.emf")
        Dim copy As RemoteController = remote.Clone()

        Assert.True(copy = remote)
        ' As with the humidifier, the inequality after adding an image shows the clone owns its
        ' own image list.
        copy.Images.Add("rbc2.png")
        Assert.True(copy <> remote)
    End Sub

    <Fact>
    Public Sub OutdoorCapacityCloneKeepsItsRefrigerantAmounts()
        ' MaximumAdditionalRefrigerant is not set by the test, so the 7.0 expected below is what
        ' the type yields, and the clone must keep it along with the two amounts it copies.
        Dim capacity As New OutdoorCapacity() With {.No = 1, .Name = "MMY-080", .ShippedRefrigerant = 11.5, .ApplicableRefrigerant = 30}
        capacity.CombinedModel.Add("MMY-080")
        capacity.CombinedModel.Add("MMY-080")
        Dim copy As OutdoorCapacity = capacity.Clone()

        Assert.Equal(11.5, copy.ShippedRefrigerant)
        Assert.Equal(30.0, copy.ApplicableRefrigerant)
        Assert.Equal(7.0, copy.MaximumAdditionalRefrigerant)
    End Sub

    <Fact>
    Public Sub TemplateCloneKeepsItsDirectories()
        Dim template As New TemplateEntity() With {.FileName = "Log"}
        template.Directory.Add("log")
        template.Directory.Add("archive")
        Dim copy As TemplateEntity = template.Clone()

        ' The clone keeps the directories in their original order.
        Assert.Equal({"log", "archive"}, copy.Directory)
        ' Clearing the copy's list leaves two entries in the source, so Clone gives the template a
        ' list of its own.
        copy.Directory.Clear()
        Assert.Equal(2, template.Directory.Count)
    End Sub

    <Fact>
    Public Sub VersionCloneKeepsItsSystemTypeAndEqualsTheSource()
        Dim version As New VersionEntity() With {.SystemType = SystemTypes.TouchScreen, .Pattern = "*.ver", .Path = "/opt/ts"}
        Dim copy As VersionEntity = version.Clone()

        Assert.Equal(SystemTypes.TouchScreen, copy.SystemType)
        ' Besides having the same system type, the clone has to compare equal to the source as a
        ' whole.
        Assert.Equal(version, copy)
    End Sub

End Class
