Imports Midarel.Entity
Imports Midarel.SFC
Imports Midarel.SFC.Controller
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

''' <summary>
''' The jobs of 001 that need no device: the uploader definitions file, the report output of
''' DefFileManager and the configuration-file step of the upload script.
''' </summary>
Public Class UploadManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance of this class, so every test works in a fresh set of work
    ''' files that Dispose releases afterwards.
    ''' </summary>
    Private ReadOnly _data As New MidarelTestData()

    Public Sub Dispose() Implements IDisposable.Dispose
        _data.Dispose()
    End Sub

    <Fact>
    Public Sub UploaderDefinitionsAreWrittenAndReadBack()
        Dim order As New OrderEntity() With {.Name = "setting.csv", .ObjectType = ObjectTypes.File}
        Dim process As New ProcessEntity() With {.ProcessType = ProcessTypes.Backup}
        process.Order.Add(order)
        ' Update is 2, so the lookup with 1 below must find nothing; this shows that the third
        ' argument of GetUploader is matched against Update.
        Dim uploader As New UploaderEntity() With {.SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer, .Update = 2}
        uploader.Process.Add(process)
        Dim uploaders As New UploaderCollection()
        uploaders.Add(uploader)

        Dim manager As New UploaderManager()
        manager.Write(_data.WorkPath("uploader.xml"), uploaders)
        Dim read As UploaderCollection = manager.Read(_data.WorkPath("uploader.xml"))

        ' The file is written and read back by the same manager, so every check after this one
        ' runs on the round-tripped collection.
        Assert.Null(read.GetUploader(SystemTypes.TouchScreen, ServerTypes.WebServer, 1))
        Dim backup As ProcessEntity = read.GetUploader(SystemTypes.TouchScreen, ServerTypes.WebServer, 2).GetProcess(ProcessTypes.Backup)
        ' The order was stored as "setting.csv", so this check expects file names to match without
        ' regard to case.
        Assert.True(backup.CheckSameFileOrder("SETTING.CSV"))
        ' read(0) indexes by position, and the only uploader has no Delete process, so Nothing is
        ' expected.
        Assert.Null(read(0).GetProcess(ProcessTypes.Delete))
    End Sub

    <Fact>
    Public Sub DefFileIsWrittenFromTheTemplateIntoTheFolderOfItsReportType()
        Dim table As New System.Data.DataTable()
        table.Columns.Add("Name")
        table.Columns.Add("Rate")
        table.Rows.Add("A", "1.5")
        table.Rows.Add("B", "3")
        ' Output places its files relative to WorkDirectory, and the source path keeps only its
        ' file name, so "C:\pulse.csv" becomes pulse.def.
        Dim manager As New DefFileManager() With {.WorkDirectory = _data.WorkDirectory}
        manager.Load(SystemTypes.BACnet)

        ' The template names a folder for Daily only; Monthly, past the end of the list, stays in
        ' the work folder.
        manager.Output("C:\pulse.csv", ReportType.Monthly, "PulseSetting", table)
        manager.Output("C:\pulse.csv", ReportType.Daily, "PulseSetting", table)

        ' A "No" column numbered from 1 comes first, and each Rate is doubled: 1.5 becomes 3 and 3
        ' becomes 6. Every line, the last included, ends in CRLF.
        Dim expected As String = "No,Name,Rate" & vbCrLf & "1,A,3" & vbCrLf & "2,B,6" & vbCrLf
        Assert.Equal(expected, IO.File.ReadAllText(_data.WorkPath("pulse.def")))
        Assert.Equal(expected, IO.File.ReadAllText(_data.WorkPath("day", "pulse.def")))
    End Sub

    <Fact>
    Public Sub AacConfigStepSetsOneFieldFromTheDataFileAndKeepsTheLineEnds()
        IO.File.WriteAllText(_data.WorkPath("aac.ini"), "[aac]" & vbCrLf & "device=ctl:old:9" & vbCrLf, Text.Encoding.ASCII)
        IO.File.WriteAllText(_data.WorkPath("info.txt"), "model:A" & vbLf & "serial:XY7" & vbLf, Text.Encoding.ASCII)
        ' In the data file, the line holding "serial" splits on ":" into "serial" and "XY7", so
        ' field 1 is "XY7".
        Dim invoker As New ProxyInvoker() With {.WorkDirectory = _data.WorkDirectory}

        ' file, search text, separator, field index, new text ({0} = value from the data file),
        ' encoding, data file, its search text and field index
        invoker.Invoke("write_aac_config", New Object() {New ServerEntity(), "aac.ini,device=,:,1,new-{0},utf-8,info.txt,serial,1"})

        ' Split on ":", the target line gives "device=ctl", "old" and "9"; field 1 becomes
        ' "new-XY7". The CRLF ends stay even though the data file uses LF.
        Assert.Equal("[aac]" & vbCrLf & "device=ctl:new-XY7:9" & vbCrLf, IO.File.ReadAllText(_data.WorkPath("aac.ini")))
    End Sub

    <Fact>
    Public Sub VersionSegmentsOfLettersOnlyCompareByTheirLetters()
        Dim manager As New Midarel.Manager.UpgradeManager()

        ' "beta" sorts before "rc" by its letters, so the result is negative, and the swapped call
        ' below gives a positive one.
        Assert.True(manager.CompareTargetVersion("ROM", New Dictionary(Of String, String) From {{"ROM", "1.2.beta"}}, New Dictionary(Of String, String) From {{"ROM", "1.2.rc"}}) < 0)
        Assert.True(manager.CompareTargetVersion("ROM", New Dictionary(Of String, String) From {{"ROM", "1.2.rc"}}, New Dictionary(Of String, String) From {{"ROM", "1.2.beta"}}) > 0)
    End Sub

End Class
