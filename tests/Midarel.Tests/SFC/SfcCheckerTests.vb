Imports Midarel.Entity
Imports Midarel.SFC.Checker
Imports Midarel.SFC.Sheets
Imports Midarel.SFC.UI.Forms.Control

Namespace SFC

    ''' <summary>
    ''' The input rules that the checkers of 007 apply to the settings shown on a SettingSheet.
    ''' </summary>
    Public Class SfcCheckerTests
        Implements IDisposable

        ''' <summary>
        ''' One SfcTestData per test, since xUnit builds a new instance of the class for each test;
        ''' Dispose below releases it when the test ends.
        ''' </summary>
        Private ReadOnly _data As New SfcTestData()

        Public Sub Dispose() Implements IDisposable.Dispose
            _data.Dispose()
        End Sub

        <Fact>
        Public Sub DigitalIOEquipmentCheckerNamesTheFirstFaultyCell()
            ' The checker looks up the model defaults through the BMS file, so it runs where the
            ' BMS entries of 007's systems are known.
            _data.RunWithSystemFile(AddressOf CheckDigitalIOEquipment)
        End Sub

        Private Shared Sub CheckDigitalIOEquipment()
            ' Model number 1 selects which model defaults the checker looks up through the BMS
            ' file.
            Dim settings As New Settings(SystemTypes.TouchScreen128) With {.SystemModelNo = 1}
            ' first uses operation channel 5 and second alarm channel 6, with floor, tenant and
            ' area all set, so the first InputCheck has nothing to refuse.
            Dim first As New DigitalIOEquipmentSetting() With {.DeviceOperationMonitoringChannel = 5, .EquipmentName = "Fan", .FloorNo = 1, .TenantNo = 1, .AreaNo = 1}
            Dim second As New DigitalIOEquipmentSetting() With {.DeviceAlarmMonitoringChannel = 6, .EquipmentName = "Pump", .FloorNo = 1, .TenantNo = 1, .AreaNo = 1}
            settings.DigitalIOEquipmentSettings.Add(first)
            settings.DigitalIOEquipmentSettings.Add(second)
            Using sheet As New SettingSheet() With {.MessageManager = New VALRIVIA.Framework.UI.Forms.Control.MessageManager()}
                sheet.MaxColumns = 17
                Dim checker As New DigitalIOEquipmentChecker(sheet, settings)
                ' Valid input must pass without an exception; each case below then breaks one rule
                ' at a time on the second equipment.
                checker.InputCheck()

                ' Two equipments on the same monitoring channel: the first of them is marked.
                second.DeviceOperationMonitoringChannel = 5
                ' Both equipments now hold operation channel 5.
                Dim duplicate = Assert.Throws(Of InadequateInputException)(Sub() checker.InputCheck())
                Assert.Equal(2008, duplicate.MessageID)
                ' The reported cell is the operation monitoring column, where the shared channel
                ' lies.
                Assert.Equal(CInt(Midarel.SFC.DigitalIOEquipmentSettingColumns.DeviceOperationMonitoring), duplicate.Column)
                Assert.Equal(0, duplicate.Row)

                ' An equipment without a channel, and one without a floor.
                second.DeviceOperationMonitoringChannel = 0
                ' With both channels 0 the second equipment has no channel at all, and the report
                ' points at its row, 1.
                second.DeviceAlarmMonitoringChannel = 0
                Dim noChannel = Assert.Throws(Of InadequateInputException)(Sub() checker.InputCheck())
                Assert.Equal(2009, noChannel.MessageID)
                Assert.Equal(1, noChannel.Row)
                ' Restoring channel 6 leaves the floor as the only fault, so the floor check is
                ' reached once the channel checks pass.
                second.DeviceAlarmMonitoringChannel = 6
                second.FloorNo = 0
                Dim noFloor = Assert.Throws(Of InadequateInputException)(Sub() checker.InputCheck())
                Assert.Equal(CInt(Midarel.SFC.DigitalIOEquipmentSettingColumns.Floor), noFloor.Column)
            End Using
        End Sub

        <Fact>
        Public Sub DigitalIOEquipmentSheetsRefusesRepeatedCopiesBeyondTheCap()
            ' 58 equipments; one selected row copied three times would make 61 of at most 60.
            Dim settings As New Settings(SystemTypes.TouchScreen128)
            ' Empty settings are enough here: CheckCopy is tested on the count of equipments.
            For i As Integer = 1 To 58
                settings.DigitalIOEquipmentSettings.Add(New DigitalIOEquipmentSetting())
            Next
            Using sheet As New SettingSheet() With {.MessageManager = New VALRIVIA.Framework.UI.Forms.Control.MessageManager()}
                sheet.MaxColumns = 17
                sheet.MaxRows = 1
                ' The row's Tag holds the setting the selection refers to; the selection below
                ' covers this one row.
                sheet.Rows(0).Tag = settings.DigitalIOEquipmentSettings(0)
                sheet.UIReSelection(New GrapeCity.Win.ElTabelleSheet.Range("1:1"))
                Dim equipment As New DigitalIOEquipmentSheets(sheet, settings)

                ' 58 plus 2 copies makes 60, the cap, so this passes; 3 copies would make 61 and
                ' throws.
                equipment.CheckCopy(2)
                Assert.Throws(Of ApplicationException)(Sub() equipment.CheckCopy(3))
            End Using
        End Sub

        <Fact>
        Public Sub IndoorSheetsRefusesRepeatedCopiesBeyondTheLimit()
            ' 126 of at most 128 units; one selected unit copied three times would make 129.
            Dim settings As New Settings(SystemTypes.MultiRemote)
            Using sheet As New SettingSheet() With {.MessageManager = New VALRIVIA.Framework.UI.Forms.Control.MessageManager()}
                sheet.MaxColumns = 9
                ' Here the count comes from the sheet: 126 rows, while the settings hold no indoor
                ' units.
                sheet.MaxRows = 126
                sheet.Rows(0).Tag = New IndoorSetting()
                sheet.UIReSelection(New GrapeCity.Win.ElTabelleSheet.Range("1:1"))
                Dim indoors As New IndoorSheets(sheet, settings, New ZoneComposite("1F"))

                ' 126 + 2 = 128 is allowed; 126 + 3 = 129 throws.
                indoors.CheckCopy(2)
                Assert.Throws(Of ApplicationException)(Sub() indoors.CheckCopy(3))
            End Using
        End Sub

        <Fact>
        Public Sub OutdoorSheetsRefusesRepeatedCopiesBeyondTheLimit()
            ' 46 of at most 48 outdoor units, on another server; one selected unit copied three
            ' times would make 49.
            Dim settings As New Settings(SystemTypes.Compliant)
            For i As Integer = 1 To 46
                ' All 46 units sit on server 1 while the selected unit is on server 0, and the
                ' test expects them still to count toward the limit.
                settings.OutdoorSettings.Add(New OutdoorSetting() With {.Server = 1})
            Next
            Using sheet As New SettingSheet() With {.MessageManager = New VALRIVIA.Framework.UI.Forms.Control.MessageManager()}
                sheet.MaxColumns = 11
                sheet.MaxRows = 1
                sheet.Rows(0).Tag = New OutdoorSetting() With {.Server = 0}
                sheet.UIReSelection(New GrapeCity.Win.ElTabelleSheet.Range("1:1"))
                Dim outdoors As New OutdoorSheets(sheet, settings)

                ' 46 + 2 = 48 passes; 46 + 3 = 49 throws ApplicationException.
                outdoors.CheckCopy(0, 2)
                Assert.Throws(Of ApplicationException)(Sub() outdoors.CheckCopy(0, 3))
            End Using
        End Sub

        <Fact>
        Public Sub ZoneNameSheetsRefusesRepeatedCopiesBeyondTheLimit()
            ' 30 of at most 32 floor names; one selected row copied three times would make 33.
            Dim settings As New Settings(SystemTypes.WebBased)
            Using sheet As New SettingSheet() With {.MessageManager = New VALRIVIA.Framework.UI.Forms.Control.MessageManager()}
                sheet.MaxColumns = 5
                ' The 30 rows stand for the existing floor names counted against the limit of 32.
                sheet.MaxRows = 30
                ' Column 1 of row 0 gets a text editor and the name "1F", giving the selected row
                ' a name to copy.
                sheet(1, 0).Editor = New GrapeCity.Win.ElTabelleSheet.Editors.TextEditor() With {.MaxLength = 20}
                sheet.SetValue(1, 0, "1F")
                sheet.UIReSelection(New GrapeCity.Win.ElTabelleSheet.Range("1:1"))
                Dim names As New ZoneNameSheets(sheet, settings, Midarel.SFC.ZoneNameItems.Floor)

                ' 30 + 2 = 32 passes; 30 + 3 = 33 throws.
                names.CheckCopy("Floor", 2)
                Assert.Throws(Of ApplicationException)(Sub() names.CheckCopy("Floor", 3))
            End Using
        End Sub

        <Fact>
        Public Sub StringUtilityRefusesAddressesInShortForm()
            ' "10.1" parses as 10.0.0.1, but the checks read the parts as four octets.
            Assert.False(Midarel.SFC.Utility.StringUtility.CheckValidIpAddress("10.1"))
            Assert.False(Midarel.SFC.Utility.StringUtility.CheckValidDefaultGateway("10.0.0.1", "255.255.255.0", "10.254"))
            Assert.True(Midarel.SFC.Utility.StringUtility.CheckValidDefaultGateway("10.0.0.1", "255.255.255.0", "10.0.0.254"))
        End Sub

        <Fact>
        Public Sub StringUtilityRefusesAMaskWhoseOnesDoNotRunOn()
            ' 192 is 11000000, so the ones run on from the left with no gap and the mask is valid.
            Assert.True(Midarel.SFC.Utility.StringUtility.CheckValidSubnetMask("255.255.192.0"))
            ' The zero octet between two 255s breaks the run of ones.
            Assert.False(Midarel.SFC.Utility.StringUtility.CheckValidSubnetMask("255.0.255.0"))
        End Sub

        <Fact>
        Public Sub StringUtilityThrowsForAnUnknownEnumNameWhenAskedTo()
            ' The name is matched without regard to case: "doorlock" gives DoorLock.
            Assert.Equal(IOFunctions.DoorLock, Midarel.SFC.Utility.StringUtility.GetMatchEnum(Of IOFunctions)("doorlock"))
            ' Called with only the name, an unknown name throws ArgumentException instead of
            ' giving some member.
            Assert.Throws(Of ArgumentException)(Sub() Midarel.SFC.Utility.StringUtility.GetMatchEnum(Of IOFunctions)("NoSuchFunction"))
        End Sub

        <Fact>
        Public Sub SystemSheetsMovesATypedBACnetPortIntoItsRanges()
            Dim settings As New Settings(SystemTypes.BACnet)
            Using sheet As New SettingSheet() With {.MessageManager = New VALRIVIA.Framework.UI.Forms.Control.MessageManager()}
                ' The row index is the enum value of ListeningPort, and MaxRows is one more so
                ' that row exists.
                Dim row As Integer = CInt(Midarel.SFC.SystemSettingRows.ListeningPort)
                sheet.MaxColumns = 1
                sheet.MaxRows = row + 1
                sheet(0, row).Editor = New GrapeCity.Win.ElTabelleSheet.Editors.NumberEditor()
                Dim system As New SystemSheets(sheet, settings)
                ' Committing an edit raises ValueChanging, which is routed to CheckInputRange, so
                ' each value TypeIn reads back is the value after the range check.
                AddHandler sheet.ValueChanging, Sub(sender, e) system.CheckInputRange(e)

                ' Ports lie in 47808-47823 or 49152-65535; a port in the gap goes to the nearer end.
                Assert.Equal(47808, TypeIn(sheet, row, "100"))
                ' 48000 lies in the gap 47824-49151, 177 above 47823 and 1152 below 49152, so it
                ' goes down to 47823.
                Assert.Equal(47823, TypeIn(sheet, row, "48000"))
                ' 49000 is 1177 above 47823 but 152 below 49152, so it goes up to 49152.
                Assert.Equal(49152, TypeIn(sheet, row, "49000"))
                ' 50000 is inside 49152-65535 and is kept as typed.
                Assert.Equal(50000, TypeIn(sheet, row, "50000"))
            End Using
        End Sub

        <Fact>
        Public Sub CustomSheetsNumbersAUnitOnAServerAddedAfterTheLastNumbersWereStored()
            ' The stored last numbers cover one server; the unit sits on the second.
            Dim settings As New Settings(SystemTypes.WebBased)
            ' Clearing first leaves exactly the two servers added next, whatever the constructor
            ' put in the list.
            settings.ServerSettings.Clear()
            settings.ServerSettings.Add(New ServerSetting(0))
            settings.ServerSettings.Add(New ServerSetting(1))
            ' "3" is a single stored number, so it covers only the first server.
            settings.OptionSetting.LastOutdoorUnitNo = "3"
            Dim room As IndoorSetting = AddCustomRoom(settings, 1)
            Using sheet As SettingSheet = CustomSheet(room)
                ' The third constructor argument is Nothing; the numbering works from the settings
                ' and the sheet row alone.
                Call New CustomSheets(sheet, settings, Nothing).NumberingSerialNoMissing()
            End Using

            ' The unit on server 1 gets number 1.
            Assert.Equal(1, room.OutdoorUnitNo)
            ' After numbering the stored value holds one comma-separated entry per server: "0" for
            ' server 0 and "1" for server 1.
            Assert.Equal("0,1", settings.OptionSetting.LastOutdoorUnitNo)
        End Sub

        <Fact>
        Public Sub CustomSheetsLeavesAUnitUnnumberedWhenEveryNumberIsTaken()
            ' The last stored number is 0 and the outdoor units hold 1 to 48 on the one server.
            Dim settings As New Settings(SystemTypes.WebBased)
            settings.ServerSettings.Clear()
            settings.ServerSettings.Add(New ServerSetting(0))
            settings.OptionSetting.LastOutdoorUnitNo = "0"
            ' LocalSerialNo 1 to 48 fill every number on server 0, leaving none free for the room.
            For no As Integer = 1 To 48
                settings.OutdoorSettings.Add(New OutdoorSetting() With {.Server = 0, .LocalSerialNo = no})
            Next
            Dim room As IndoorSetting = AddCustomRoom(settings, 0)
            Using sheet As SettingSheet = CustomSheet(room)
                ' Run on a background thread and joined with a 10-second limit, so a numbering
                ' that never ends fails this test instead of stopping the run, and the thread
                ' cannot keep the process alive.
                Dim numbering As New Threading.Thread(Sub() Call New CustomSheets(sheet, settings, Nothing).NumberingSerialNoMissing()) With {.IsBackground = True}
                numbering.Start()
                Assert.True(numbering.Join(TimeSpan.FromSeconds(10)), "the numbering did not end")
            End Using

            ' With no free number the room keeps OutdoorUnitNo 0.
            Assert.Equal(0, room.OutdoorUnitNo)
        End Sub

        <Fact>
        Public Sub PulseSheetsNamesTheChannelsOfEachWebBasedServerByItsOwnNumber()
            Dim settings As New Settings(SystemTypes.WebBased)
            settings.ServerSettings.Clear()
            settings.ServerSettings.Add(New ServerSetting(0) With {.PulseCount = 1})
            settings.ServerSettings.Add(New ServerSetting(1) With {.PulseCount = 1})
            ' SetName gets Nothing for the sheet and names the channels from the settings alone.
            Call New PulseSheets(Nothing, settings).SetName()

            Dim first As RelayInterface = settings.ServerSettings(0).PulseInterface(0)
            Dim second As RelayInterface = settings.ServerSettings(1).PulseInterface(0)
            ' Server 0 gives "WHE-1-" and server 1 "WHE-2-": the name takes the server number plus
            ' one, then the interface number and "_1" for the first channel.
            Assert.Equal(String.Format("WHE-1-{0}_1", first.InterfaceNo), first.Channels(0).Name)
            Assert.Equal(String.Format("WHE-2-{0}_1", second.InterfaceNo), second.Channels(0).Name)
        End Sub

        ''' <summary>
        ''' Builds a DI_SDI room with OutdoorUnitNo 0, the unnumbered state the tests start from,
        ''' inside a "1F" floor added to the zone setting, so the room belongs to the settings' zone
        ''' tree as well as to the sheet row from CustomSheet.
        ''' </summary>
        Private Shared Function AddCustomRoom(ByVal settings As Settings, ByVal server As Integer) As IndoorSetting
            Dim room As New IndoorSetting() With {.UnitType = UnitTypes.DI_SDI, .Server = server, .OutdoorUnitNo = 0}
            Dim floor As New ZoneComposite("1F")
            floor.Add(room)
            settings.ZoneSetting.Add(floor)
            Return room
        End Function

        ''' <summary>A sheet with one row that holds the unit, as CustomSheets.SetValue leaves it.</summary>
        Private Shared Function CustomSheet(ByVal room As IndoorSetting) As SettingSheet
            Dim sheet As New SettingSheet() With {.MessageManager = New VALRIVIA.Framework.UI.Forms.Control.MessageManager()}
            sheet.MaxColumns = 6
            sheet.MaxRows = 1
            ' The row Tag holds the room itself, so a number the numbering writes lands on the
            ' same IndoorSetting the tests assert on.
            sheet.Rows(0).Tag = room
            Return sheet
        End Function

        ''' <summary>Types a text into a cell as the user does and gives back the value the cell keeps.</summary>
        Private Shared Function TypeIn(ByVal sheet As SettingSheet, ByVal row As Integer, ByVal text As String) As Integer
            ' Column 0 of the given row becomes the active cell that the edit below applies to.
            sheet.ActivePosition = New GrapeCity.Win.ElTabelleSheet.Position(0, row)
            sheet.EditState = True
            ' Single finds the one TextBox the sheet hosts while editing, and throws if there is
            ' none or more than one.
            sheet.Controls.OfType(Of Windows.Forms.TextBox)().Single().Text = text
            ' Leaving edit state commits the text, which is when ValueChanging fires and the range
            ' check runs.
            sheet.EditState = False
            Return Convert.ToInt32(sheet.GetValue(0, row))
        End Function

    End Class

End Namespace
