Imports Midarel.ModelDefs

Namespace Device

    ''' <summary>
    ''' The jobs of 001's OperationController against the controller on 127.0.0.1, run by the
    ''' scripts of the shipped Data/Command.xml.
    ''' </summary>
    <Collection(DeviceCollection.Name)>
    Public Class UploadJobTests
        Implements IDisposable

        ''' <summary>
        ''' Shared with the other classes of the collection; one test here changes its password.
        ''' </summary>
        Private ReadOnly _device As DeviceFixture
        ''' <summary>
        ''' Holds this test's work folder, where the setting files, the backup zips and the
        ''' downloads go.
        ''' </summary>
        Private ReadOnly _data As New MidarelTestData()

        ''' <summary>
        ''' Clearing first keeps files seeded by earlier tests out of the uploads and downloads
        ''' checked here.
        ''' </summary>
        Public Sub New(ByVal device As DeviceFixture)
            _device = device
            _device.Clear()
        End Sub

        ''' <summary>
        ''' The device password is set back after every test.
        ''' SettingDownloadFailsWhenTheDeviceRefusesTheLogin changes it, and later tests on the
        ''' shared device would otherwise fail to log in.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _device.SetPassword(DeviceFixture.Password)
            _data.Dispose()
        End Sub

        ''' <summary>
        ''' A touch screen controller of version 1.23 with two data files, a UI library and a history
        ''' file, and the setting files the tool made for it in the work folder.
        ''' </summary>
        Private Sub SeedTouchScreen()
            ' [VERSION] 1.23 is the device version the upload reads and checks before it sends
            ' anything.
            _device.Seed("version.txt", "[VERSION] 1.23" & vbLf & "[RELEASE] 2016/05/20" & vbLf)
            _device.Seed("data/a.csv", "1,2,3" & vbLf)
            _device.Seed("data/b.csv", "4,5,6" & vbLf)
            ' The controller assembly's bytes give ui.dll a real file version, whose
            ' ProductVersion the upload must return.
            _device.Seed("rom/ui.dll", IO.File.ReadAllBytes(GetType(Midarel.SFC.Controller.OperationController).Assembly.Location))
            ' The setting folder must exist for the setting files to be sent into it.
            _device.Seed("setting/")
            ' These work-folder files are what the upload sends to the device's setting folder.
            IO.File.WriteAllText(_data.WorkPath("setting.xml"), "<Settings />")
            IO.File.WriteAllText(_data.WorkPath("floor.def"), "1,Lobby" & vbCrLf)
            ' The history file exists on the device and in the work folder, each with 4 as its
            ' latest number, so the next one is 5.
            _device.Seed("setting/DefNo.txt", ";No,Information" & vbCrLf & "4,first upload" & vbCrLf)
            IO.File.WriteAllText(_data.WorkPath("DefNo.txt"), ";No,Information" & vbCrLf & "4,first upload" & vbCrLf)
        End Sub

        Private Function Upload() As JobResult
            ' The State array is passed as given;
            ' UploadReadsTheVersionBacksUpTheDataAndSendsTheSettingFiles shows its last item as
            ' the new history line's text.
            Return _device.Jobs.Run("Upload", New JobRequest() With {
                .SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer,
                .WorkDirectory = _data.WorkDirectory, .Parameters = {"UIProductVersion"},
                .State = {False, _data.WorkPath("missing.xml"), 0, "second upload"}})
        End Function

        <Fact>
        Public Sub UploadReadsTheVersionBacksUpTheDataAndSendsTheSettingFiles()
            SeedTouchScreen()

            Dim result As JobResult = Upload()

            ' Exactly the begin and end statuses, so no error was reported along the way.
            Assert.Equal({StatusValue.BeginUpload, StatusValue.EndUpload}, result.Statuses.ToArray())
            Assert.Equal("1.23", result.Values("Version"))
            ' Matches the ProductVersion read from the controller assembly seeded as rom/ui.dll.
            Assert.Equal(Diagnostics.FileVersionInfo.GetVersionInfo(GetType(Midarel.SFC.Controller.OperationController).Assembly.Location).ProductVersion, result.Values("UIProductVersion"))
            Assert.Equal("<Settings />", IO.File.ReadAllText(_device.DevicePath("setting/setting.xml")))
            Assert.Equal("1,Lobby" & vbCrLf, IO.File.ReadAllText(_device.DevicePath("setting/floor.def")))
            ' The next history number, with the upload's description, goes first in the history file.
            Assert.Equal("5", result.Values("State2"))
            Assert.Equal(";No,Information" & vbCrLf & "5,second upload" & vbCrLf & "4,first upload" & vbCrLf, IO.File.ReadAllText(_device.DevicePath("setting/DefNo.txt")))
            ' Exactly one zip is made in the work folder: the backup of the device's data taken
            ' during the upload.
            Dim zip As String = Assert.Single(Directory.GetFiles(_data.WorkDirectory, "*.zip"))
            Using archive As New Midarel.File.ZipStream(zip, "device-zip")
                Assert.True(archive.Exists("data/a.csv"))
                Assert.True(archive.Exists("data/b.csv"))
                ' version.txt is backed up with the data files.
                archive.Read("version.txt")
                Assert.Contains("[VERSION] 1.23", Text.Encoding.UTF8.GetString(archive.BaseStream.ToArray()))
            End Using
        End Sub

        <Fact>
        Public Sub BACnetUploadOverSshTakesTheNewestLogVersionAndSendsTheSettingAndExtraFiles()
            _device.Seed("version.txt", "[UIVERSION] 3.20" & vbLf)
            _device.Seed("log/aac1.log", "2016/05/01 10:00:00,AAC,Application start,Warm Start Ver049-00-00A" & vbLf)
            _device.Seed("log/aac2.log", "2016/05/20 10:00:00,AAC,Application start,Warm Start Ver050-00-00B" & vbLf &
                                         "2016/05/20 10:00:01,AAC,BACnet library initialize,Ver141-klv44NP14040702 x" & vbLf)
            ' Write times are set explicitly so aac2.log is the newest, whatever order the files
            ' were seeded in.
            IO.File.SetLastWriteTime(_device.DevicePath("log/aac1.log"), New Date(2016, 5, 1, 10, 0, 0))
            IO.File.SetLastWriteTime(_device.DevicePath("log/aac2.log"), New Date(2016, 5, 20, 10, 0, 0))
            _device.Seed("bacnet/")
            IO.File.WriteAllText(_data.WorkPath("device.ini"), "[device]" & vbLf)
            IO.File.WriteAllText(_data.WorkPath("point.ini"), "[point]" & vbLf)
            ' No mapping covers this file, so it must not reach the device.
            IO.File.WriteAllText(_data.WorkPath("notes.txt"), "not mapped")
            Directory.CreateDirectory(_data.WorkPath("extra"))
            ' A file outside the mapped names, sent only because the State array lists it.
            IO.File.WriteAllText(_data.WorkPath("extra", "logo.png"), "png")

            Dim result As JobResult = _device.Jobs.Run("UploadBACnet", New JobRequest() With {
                .SystemType = SystemTypes.BACnet, .ServerType = ServerTypes.BACnet, .WorkDirectory = _data.WorkDirectory,
                .State = {New String() {_data.WorkPath("extra", "logo.png")}}, .Parameters = {"BACnetLib"}})

            Assert.Equal({StatusValue.BeginUpload, StatusValue.EndUpload}, result.Statuses.ToArray())
            Assert.Equal("3.20", result.Values("UIVersion"))
            ' "050" comes from Ver050-00-00B in the newest log, not 049 from the older one; only
            ' the part before the first hyphen is kept.
            Assert.Equal("050", result.Values("Version"))
            ' The library token runs from after "Ver" to the space, so the trailing " x" is
            ' dropped.
            Assert.Equal("141-klv44NP14040702", result.Values("BACnetLib"))
            ' The two ini files and the listed extra file arrive; notes.txt does not.
            Assert.Equal({"device.ini", "logo.png", "point.ini"}, Directory.GetFiles(_device.DevicePath("bacnet")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        End Sub

        <Fact>
        Public Sub LatestLogVersionDropsAMixedCaseVerPrefix()
            _device.Seed("log/macs.log", "2016/05/20 10:00:02,MACS,Software start,Ver 2.0.3  12 Nov 2014 18:36:10" & vbLf)
            ' The server entity collects the values the invoked action sets, read back with
            ' GetParameter below.
            Dim server As New Midarel.Entity.ServerEntity("device") With {.SystemType = SystemTypes.BACnet, .ServerType = ServerTypes.BacnetWebview}
            ' ProxyInvoker calls the action by its name with the argument array.
            Dim invoker As New Midarel.SFC.Controller.ProxyInvoker()
            Dim client As New Midarel.SFC.Connects.DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                ' server, client, action, folder, pattern, key: as the update script's "ftp log/ *.log MACS"
                invoker.Invoke("get_bac_latest_version_log", New Object() {server, client, Nothing, "log/", "*.log", "MACS"})
            Finally
                client.Close()
            End Try

            ' The mixed-case "Ver" and the date after the version are both dropped.
            Assert.Equal("2.0.3", CStr(server.GetParameter("MACS")))
        End Sub

        <Fact>
        Public Sub UploadTakesTheNextCandidateWhenTheDeviceAnswers550()
            SeedTouchScreen()
            ' With ui.dll gone, the device answers 550 for the first candidate name.
            IO.File.Delete(_device.DevicePath("rom/ui.dll"))
            ' The test framework's assembly gives the fallback file a ProductVersion different
            ' from the controller's, so the value shows which file was read.
            _device.Seed("rom/ui_old.dll", IO.File.ReadAllBytes(GetType(FactAttribute).Assembly.Location))

            Dim result As JobResult = Upload()

            Assert.Equal(StatusValue.EndUpload, result.Statuses.Last())
            ' The ProductVersion of the fallback file, so the 550 sent the upload on to the next
            ' name instead of ending it.
            Assert.Equal(Diagnostics.FileVersionInfo.GetVersionInfo(GetType(FactAttribute).Assembly.Location).ProductVersion, result.Values("UIProductVersion"))
        End Sub

        <Fact>
        Public Sub UploadStopsBeforeSendingWhenTheDeviceRunsAnotherMajorVersion()
            SeedTouchScreen()
            ' Overwrites the seeded version with a different major version.
            _device.Seed("version.txt", "[VERSION] 2.05" & vbLf)

            Dim result As JobResult = Upload()

            ' The run ends with the exception status instead of the end status.
            Assert.Equal({StatusValue.BeginUpload, StatusValue.ExceptionUpload}, result.Statuses.ToArray())
            Assert.Contains(result.Actions, Function(a) a.StartsWith("confirm_target_server_version ! VersionMismatchException"))
            ' Nothing is sent once the version check fails.
            Assert.False(IO.File.Exists(_device.DevicePath("setting/setting.xml")))
            ' No backup zip is made either, so the check runs before both the backup and the send.
            Assert.Empty(Directory.GetFiles(_data.WorkDirectory, "*.zip"))
        End Sub

        <Fact>
        Public Sub PulseDownloadReadsTheChannelsAndTheDailyCountsAndMovesTheDefinitions()
            ' Three channels, but the daily file below only has counts for channels 1 and 2.
            _device.Seed("def/WHM_CH.DEF", ";No,Device,Channel,Constant,Start" & vbLf & "1,1,1,1.0,100" & vbLf & "2,1,2,0.5,200" & vbLf & "3,1,3,0.5,300" & vbLf)
            _device.Seed("daily/DAILY.whm", "1,150" & vbLf & "2,260" & vbLf)
            ' The second State item is the folder the definition files are moved into.
            Dim destination As String = _data.WorkPath("pulse")

            Dim result As JobResult = _device.Jobs.Run("PulseDownload", New JobRequest() With {
                .SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer,
                .WorkDirectory = _data.WorkPath("work"), .State = {"pulse", destination}})

            Assert.Equal({StatusValue.BeginPulseDownload, StatusValue.EndPulseDownload}, result.Statuses.ToArray())
            ' The first daily count of a channel is also its start value; a channel without one is reset to 0.
            Assert.Equal("1:1:150:150;2:2:260:260;3:3:0:0", result.Values("State0"))
            ' The move makes exactly one new subfolder in the destination.
            Dim moved As String = Assert.Single(Directory.GetDirectories(destination))
            Assert.True(IO.File.Exists(Path.Combine(moved, "WHM_CH.DEF")))
            ' The work copy's def folder is left empty, so the files were moved, not copied.
            Assert.Empty(Directory.GetFiles(_data.WorkPath("work", "def")))
        End Sub

        <Fact>
        Public Sub PulseDownloadSkipsBlankLinesOfTheChannelDefinitions()
            ' Holds an empty line between the rows and one at the end.
            _device.Seed("def/WHM_CH.DEF", ";No,Device,Channel,Constant,Start" & vbLf & "1,1,1,1.0,100" & vbLf & vbLf & "2,1,2,0.5,200" & vbLf & vbLf)
            _device.Seed("daily/DAILY.whm", "1,150" & vbLf & "2,260" & vbLf)

            Dim result As JobResult = _device.Jobs.Run("PulseDownload", New JobRequest() With {
                .SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer,
                .WorkDirectory = _data.WorkPath("work"), .State = {"pulse", _data.WorkPath("pulse")}})

            Assert.Equal({StatusValue.BeginPulseDownload, StatusValue.EndPulseDownload}, result.Statuses.ToArray())
            ' Only the two real channels appear; a blank line adds no empty entry.
            Assert.Equal("1:1:150:150;2:2:260:260", result.Values("State0"))
        End Sub

        <Fact>
        Public Sub SettingDownloadKeepsTheNewestSettingsFileAndMovesTheOthersIntoAStampedFolder()
            ' Both settings files carry a yyyyMMddHHmmss stamp in their names; 20240301000000 is
            ' the newer.
            _device.Seed("setting/20240101000000.xml", "<Settings>old</Settings>")
            _device.Seed("setting/20240301000000.xml", "<Settings>new</Settings>")
            _device.Seed("setting/floor.def", "1,Lobby")

            Dim result As JobResult = _device.Jobs.Run("SettingDownload", New JobRequest() With {
                .SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer,
                .WorkDirectory = _data.WorkDirectory, .Parameters = {"SettingFileInfo", "DefFolderName"}})

            Assert.Equal({StatusValue.BeginSettingDownload, StatusValue.EndSettingDownload}, result.Statuses.ToArray())
            ' The newest file is picked by its stamp in the name.
            Assert.Equal("20240301000000.xml", result.Values("SettingFileInfo"))
            Assert.StartsWith("Settings_", result.Values("DefFolderName"))
            ' The newest file is kept in the work folder with its contents.
            Assert.Equal("<Settings>new</Settings>", IO.File.ReadAllText(_data.WorkPath("20240301000000.xml")))
            ' The older settings file is not kept among the work-folder files.
            Assert.False(IO.File.Exists(_data.WorkPath("20240101000000.xml")))
            Dim folder As String = _data.WorkPath(result.Values("DefFolderName"))
            ' The stamped folder holds the newest settings file and the def file, and not the
            ' older one.
            Assert.Equal({"20240301000000.xml", "floor.def"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        End Sub

        <Fact>
        Public Sub SettingDownloadFailsWhenTheDeviceRefusesTheLogin()
            _device.Seed("setting/20240301000000.xml", "<Settings />")
            ' The device's password no longer matches the tool's; Dispose restores it for later
            ' tests.
            _device.SetPassword("changed-on-the-device")

            Dim result As JobResult = _device.Jobs.Run("SettingDownload", New JobRequest() With {
                .SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer, .WorkDirectory = _data.WorkDirectory})

            Assert.Equal({StatusValue.BeginSettingDownload, StatusValue.ExceptionSettingDownload}, result.Statuses.ToArray())
            ' The refused login comes back as protocol error 530, recorded in the action log.
            Assert.Contains(result.Actions, Function(a) a.Contains("ProtocolException: 530"))
            ' A refused login leaves the work folder without any file.
            Assert.Empty(Directory.GetFiles(_data.WorkDirectory))
        End Sub

        <Fact>
        Public Sub ALoginActionWithNoResponseToWaitForGoesOnOnceTheDeviceAnswers()
            Dim script As String = _data.WorkPath("script.xml")
            ' A four-step script of its own: a login, a telnet timeout, a command that waits for
            ' no response, and a logoff.
            IO.File.WriteAllText(script, "<?xml version=""1.0"" encoding=""utf-8""?>" &
                "<Command><DeviceCollection><DeviceEntity><SystemType>TouchScreen</SystemType><ServerType>WebServer</ServerType><ScriptCollection><ScriptEntity><Identifier>upload</Identifier><ActionCollection>" &
                "<ActionEntity><Service>Login</Service><Request>login valdev valdev-pass $</Request></ActionEntity>" &
                "<ActionEntity><Service>Custom</Service><Request>telnet timeout 10000</Request></ActionEntity>" &
                "<ActionEntity><Service>Login</Service><Request>echo answered</Request></ActionEntity>" &
                "<ActionEntity><Service>Login</Service><Request>logoff</Request></ActionEntity>" &
                "</ActionCollection></ScriptEntity></ScriptCollection></DeviceEntity></DeviceCollection></Command>")
            ' An empty Messages dictionary is enough for running the script.
            Dim manager As New Midarel.SFC.Manager.CommandManager(New Midarel.SFC.Controller.ProxyInvoker()) With {.Messages = New Dictionary(Of String, String)()}
            ' The script above in place of the shipped one.
            GetType(Midarel.SFC.Manager.CommandManager).GetField("_path", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(manager, script)
            ' Load reads the file at the path set just above, so the field has to be set first.
            manager.Load()
            Dim failures As New List(Of String)
            ' Records each action that raised an exception, with its request text and message.
            AddHandler manager.ActionExecution, Sub(sender, e)
                                                    If e.Exception IsNot Nothing Then failures.Add(e.Action.Request & " ! " & e.Exception.Message)
                                                End Sub

            ' The server's system and server types match the script's device entry, so that
            ' entry's script is run.
            manager.Execute(0, New Midarel.Entity.ServerEntity("device") With {.Address = "127.0.0.1", .SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer})

            ' No action failed, so the command that waits for no response went on once the device
            ' answered.
            Assert.Empty(failures)
        End Sub

    End Class

End Namespace
