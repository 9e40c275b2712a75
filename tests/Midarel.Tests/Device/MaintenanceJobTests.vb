Imports Midarel.IT

Namespace Device

    ''' <summary>
    ''' The jobs of 002's OperationController against the controller on 127.0.0.1, run by the
    ''' scripts of the shipped Data/Command.xml. Each job works in a new folder
    ''' &lt;BackupDirectory&gt;/&lt;name&gt;/&lt;yyyyMMddHHmmss&gt;.
    ''' </summary>
    <Collection(DeviceCollection.Name)>
    Public Class MaintenanceJobTests
        Implements IDisposable

        ''' <summary>
        ''' Device fixture shared by every test class in the collection, so files and the password
        ''' set on the device outlast a single test; each test therefore starts by clearing it.
        ''' </summary>
        Private ReadOnly _device As DeviceFixture
        ''' <summary>
        ''' Work folders for this test only; Dispose releases them after each test.
        ''' </summary>
        Private ReadOnly _data As New MidarelTestData()

        ''' <summary>
        ''' The test framework builds a new instance for each test. Clearing the shared device here
        ''' keeps files seeded by an earlier test from changing this test's result.
        ''' </summary>
        Public Sub New(ByVal device As DeviceFixture)
            _device = device
            _device.Clear()
        End Sub

        ''' <summary>
        ''' Runs after each test, so each job's backup and restore folders are released before the
        ''' next test builds its own.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _data.Dispose()
        End Sub

        ''' <summary>
        ''' When no request is given, it uses a TCS web-server request. Operation, BackupDirectory
        ''' and RestoreDirectory are always overwritten, even on a request passed in, so every job
        ''' reads and writes under this test's own work folders.
        ''' </summary>
        Private Function Run(ByVal job As String, ByVal operation As Operation, Optional ByVal request As JobRequest = Nothing) As JobResult
            request = If(request, New JobRequest() With {.SystemType = SystemTypes.TCS, .ServerType = ServerTypes.WebServer})
            request.Operation = operation
            request.BackupDirectory = _data.WorkPath("backup")
            request.RestoreDirectory = _data.WorkPath("restore")
            ' The fixture's job runner does the work; the result carries the reported statuses,
            ' the named values and the action log.
            Return _device.Jobs.Run(job, request)
        End Function

        ''' <summary>The work folder of the job that ran last.</summary>
        Private Function JobFolder() As String
            ' The job folders are named by their yyyyMMddHHmmss stamp, so ordering them as text is
            ' ordering them in time. For example, 20160520100001 sorts after 20160520100000, and
            ' Last takes the newest. It throws if the "device" folder holds no job folder.
            Return Directory.GetDirectories(_data.WorkPath("backup", "device")).OrderBy(Function(f) f).Last()
        End Function

        <Fact>
        Public Sub InitializeReadsTheRomAndWebVersions()
            ' The version file marks the ROM version with <VERSION> and the UI version with
            ' [UIVERSION]; the job must read the value after each marker.
            _device.Seed("version.txt", "<VERSION> 1.23" & vbLf & "[UIVERSION] 2.00" & vbLf)
            ' Only the version token inside the comment block is expected back ("2.1.0"), not the
            ' date in parentheses after it.
            _device.Seed("web/version.js", "/*" & vbLf & " * 2.1.0 (16/05/20)" & vbLf & " */" & vbLf)

            ' Parameters names the values the job must return. "ROM" and "WEB" come back beside
            ' the Version and UIVersion values the job fills in anyway.
            Dim result As JobResult = Run("Initialize", Operation.Initialize, New JobRequest() With {
                .SystemType = SystemTypes.TCS, .ServerType = ServerTypes.WebServer, .Parameters = {"ROM", "WEB"}})

            ' Exactly these two statuses: no other state may be reported between start and
            ' success.
            Assert.Equal({OperationState.Initialize, OperationState.InitializeSucceed}, result.Statuses.ToArray())
            Assert.Equal("1.23", result.Values("Version"))
            Assert.Equal("2.00", result.Values("UIVersion"))
            ' The ROM value is the same version as "Version", taken from the same version.txt
            ' line.
            Assert.Equal("1.23", result.Values("ROM"))
            Assert.Equal("2.1.0", result.Values("WEB"))
        End Sub

        <Fact>
        Public Sub SettingRunsTheDeviceCommandsThenTakesTheNewAddressOnceItAnswers()
            ' Seeded empty, so the only way it can hold the mask asserted below is a write by the
            ' job's device commands.
            _device.Seed("netmask.txt", "")

            Dim result As JobResult = Run("Setting", Operation.Setting, New JobRequest() With {
                .Name = "127.0.0.1", .SystemType = SystemTypes.TCS, .ServerType = ServerTypes.WebServer})

            Assert.Equal({OperationState.Setting, OperationState.SettingSucceed}, result.Statuses.ToArray())
            Assert.Equal("255.255.255.0", IO.File.ReadAllText(_device.DevicePath("netmask.txt")).Trim())
            ' The action log shows both the echo and the ping check passed before the job took the
            ' address.
            Assert.Contains(result.Actions, Function(a) a.StartsWith("Echo OK:True / PingCheck OK:True"))
        End Sub

        <Fact>
        Public Sub TruncateDeletesOnlyWhatTheMappingOfEachChosenGroupMarks()
            ' Of the two alarm files, only a.csv is expected to go. This shows the group's mapping
            ' marks particular files and does not empty the folder.
            _device.Seed("alarm/a.csv", "1")
            _device.Seed("alarm/keep.txt", "2")
            ' Sits in a subfolder, so the trend mapping must reach below the group's top folder.
            _device.Seed("trend/2016/t.csv", "3")
            ' History is not among the chosen groups, so this file must survive.
            _device.Seed("history/h.csv", "4")

            ' TruncateGroup is a flag set; Or chooses Alarm and Trend together in one job.
            Dim result As JobResult = Run("Truncate", Operation.Truncate, New JobRequest() With {
                .SystemType = SystemTypes.TCS, .ServerType = ServerTypes.WebServer,
                .TruncateGroup = TruncateGroup.Alarm Or TruncateGroup.Trend})

            ' Truncate reports under the Setting states. Only the first and last statuses are
            ' compared, so steps reported between them do not matter.
            Assert.Equal({OperationState.Setting, OperationState.SettingSucceed}, {result.Statuses.First(), result.Statuses.Last()})
            Assert.Equal({"keep.txt"}, Directory.GetFileSystemEntries(_device.DevicePath("alarm")).Select(Function(f) Path.GetFileName(f)).ToArray())
            Assert.Empty(Directory.GetFileSystemEntries(_device.DevicePath("trend")))
            Assert.True(IO.File.Exists(_device.DevicePath("history/h.csv")))
        End Sub

        <Fact>
        Public Sub BackupPacksTheDataFilesIntoThePasswordZipOfTheJobFolder()
            _device.Seed("data/a.csv", "1,2,3")
            _device.Seed("data/b.csv", "4,5")

            ' Asking for "traffic" makes the job return it as a named value.
            Dim result As JobResult = Run("Backup", Operation.Backup, New JobRequest() With {
                .SystemType = SystemTypes.TCS, .ServerType = ServerTypes.WebServer, .Parameters = {"traffic"}})

            Assert.Equal({OperationState.Backup, OperationState.BackupSucceed}, {result.Statuses.First(), result.Statuses.Last()})
            ' Equals the 5 bytes of "1,2,3" plus the 3 bytes of "4,5" seeded above.
            Assert.Equal("8", result.Values("traffic"))
            ' The archive is opened with the same password the job used to write it; with another
            ' password it could not be read.
            Using archive As New Midarel.File.ZipStream(Path.Combine(JobFolder(), "backup.zip"), "device-zip")
                ' Read loads the entry into BaseStream, which is then turned into the bytes
                ' checked below.
                archive.Read("data/a.csv")
                Assert.Equal("1,2,3", Text.Encoding.UTF8.GetString(archive.BaseStream.ToArray()))
                Assert.True(archive.Exists("data/b.csv"))
                ' Besides the data files, the archive carries a backup.txt written by the job.
                Assert.True(archive.Exists("backup.txt"))
            End Using
        End Sub

        <Fact>
        Public Sub RestoreWritesTheFilesOfTheChosenBackupBackToTheDevice()
            _device.Seed("data/a.csv", "1,2,3")
            _device.Seed("data/b.csv", "4,5")
            ' A real backup gives the restore a zip in the form the program writes, rather than
            ' one built by hand.
            Run("Backup", Operation.Backup)
            Directory.CreateDirectory(_data.WorkPath("restore"))
            ' JobFolder is read before the device is cleared; it points to the local backup, which
            ' the clear does not touch.
            IO.File.Copy(Path.Combine(JobFolder(), "backup.zip"), _data.WorkPath("restore", "backup.zip"))
            ' Emptying the device means the file contents asserted below can only come from the
            ' zip.
            _device.Clear()

            Dim result As JobResult = Run("Restore", Operation.Restore)

            Assert.Equal({OperationState.Restore, OperationState.RestoreSucceed}, {result.Statuses.First(), result.Statuses.Last()})
            Assert.Equal("1,2,3", IO.File.ReadAllText(_device.DevicePath("data/a.csv")))
            Assert.Equal("4,5", IO.File.ReadAllText(_device.DevicePath("data/b.csv")))
        End Sub

        <Fact>
        Public Sub DownloadFetchesTheDataFilesIntoTheJobFolder()
            _device.Seed("data/a.csv", "1,2,3")
            _device.Seed("data/b.csv", "4,5")

            Dim result As JobResult = Run("Download", Operation.Download)

            Assert.Equal({OperationState.Download, OperationState.DownloadSucceed}, {result.Statuses.First(), result.Statuses.Last()})
            ' The fetched files land flat in the job folder (a.csv, not data/a.csv), next to a
            ' download.zip of them.
            Assert.Equal("1,2,3", IO.File.ReadAllText(Path.Combine(JobFolder(), "a.csv")))
            Assert.Equal("4,5", IO.File.ReadAllText(Path.Combine(JobFolder(), "b.csv")))
            Assert.True(IO.File.Exists(Path.Combine(JobFolder(), "download.zip")))
        End Sub

        <Fact>
        Public Sub UpdateComparesTheDeviceLogVersionsWithThePackageAndSendsItsFiles()
            ' Three log lines, one per component. AAC reads as 050 and MACS as 2.0.3; the library
            ' is the token after its Ver prefix.
            _device.Seed("log/aac.log", "2016/05/20 10:00:00,AAC,Application start,Warm Start Ver050-00-00B" & vbLf &
                                        "2016/05/20 10:00:01,AAC,BACnet library initialize,Ver141-klv44NP14040702 x" & vbLf &
                                        "2016/05/20 10:00:02,MACS,Software start,VER 2.0.3 12 Nov 2014" & vbLf)
            ' A web-view BACnet server: its package carries a newer AAC, the same library and an older MACS.
            WriteVersionUpPackage(_data.WorkPath("restore", "versionup.zip"), "BACnetAAC:051" & vbLf & "BACnetLib:141-klv44NP14040702" & vbLf & "MACS:2.0.1" & vbLf)

            ' A BACnet web-view server with ModelNo 2. The named parameters ask for the comparison
            ' results.
            Dim result As JobResult = Run("Update", Operation.Update, New JobRequest() With {
                .SystemType = SystemTypes.BACnet, .ServerType = ServerTypes.BacnetWebview, .ModelNo = 2,
                .Parameters = {"UpgradeKeys", "Unnecessary", "SameVersion"}})

            Assert.Equal({OperationState.Update, OperationState.UpdateSucceed}, {result.Statuses.First(), result.Statuses.Last()})
            ' AAC (051 over 050) and the library (the same version) are listed. MACS is left out
            ' because the package's 2.0.1 is older than the device's 2.0.3.
            Assert.Equal("BACnetAAC;BACnetLib", result.Values("UpgradeKeys"))
            ' False because at least one key needs the upgrade.
            Assert.Equal("False", result.Values("Unnecessary"))
            ' True because the library version in the package equals the one in the device log.
            Assert.Equal("True", result.Values("SameVersion"))
            ' The package's file was written to the device under its archive path.
            Assert.Equal("aac", IO.File.ReadAllText(_device.DevicePath("bin/aac.bin")))
        End Sub

        <Fact>
        Public Sub UpdateReadsTheSoftwareVersionAfterAMixedCaseVerPrefix()
            ' "Ver" is mixed case and followed by two spaces and a date. The version must still be
            ' cut out as the token after the prefix.
            _device.Seed("log/aac.log", "2016/05/20 10:00:02,MACS,Software start,Ver 2.0.3  12 Nov 2014 18:36:10" & vbLf)
            WriteVersionUpPackage(_data.WorkPath("restore", "versionup.zip"), "MACS:2.0.1" & vbLf)

            Dim result As JobResult = Run("Update", Operation.Update, New JobRequest() With {
                .SystemType = SystemTypes.BACnet, .ServerType = ServerTypes.BacnetWebview, .ModelNo = 2, .Parameters = {"MACS"}})

            ' Only the version token is kept; the date and time after it are dropped.
            Assert.Equal("2.0.3", result.Values("MACS"))
        End Sub

        ''' <summary>An upgrade package as the program's own zip, log and template classes write it.</summary>
        Private Sub WriteVersionUpPackage(ByVal file As String, ByVal upgrade As String)
            ' The restore folder may not exist yet, and the zip is created inside it.
            Directory.CreateDirectory(Path.GetDirectoryName(file))
            ' Templates.xml is read from the Data folder beside the test binaries, the folder the
            ' program's log class also uses.
            Dim template As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "Templates.xml")
            Dim log As New Midarel.Entity.LogCollection()
            ' One entry marked as written and restorable. Its size of 3 matches the three ASCII
            ' bytes of "aac" packed below.
            log.Add(New Midarel.Entity.LogEntity() With {.FileName = "bin/aac.bin", .Size = 3, .LastWriteDate = Date.Now, .IsSuccess = True, .IsRestore = True})
            ' The log is written through the program's own class, so backup.txt has the format the
            ' update job parses.
            Using stream As New Midarel.File.LogStream(_data.WorkPath("backup.txt"), template)
                stream.Write(log)
            End Using
            ' Same archive password as the job's other zips; otherwise the update job could not
            ' open the package.
            Using archive As New Midarel.File.ZipStream(file, "device-zip")
                archive.Write(New MemoryStream(Text.Encoding.ASCII.GetBytes("aac")), "bin/aac.bin")
                ' upgrade.txt holds one "key:version" line per component and is what the job
                ' compares with the device log.
                archive.Write(New Midarel.Entity.ArchiveFileEntry("upgrade.txt", New MemoryStream(Text.Encoding.ASCII.GetBytes(upgrade))))
                ' The backup.txt written above is read back as bytes and packed as its own entry.
                archive.Write(New Midarel.Entity.ArchiveFileEntry("backup.txt", New MemoryStream(IO.File.ReadAllBytes(_data.WorkPath("backup.txt")))))
            End Using
        End Sub

    End Class

End Namespace
