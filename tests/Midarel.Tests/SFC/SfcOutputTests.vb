Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager
Imports Midarel.SFC.Utility

Namespace SFC

    ''' <summary>
    ''' The defaults of a new settings object and the controller setting files that the file
    ''' managers write from the per-system templates of Data/en-US.
    ''' </summary>
    Public Class SfcOutputTests
        Implements IDisposable

        ''' <summary>
        ''' Each test gets a scratch folder of its own, because xUnit makes a new instance for every
        ''' test.
        ''' </summary>
        Private ReadOnly _data As New SfcTestData()

        Public Sub Dispose() Implements IDisposable.Dispose
            _data.Dispose()
        End Sub

        ''' <summary>Writes the files of the settings' system into a folder of the scratch folder.</summary>
        Private Shared Function Output(ByVal settings As Settings) As String
            ' Output is Shared and also runs inside the domain that RunWithSystemFile creates, so
            ' it finds the scratch folder in the domain data "folder" and not in a field; tests in
            ' this domain have to set that data before they call it.
            Dim folder As String = IO.Path.Combine(CStr(AppDomain.CurrentDomain.GetData("folder")), settings.SystemType.ToString())
            Directory.CreateDirectory(folder)
            ' The factory chooses the file manager from the system type of model 1's defaults,
            ' which are read from the shipped correspondence and BMS files.
            Dim manager As AbstractFileManager = New FileManagerFactory().GetFileManager(SfcTestData.ModelDefault(settings.SystemType), settings, Nothing)
            ' Writes every file that the templates of the chosen system describe into the given
            ' folder.
            manager.OutputFiles(folder)
            Return folder
        End Function

        <Fact>
        Public Sub NewBACnetSettingsTakeTheBACnetObjectAndPriorityDefaults()
            Dim settings As New Settings(SystemTypes.BACnet) With {.ServerType = ServerTypes.Lsv4e, .CountryType = CountryTypes.NorthAmerica}
            ' With North America as the country, the BACnet system defaults to Fahrenheit, and the
            ' Lsv4e server sets the event judge time checked below.
            SettingUtility.InitializeSystemSetting(settings)

            Assert.Equal(TemperatureUnits.Fahrenheit, settings.SystemSetting.TemperatureUnit)
            ' 47808 is the standard BACnet/IP UDP port.
            Assert.Equal(47808, settings.BACnetSetting.ListeningPort)
            Assert.False(settings.SystemSetting.DefaultPresentValue)
            Dim objects = settings.ControlCommunicationSetting.Objects
            ' Initializing creates exactly one control object for each value of the ControlObjects
            ' enum.
            Assert.Equal([Enum].GetValues(GetType(ControlObjects)).Length, objects.Count)
            Dim setPoint = objects.Find(Function(o) o.Objects = ControlObjects.TemperatureSetting)
            Assert.Equal(ControlObjectTypes.AO, setPoint.ObjectType)
            Assert.Equal(Permissions.Allowed, setPoint.CovOnOff)
            ' Automatic registration (Lsv4e) judges the temperature objects after 120 seconds.
            Assert.Equal(120, objects.Find(Function(o) o.Objects = ControlObjects.AirTemperature).EventJudgeTime)
            ' Among the priority defaults, the scheduler gets priority 8.
            Assert.Equal(8, settings.ControlCommunicationSetting.Priorites.Find(Function(p) p.Objects = ControlPriorityObjects.Scheduler).Priority)

            ' Outside North America BACnet works in Celsius, and multi units take the matching range.
            Dim japan As New Settings(SystemTypes.BACnet) With {.ServerType = ServerTypes.Stbn10, .CountryType = CountryTypes.Japan}
            SettingUtility.InitializeSystemSetting(japan)
            Assert.Equal(TemperatureUnits.Celsius, japan.SystemSetting.TemperatureUnit)
            Dim multi As New IndoorSetting() With {.UnitType = UnitTypes.SMMS}
            ' For a multi (SMMS) unit on Stbn10 the control mode range depends on the unit passed
            ' in: the minimum is 18 in Celsius, and the maximum is 84 in Fahrenheit.
            Assert.Equal(18, SettingUtility.InitializeControlModeEntity(multi, TemperatureUnits.Celsius, ServerTypes.Stbn10).TemperatureMIN)
            Assert.Equal(84, SettingUtility.InitializeControlModeEntity(multi, TemperatureUnits.Fahrenheit, ServerTypes.Stbn10).TemperatureMAX)

            Dim compliant As New Settings(SystemTypes.Compliant)
            SettingUtility.InitializeSystemSetting(compliant)
            ' InitializeServerSetting gives a compliant system exactly one server.
            SettingUtility.InitializeServerSetting(compliant)
            Assert.Equal(EnergyMonitorings.VoidWithCapacityDemand, compliant.SystemSetting.EnergyMonitoring)
            Assert.Equal(1, compliant.ServerSettings.Count)
        End Sub


        <Fact>
        Public Sub TouchScreenSettingFileTakesSystemValuesAndZoneNames()
            Dim settings As New Settings(SystemTypes.TouchScreen) With {.SystemModelNo = 1}
            settings.SystemSetting.BuildingName = "North"
            settings.SystemSetting.ControllerNo = ControllerNoTypes.No3
            settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(1) With {.Name = "Lobby"})

            ' Output reads the target folder from the domain data, so the test sets it in this
            ' domain first.
            AppDomain.CurrentDomain.SetData("folder", _data.WorkDirectory)
            Dim folder As String = Output(settings)

            ' The file holds the comment line, the building name, the controller number (No3 is
            ' written as 3) and one row for floor 1.
            Assert.Equal(";touch screen setting" & vbCrLf & "BUILDING=North" & vbCrLf & "CONTROLLER=3" & vbCrLf & "1,Lobby,2" & vbCrLf,
                         IO.File.ReadAllText(IO.Path.Combine(folder, "SETTING.DEF")))
        End Sub

        <Fact>
        Public Sub TouchScreenApparatusFileCountsNoUnitThatIsNotWritten()
            Dim settings As New Settings(SystemTypes.TouchScreen0Series) With {.SystemModelNo = 1}
            For n As Integer = 0 To 4
                ' Servers 0 through 4 exist, so the server number taken from the file name is 1
                ' and the output file is APPARATUS1.TXT.
                settings.ServerSettings.Add(New ServerSetting(n, SystemTypes.TouchScreen0Series))
            Next
            settings.SystemSetting.GatewayCount = 1
            settings.ServerSettings(1).IPAddress = "10.0.0.5"
            ' The only indoor unit sits on server 1 but is set not to be written, so the body gets
            ' no rows.
            settings.ZoneSetting.Add(New IndoorSetting() With {.Server = 1, .FileWrite = Permissions.NotAllowed})
            ' The "(localServerNo)" part of the file name is replaced with the server number, and
            ' the line format "{0}" puts each value on a line of its own.
            Dim template As New TemplateEntity() With {.FileName = "APPARATUS(localServerNo).TXT", .Extension = ".TXT", .SourceType = "apparatus"}
            template.Items.Add(New FormatEntity(FormatAreas.Line, "-1") With {.Value = "{0}"})
            template.Items.Add(New FormatEntity(FormatAreas.Body, "0") With {.Value = "apparatus"})
            Dim templates As New TemplateCollection()
            templates.Items.Add(template)

            Call New TouchScreenFileManager(settings, Nothing, templates).OutputFiles(_data.WorkDirectory)

            ' The unit set to Deny writes no row, so the byte count is 0 * 9 + 4 and the data count 0.
            Dim lines As String() = IO.File.ReadAllText(_data.WorkPath("APPARATUS1.TXT")).Split({vbCrLf}, StringSplitOptions.None)
            ' The first line is skipped unchecked, and the trailing empty element appears because
            ' the file ends in CRLF.
            Assert.Equal({"0x0004", "0x0000", ""}, lines.Skip(1).ToArray())
        End Sub

        <Fact>
        Public Sub CompliantSettingFileTakesTheGraphRangeOfTheTemperatureUnit()
            Dim settings As New Settings(SystemTypes.Compliant) With {.SystemModelNo = 1}
            ' In Fahrenheit the compliant file gets the graph range 10 to 110.
            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
            settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(1) With {.Name = "Lobby"})

            AppDomain.CurrentDomain.SetData("folder", _data.WorkDirectory)
            Dim folder As String = Output(settings)

            ' The comment line comes first, then the floor row, and after those the graph range
            ' line.
            Assert.Equal(";compliant setting" & vbCrLf & "1,Lobby,1" & vbCrLf & "GRAPH=10,110" & vbCrLf,
                         IO.File.ReadAllText(IO.Path.Combine(folder, "SETTING.DEF")))
        End Sub

        ''' <summary>A template of one file whose line items are the given values, keyed 0, 1, 2...</summary>
        Private Shared Function OneTemplate(ByVal fileName As String, ByVal sourceType As String, ByVal line As String, ByVal ParamArray items As FormatEntity()) As TemplateCollection
            ' The same format string is given to both the Line item and the Body item, each keyed
            ' "-1", so a file made from this template is that string filled with the line items.
            Dim template As New TemplateEntity() With {.FileName = fileName, .Extension = IO.Path.GetExtension(fileName), .SourceType = sourceType}
            template.Items.Add(New FormatEntity(FormatAreas.Line, "-1") With {.Value = line})
            template.Items.Add(New FormatEntity(FormatAreas.Body, "-1") With {.Value = line})
            ' The Area and Column of every item passed in are overwritten, so the i-th item fills
            ' placeholder {i} and callers leave those two unset.
            For i As Integer = 0 To items.Length - 1
                items(i).Area = FormatAreas.LineItem
                items(i).Column = i.ToString()
                template.Items.Add(items(i))
            Next
            Dim templates As New TemplateCollection()
            templates.Items.Add(template)
            Return templates
        End Function

        <Fact>
        Public Sub CompliantSettingFileTakesTheLocalServersAndTheIOKitAddressAfterOtherEntries()
            Dim settings As New Settings(SystemTypes.Compliant) With {.SystemModelNo = 1}
            SettingUtility.InitializeServerSetting(settings)
            ' With one gateway and one IO kit, the output takes the compliant IP address and the
            ' first IO kit's address.
            settings.SystemSetting.GatewayCount = 1
            settings.CompliantSetting.IPAddress = "10.0.0.5"
            settings.SystemSetting.IOKitCount = 1
            settings.IOKitSettings.Add(New IOKitInterface() With {.IPAddress = "10.0.0.7"})
            Dim templates As TemplateCollection = OneTemplate("LOCAL.DEF", "setting", "{0};{1};{2}",
                New FormatEntity() With {.Value = "const1"}, New FormatEntity() With {.Value = "ioipaddress"}, New FormatEntity() With {.Value = "localserver"})

            Call New CompliantFileManager(settings, Nothing, templates).OutputFiles(_data.WorkDirectory)

            ' "const1" writes the literal 1, "ioipaddress" writes the IO kit's address, and
            ' "localserver" writes the server number 1 and then the compliant address, joined by a
            ' comma.
            Assert.Equal("1;10.0.0.7;1,10.0.0.5", IO.File.ReadAllText(_data.WorkPath("LOCAL.DEF")))
        End Sub

        <Fact>
        Public Sub FormatStepWritesANumberWithADecimalPointAsANumber()
            Dim settings As New Settings(SystemTypes.Compliant) With {.SystemModelNo = 1}
            ' A value of the form "const<number>,format" writes the constant through the format
            ' string in SubValue, so 5.12 keeps its decimal point and is wrapped as "[5.12]".
            Dim rate As New FormatEntity() With {.Value = "const5.12,format"}
            rate.SubValue.Add("[{0}]")

            Call New CompliantFileManager(settings, Nothing, OneTemplate("RATE.DEF", "setting", "{0}", rate)).OutputFiles(_data.WorkDirectory)

            Assert.Equal("[5.12]", IO.File.ReadAllText(_data.WorkPath("RATE.DEF")))
        End Sub

        <Fact>
        Public Sub WebBasedSettingFileIsACsvOfSystemAndServerValues()
            Dim settings As New Settings(SystemTypes.WebBased) With {.SystemModelNo = 1}
            SettingUtility.InitializeServerSetting(settings)
            settings.SystemSetting.BuildingName = "North"
            settings.SystemSetting.GatewayCount = 1
            settings.ServerSettings(1).IPAddress = "10.0.0.5"

            AppDomain.CurrentDomain.SetData("folder", _data.WorkDirectory)
            Dim folder As String = Output(settings)

            ' The file is a CSV: a comment line, a header, then the building name and the address
            ' of server 1.
            Assert.Equal("#web based setting" & vbCrLf & "Building,Address" & vbCrLf & "North,10.0.0.5" & vbCrLf,
                         IO.File.ReadAllText(IO.Path.Combine(folder, "setting.csv")))
        End Sub

        <Fact>
        Public Sub BACnetTemperatureFileTakesSystemSettingProperties()
            ' The job runs in a domain of its own so the BACnet templates come from the merged BMS
            ' file.
            _data.RunWithSystemFile(AddressOf WriteBACnetFiles)

            ' The file is an INI-style section whose keys take the temperature unit and the
            ' building name from the system settings.
            Assert.Equal("[temperature]" & vbCrLf & "unit=Celsius" & vbCrLf & "building=North" & vbCrLf,
                         IO.File.ReadAllText(_data.WorkPath("BACnet", "temperature.txt")))
        End Sub

        Private Shared Sub WriteBACnetFiles()
            Dim settings As New Settings(SystemTypes.BACnet) With {.SystemModelNo = 1, .ServerType = ServerTypes.Stbn10}
            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Celsius
            settings.SystemSetting.BuildingName = "North"
            Output(settings)
        End Sub

        <Fact>
        Public Sub BACnetSubtractionIsRoundedToTheGivenDigits()
            _data.RunWithSystemFile(AddressOf WriteBACnetSubtraction)

            ' The SUB step subtracts the first SubValue from the constant and rounds to the number
            ' of digits in the second: 23.44 - 10 = 13.44, which rounds to 13.4.
            Assert.Equal("13.4", IO.File.ReadAllText(_data.WorkPath("BACnet", "offset.txt")))
        End Sub

        Private Shared Sub WriteBACnetSubtraction()
            Dim settings As New Settings(SystemTypes.BACnet) With {.SystemModelNo = 1, .ServerType = ServerTypes.Stbn10}
            Dim offset As New FormatEntity() With {.Value = "CONST,23.44", .Behavior = "SUB"}
            offset.SubValue.AddRange({"10", "1"})
            Dim folder As String = IO.Path.Combine(CStr(AppDomain.CurrentDomain.GetData("folder")), "BACnet")
            Directory.CreateDirectory(folder)
            Call New BACnetFileManager(settings, Nothing, OneTemplate("offset.txt", "TemperatureSetting", "{0}", offset)).OutputFiles(folder)
        End Sub

        <Fact>
        Public Sub ChillerRemoteSystemFileFromAUtf8TemplateHasNoByteOrderMark()
            _data.RunWithSystemFile(AddressOf WriteChillerRemoteSystemFile)

            ' The file must hold exactly the ASCII bytes of the line, with no UTF-8 byte order
            ' mark in front and no line ending after it.
            Assert.Equal(Text.Encoding.ASCII.GetBytes("building=North"), IO.File.ReadAllBytes(_data.WorkPath("ChillerRemote", "system")))
        End Sub

        Private Shared Sub WriteChillerRemoteSystemFile()
            Dim settings As Settings = RemoteSettings(SystemTypes.ChillerRemote)
            settings.SystemSetting.BuildingName = "North"
            Dim folder As String = IO.Path.Combine(CStr(AppDomain.CurrentDomain.GetData("folder")), "ChillerRemote")
            Directory.CreateDirectory(folder)
            Call New ChillerRemoteFileManager(settings, Nothing, OneTemplate("system", "system", "building={0}", New FormatEntity() With {.Value = "BuildingName"})).OutputFiles(folder)
        End Sub

        <Fact>
        Public Sub ChillerRemoteNetworkFileTakesTheSecondServerWithTheModelsDefaults()
            _data.RunWithSystemFile(AddressOf WriteChillerRemoteFiles)

            ' The empty mask and gateway of the server come from the BMS defaults.
            Assert.Equal("Address=10.1.2.3/24" & vbLf & "Gateway=192.168.1.254" & vbLf, IO.File.ReadAllText(_data.WorkPath("ChillerRemote", "eth0.network")))
        End Sub

        <Fact>
        Public Sub MultiRemoteNetworkFileTakesTheSecondServerWithTheModelsDefaults()
            _data.RunWithSystemFile(AddressOf WriteMultiRemoteFiles)

            ' The multi remote system writes the same network file from the same kind of settings
            ' as the chiller remote system.
            Assert.Equal("Address=10.1.2.3/24" & vbLf & "Gateway=192.168.1.254" & vbLf, IO.File.ReadAllText(_data.WorkPath("MultiRemote", "eth0.network")))
        End Sub

        Private Shared Sub WriteChillerRemoteFiles()
            Output(RemoteSettings(SystemTypes.ChillerRemote))
        End Sub

        Private Shared Sub WriteMultiRemoteFiles()
            Output(RemoteSettings(SystemTypes.MultiRemote))
        End Sub

        Private Shared Function RemoteSettings(ByVal system As SystemTypes) As Settings
            ' Server 0 comes first and server 1 second with only an IP address, so the network
            ' file uses server 1's address, and its empty mask and gateway fall back to the
            ' defaults.
            Dim settings As New Settings(system) With {.SystemModelNo = 1, .ServerType = ServerTypes.WebServer}
            settings.ServerSettings.Add(New ServerSetting(0, system))
            settings.ServerSettings.Add(New ServerSetting(1, system) With {.IPAddress = "10.1.2.3"})
            Return settings
        End Function

        <Fact>
        Public Sub BnifUsbUploadIsAPasswordZipOfTheBACnetFilesTheSettingsAndAnIndex()
            _data.RunWithSystemFile(AddressOf WriteBnifUsbFiles)

            Dim zipPath As String = _data.WorkPath("usb-out", "usb", "bnif.zip")
            Assert.True(IO.File.Exists(zipPath))
            Using archive As New Midarel.File.ZipStream(zipPath, "<ZIP_PASSWORD>")
                ' The entry may be stored with or without a leading "zip/" folder, so both names
                ' are accepted.
                Assert.True(archive.Exists("zip/bacnet/temperature.txt") OrElse archive.Exists("bacnet/temperature.txt"))
                Dim indexName As String = If(archive.Exists("zip/index.txt"), "zip/index.txt", "index.txt")
                ' After Read, BaseStream gives the content of the chosen entry, which the
                ' StreamReader then reads through to the end.
                archive.Read(indexName)
                Dim index As String = New StreamReader(archive.BaseStream).ReadToEnd()
                Assert.StartsWith("FUJI-SS", index)
                ' The index lists each packed file with a flag after a comma, and it also lists
                ' the settings folder.
                Assert.Contains("bacnet/temperature.txt,True", index)
                Assert.Contains("settings/", index)
            End Using
        End Sub

        Private Shared Sub WriteBnifUsbFiles()
            Dim settings As New Settings(SystemTypes.BACnet) With {.SystemModelNo = 1, .ServerType = ServerTypes.Stbn10}
            settings.SystemSetting.BuildingName = "North"
            Dim folder As String = IO.Path.Combine(CStr(AppDomain.CurrentDomain.GetData("folder")), "usb-out")
            ' The zip is written to a "usb" subfolder under the given output folder.
            Call New BnifUsbDataManager(settings, Nothing).OutputUploadFiles(folder, Midarel.SFC.UsbOutputTypes.Usually)
        End Sub

        <Fact>
        Public Sub BnifUsbDownloadIsAPasswordZipOfTheDownloadList()
            _data.RunWithSystemFile(AddressOf WriteBnifUsbDownload)

            Using archive As New Midarel.File.ZipStream(_data.WorkPath("usb-out", "usb", "download.zip"), "<ZIP_PASSWORD>")
                archive.Read("download.txt")
                Assert.StartsWith("FUJI-SS", New StreamReader(archive.BaseStream).ReadToEnd())
            End Using
        End Sub

        Private Shared Sub WriteBnifUsbDownload()
            Dim settings As New Settings(SystemTypes.BACnet) With {.SystemModelNo = 1, .ServerType = ServerTypes.Stbn10}
            Call New BnifUsbDataManager(settings, Nothing).OutputDownloadFiles(IO.Path.Combine(CStr(AppDomain.CurrentDomain.GetData("folder")), "usb-out"))
        End Sub

        <Fact>
        Public Sub SettingsFileIsConvertedToAnotherModelAndEnteredInTheHistory()
            Dim models As SystemModelNameEntity = New CorrespondenceModelManager(SfcTestData.DataPath("CorrespondenceModel.xml")).Read()
            Dim source As CorrespondenceModel = models.GetCorrespondenceModel(SystemTypes.TouchScreen, 1)
            Dim destination As CorrespondenceModel = models.GetCorrespondenceModel(SystemTypes.TouchScreen, 2)
            Dim settings As New Settings(SystemTypes.TouchScreen) With {.SystemModelNo = 1, .ServerType = ServerTypes.WebServer}
            settings.SystemSetting.TemperatureUnit = TemperatureUnits.Fahrenheit
            Dim sourcePath As String = _data.WorkPath("model1.xml")
            Dim destinationPath As String = _data.WorkPath("model2.xml")
            Call New SettingManager().Write(sourcePath, settings)
            Dim parameter As New Parameter() With {.ProjectEntity = New ProjectEntity()}

            Dim controller As New Midarel.SFC.Controller.ConvertController(parameter)
            ' The converted file is written to the destination path, and that path is entered in
            ' the project history.
            controller.Convert(sourcePath, source, destinationPath, destination)

            Dim converted As Settings = New SettingManager().Read(destinationPath)
            Assert.Equal(2, converted.SystemModelNo)
            ' The source was set to Fahrenheit, so the converted model gets the Fahrenheit graph
            ' range of 10 to 110.
            Assert.Equal(10, converted.SystemSetting.TemperatureGraphDisplayMinimum)
            Assert.Equal(110, converted.SystemSetting.TemperatureGraphDisplayMaximum)
            Assert.Equal(SettingUtility.WebRebootDefaultTime, converted.SystemSetting.WebRebootTime)
            Assert.Equal(destinationPath, parameter.ProjectEntity.HistoryCollection.Single().FilePath)
            ' A model that cannot be a conversion target is refused, and so is the source as target.
            Dim closed As CorrespondenceModel = destination.Clone()
            ' A model marked for use only as a conversion source cannot be a target, so converting
            ' to it throws ArgumentException.
            closed.DefaultSetting.Convertion = Midarel.SFC.ConvertionUses.Source
            Assert.Throws(Of ArgumentException)(Sub() controller.Convert(sourcePath, source, _data.WorkPath("model3.xml"), closed))
            ' A destination equal to the source path is refused the same way, even when the target
            ' model is allowed.
            Assert.Throws(Of ArgumentException)(Sub() controller.Convert(sourcePath, source, sourcePath, destination))
        End Sub

    End Class

End Namespace
