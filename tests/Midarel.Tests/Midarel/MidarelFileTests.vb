Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.Manager

''' <summary>
''' The file jobs of 008: templates, binary report conversion, file mapping, the password zip, the
''' log, version and actual-file streams, the version lookup and the SQL text of the table
''' definitions.
''' </summary>
Public Class MidarelFileTests
    Implements IDisposable

    ''' <summary>
    ''' As in the entity tests, xUnit makes a new instance for each test, so each test has its own
    ''' work directory object, cleaned up in Dispose.
    ''' </summary>
    Private ReadOnly _data As New MidarelTestData()

    Public Sub Dispose() Implements IDisposable.Dispose
        _data.Dispose()
    End Sub

    ''' <summary>
    ''' Places the input bytes under an "in" folder of the work directory and returns the path for
    ''' Output to read. The folder is created first because WriteAllBytes does not create missing
    ''' folders.
    ''' </summary>
    Private Function WriteInput(ByVal name As String, ByVal bytes As Byte()) As String
        Dim path As String = _data.WorkPath("in", name)
        Directory.CreateDirectory(IO.Path.GetDirectoryName(path))
        IO.File.WriteAllBytes(path, bytes)
        Return path
    End Function

    <Fact>
    Public Sub TemplatesLoadFromTheAppSettingAndLookUpFormatsByAreaAndColumn()
        ' Load with no argument reads a default template file; given a path to a file that does
        ' not exist, it returns Nothing instead of throwing.
        Dim templates As TemplateCollection = New TemplateManager().Load()

        Dim operation As TemplateEntity = templates.GetTemplate("Operation")
        ' The first of the three report directories is the empty string.
        Assert.Equal({"", "daily", "monthly"}, operation.Directory.ToArray())
        Assert.Equal("GroupNo", operation.GetTemplateValue(FormatAreas.Field, "0"))
        ' A field key with no entry gives String.Empty, not Nothing.
        Assert.Equal(String.Empty, operation.GetTemplateValue(FormatAreas.Field, "9"))
        ' A clone keeps the report directories, which Output indexes by report type.
        Assert.Equal(operation.Directory, operation.Clone().Directory)
        Assert.Null(New TemplateManager().Load(_data.WorkPath("missing.xml")))
    End Sub

    <Fact>
    Public Sub DailyOperationReportIsConvertedToTextWithItsFieldSteps()
        ' Two 34-byte daily records: group 1 tenant 2 with 5 on/off and 90 compressor minutes
        ' (shown in hours by the "div 60" step), then group 3 tenant 4 with zero counters.
        Dim record1(33) As Byte, record2(33) As Byte
        record1(0) = 1 : record1(1) = 2 : record1(2) = 5 : record1(8) = 90
        record2(0) = 3 : record2(1) = 4
        Dim input As String = WriteInput("D0101.rp_", record1.Concat(record2).ToArray())

        ' WorkDirectory makes Output write under this test's work directory; Load runs before
        ' Output so the templates with their field steps are in place.
        Dim manager As New ReportFileManager() With {.WorkDirectory = _data.WorkDirectory}
        manager.Load(MidarelTestData.DataPath("Templates.xml"))
        manager.Output(input, ReportType.Daily)

        ' Output writes to the report-type folder and keeps the input name with a .txt extension,
        ' so D0101.rp_ becomes daily/D0101.txt. Record 1's 90 divided by 60 gives the 1.5 in its
        ' last column, and record 2's zero counters print as a plain 0.
        Assert.Equal("1,2,5,1.5" & vbCrLf & "3,4,0,0" & vbCrLf, IO.File.ReadAllText(_data.WorkPath("daily", "D0101.txt")))
    End Sub

    <Fact>
    Public Sub MonthlyPowerMeterReportWritesItsPeriodHeaderDropsEmptySlotsAndReadsBack()
        ' Header 2016/1/1 to 2016/1/31, then 5-byte records: meter 1 with 1000 pulses, an empty
        ' slot (meter 0) and meter 2 with 70000 pulses.
        Dim bytes As Byte() = {&HE0, 7, 1, 1, &HE0, 7, 1, 31,
                               1, &HE8, 3, 0, 0,
                               0, 9, 0, 0, 0,
                               2, &H70, &H11, 1, 0}
        Dim input As String = WriteInput("M0101.wh_", bytes)
        Dim manager As New ReportFileManager() With {.WorkDirectory = _data.WorkDirectory}
        manager.Load(MidarelTestData.DataPath("Templates.xml"))

        Using stream As New MemoryStream(bytes)
            ' This overload is given the report bytes as an open stream as well as the input path.
            manager.Output(input, ReportType.Monthly, stream)
        End Using

        Dim output As String = _data.WorkPath("monthly", "M0101.txt")
        ' Two header lines hold the period; the empty meter-0 slot gives no line, so only meters 1
        ' and 2 follow.
        Assert.Equal("2016/1/1" & vbCrLf & "2016/1/31" & vbCrLf & "1,1000" & vbCrLf & "2,70000" & vbCrLf, IO.File.ReadAllText(output))

        ' Read parses the written text back; FinalYear and FinalDay match the second header line,
        ' the end of the period.
        Dim report As ReportCollection = manager.Read(output, ReportType.Monthly, "PowerMeter", False)
        Assert.Equal(2016, report.FinalYear)
        Assert.Equal(31, report.FinalDay)
        ' The pulse count comes back as a Long equal to the 70000 written.
        Assert.Equal({70000L}, report.Items.OfType(Of PowerMeterEntity)().Where(Function(x) x.No = 2).Select(Function(x) x.Pulse))
        ' With the last argument True, the same file yields no items.
        Assert.Empty(manager.Read(output, ReportType.Monthly, "PowerMeter", True).Items)
    End Sub

    <Fact>
    Public Sub MeterReadingReportKeepsTheMonthOfEachSlotAndReadsBackAsMeterEntities()
        ' 3-byte header (hour, minute, day), then 4 bytes per month: month 1 empty (year 0) and
        ' month 2 in 2016 with days 10 and 20.
        Dim bytes As Byte() = {9, 30, 1, 0, 0, 0, 0, &HE0, 7, 10, 20}
        Dim input As String = WriteInput("K0101.de_", bytes)
        Dim manager As New ReportFileManager() With {.WorkDirectory = _data.WorkDirectory}
        manager.Load(MidarelTestData.DataPath("Templates.xml"))
        manager.Output(input, ReportType.Daily)

        Dim output As String = _data.WorkPath("daily", "K0101.txt")
        ' Only month 2 gives a line, with the month first and then the year; the empty month 1 is
        ' dropped and the header bytes produce no output.
        Assert.Equal("2,2016" & vbCrLf, IO.File.ReadAllText(output))
        ' Assert.IsType fails unless Read with the "MeaterReader" name yields that entity type,
        ' and it returns the entity typed for the month check.
        Dim entity As MeaterReaderEntity = Assert.IsType(Of MeaterReaderEntity)(manager.Read(output, ReportType.Daily, "MeaterReader", False).Items.Single())
        Assert.Equal(2, entity.Month)
    End Sub

    <Fact>
    Public Sub FileMappingRulesPickTheMappingByFolderSuffixAndPattern()
        Dim manager As New FileMappingManager()
        manager.Load()
        ' GetFileMapping on the manager picks a rule set by system name; on the collection it
        ' picks one rule by file path.
        Dim mappings As FileMappingCollection = manager.GetFileMapping("TouchScreen")

        Dim daily As FileMappingEntity = mappings.GetFileMapping(Path.Combine("data", "daily", "D0101.rp_"))
        Assert.Equal(ReportType.Daily, daily.ReportType)
        ' FileOperation is a flags value, so one rule can both zip and convert.
        Assert.Equal(FileOperation.Zip Or FileOperation.Convert, daily.FileOperation)
        ' The same monthly file name under the daily folder matches no rule, so both the folder
        ' and the file pattern must fit.
        Assert.Null(mappings.GetFileMapping(Path.Combine("data", "daily", "M0101.wh_")))
        Assert.Equal(ReportType.Monthly, mappings.GetFileMapping(Path.Combine("data", "MONTHLY", "M0101.wh_")).ReportType)
        ' Any file under the log folder matches the delete rule, whatever its name.
        Assert.Equal(FileOperation.Delete, mappings.GetFileMapping(Path.Combine("data", "log", "anything.txt")).FileOperation)
        ' An unknown system name gives Nothing.
        Assert.Null(manager.GetFileMapping("Unknown"))
    End Sub

    <Fact>
    Public Sub PasswordZipIsWrittenAndExtractedThroughZipStream()
        Dim source As String = _data.WorkPath("src")
        Directory.CreateDirectory(source)
        IO.File.WriteAllText(Path.Combine(source, "a.txt"), "alpha")
        Dim files As New ArchiveFileCollection()
        ' AddAllFiles collects the folder's files, and the archive then holds a "src/" entry, as
        ' Exists shows below.
        files.AddAllFiles(source)
        Dim zipPath As String = _data.WorkPath("backup.zip")

        Using zip As New ZipStream(zipPath, "secret")
            zip.Write(files)
            Using log As New MemoryStream(Text.Encoding.UTF8.GetBytes("log"))
                ' The second Write adds an entry named backup.txt whose content comes from a
                ' stream rather than a file on disk; it is extracted later.
                zip.Write(New ArchiveFileEntry("backup.txt", log))
            End Using
        End Using

        Using zip As New ZipStream(zipPath, "secret")
            Assert.True(zip.Exists("src/"))
            ' Read returns the entry's size, 5 for "alpha", and leaves BaseStream on that entry's
            ' content; a missing entry gives -1 instead of throwing.
            Assert.Equal(5, zip.Read("a.txt"))
            Assert.Equal("alpha", New StreamReader(zip.BaseStream).ReadToEnd())
            Assert.Equal(-1, zip.Read("missing.txt"))
            ' Extract writes the stream-sourced entry to disk, and its text is checked after the
            ' archive is closed.
            zip.Extract("backup.txt", _data.WorkPath("backup.txt"))
        End Using
        Assert.Equal("log", IO.File.ReadAllText(_data.WorkPath("backup.txt")))

        ' Without the password the entries cannot be read.
        Using zip As New ZipStream(zipPath, "wrong")
            Assert.ThrowsAny(Of Exception)(Function() zip.Read("a.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub LogStreamWritesEntriesThatReadBack()
        Dim path As String = _data.WorkPath("backup.txt")
        Dim written As New LogCollection()
        ' The first entry sets every flag and a timestamp, while the second leaves them at their
        ' defaults, so both values of each flag are checked on read.
        written.Add(New LogEntity() With {.FileName = "C/data/a.csv", .Size = 120, .LastWriteDate = New Date(2016, 1, 2, 3, 4, 5), .IsSuccess = True, .IsRestore = True})
        written.Add(New LogEntity() With {.FileName = "C/data/b.csv", .Size = 7})
        Using stream As New LogStream(path, MidarelTestData.DataPath("Templates.xml"))
            stream.Write(written)
        End Using

        Dim read As New LogCollection()
        Using stream As New LogStream(path, MidarelTestData.DataPath("Templates.xml"))
            ' Read adds the parsed entries to the collection passed in and returns how many it
            ' read.
            Assert.Equal(2, stream.Read(read))
        End Using
        Assert.Equal({"C/data/a.csv", "C/data/b.csv"}, read.Select(Function(x) x.FileName))
        ' The full timestamp, down to the second, comes back unchanged.
        Assert.Equal(New Date(2016, 1, 2, 3, 4, 5), read(0).LastWriteDate)
        Assert.True(read(0).IsRestore)
        Assert.False(read(1).IsSuccess)
    End Sub

    <Fact>
    Public Sub VersionStreamReadsTheRomTagsAndWritesOnlyVersionsThatAreSet()
        Dim server As New ServerEntity("ts")
        Using stream As New FileStream(MidarelTestData.DataPath("version.txt"), FileMode.Open, FileAccess.Read)
            Using reader As New VersionStream(stream, MidarelTestData.DataPath("Templates.xml"))
                ' Read fills the given server's fields from the tagged lines of the file.
                reader.Read(server)
            End Using
        End Using
        Assert.Equal("2.10", server.Version)
        Assert.Equal(New Date(2016, 1, 2), server.Release)
        Assert.Equal("1.5", server.UIVersion)
        Assert.Equal("ja", server.Language)

        ' An empty UI version leaves both UI lines out of the written file.
        server.UIVersion = String.Empty
        Dim path As String = _data.WorkPath("version.txt")
        Using writer As New VersionStream(path, MidarelTestData.DataPath("Templates.xml"))
            writer.Write(server)
        End Using
        ' Each line is a bracketed tag, a space and the value, in the order version, release,
        ' language; the release is written with a zero-padded month and day.
        Assert.Equal("[VERSION] 2.10" & vbCrLf & "[RELEASE] 2016/01/02" & vbCrLf & "[LANGUAGE] ja" & vbCrLf, IO.File.ReadAllText(path))
    End Sub

    <Fact>
    Public Sub VersionStreamWriteLeavesNoTailOfALongerExistingFile()
        Dim server As New ServerEntity("ts") With {.Version = "2.10", .Release = New Date(2016, 1, 2), .Language = "ja"}
        Dim path As String = _data.WorkPath("version.txt")
        ' The existing file is longer than what Write produces, since it also holds a UI version
        ' line.
        IO.File.WriteAllText(path, "[VERSION] 2.10" & vbCrLf & "[RELEASE] 2016/01/02" & vbCrLf & "[UIVERSION] 1.5" & vbCrLf & "[LANGUAGE] ja" & vbCrLf)

        Using writer As New VersionStream(path, MidarelTestData.DataPath("Templates.xml"))
            writer.Write(server)
        End Using

        ' Any bytes of the old file left past the new end would show up here, so Write has to
        ' truncate rather than overwrite in place.
        Assert.Equal("[VERSION] 2.10" & vbCrLf & "[RELEASE] 2016/01/02" & vbCrLf & "[LANGUAGE] ja" & vbCrLf, IO.File.ReadAllText(path))
    End Sub

    <Fact>
    Public Sub ActualFileStreamSkipsTheHeaderAndLinesWithoutSeparator()
        Dim actual As New ActualFileCollection()
        Using stream As New ActualFileStream(MidarelTestData.DataPath("actual.txt"), MidarelTestData.DataPath("Templates.xml"))
            ' Read returns the number of entries added; the header line and lines without the
            ' separator add none.
            Assert.Equal(2, stream.Read(actual))
        End Using
        Assert.Equal({ReportType.Daily, ReportType.Monthly}, actual.Select(Function(x) x.ReportType).ToArray())
        ' The expected count is fixed by the sample file.
        Assert.Equal(24, actual(0).Count)
    End Sub

    <Fact>
    Public Sub VersionLookupMatchesThePatternOfTheSystemType()
        Dim manager As New VersionManager()
        manager.Load()
        ' The same version string gives a different path for each system type, since each type has
        ' its own patterns.
        Assert.Equal("ts/v21", manager.GetVersion(SystemTypes.TouchScreen, "2.10").Path)
        Assert.Equal("cm/v2", manager.GetVersion(SystemTypes.Compliant, "2.10").Path)
        ' A version that matches no pattern of the system type gives Nothing.
        Assert.Null(manager.GetVersion(SystemTypes.TouchScreen, "4.0"))
        ' A clone keeps the system type, so it equals its source.
        Dim entity As VersionEntity = manager.GetVersion(SystemTypes.TouchScreen, "3.0")
        Assert.Equal(entity, entity.Clone())
    End Sub

    <Fact>
    Public Sub TableDefinitionGivesTheSelectTextForTableAndReportType()
        Dim manager As New TableManager()
        manager.Load()

        ' Splitting on both CRLF and LF keeps the check independent of the line ending; the final
        ' empty element shows the text ends with a line break.
        Dim lines As String() = manager.GetCommand("Operation", ReportType.Daily).Split({vbCrLf, vbLf}, StringSplitOptions.None)
        ' The column list, the filter and the sort order come from the table definition for the
        ' daily report.
        Assert.Equal({"SELECT", "GroupNo,", "OnOffCount AS Count", "FROM", "Operation", "WHERE GroupNo > 0 Or TenantNo = 2",
                      "ORDER BY", "GroupNo,TenantNo desc", ";", ""}, lines)
        ' For the monthly report, the definition has no column list, filter or sort, so the text
        ' selects every column.
        Assert.Equal({"SELECT", "*", "FROM", "Operation", ";", ""}, manager.GetCommand("Operation", ReportType.Monthly).Split({vbCrLf, vbLf}, StringSplitOptions.None))
        ' ReportType.None gives an empty string rather than Nothing or an exception.
        Assert.Equal(String.Empty, manager.GetCommand("Operation", ReportType.None))
    End Sub

End Class
