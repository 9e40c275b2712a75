Imports System.Diagnostics
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Namespace SFC

    ''' <summary>
    ''' The controller text files of 007 that use the templates of Data/en-US/Templates.xml: the
    ''' DefNo history, the pulse-check result and history, and the definition files read back.
    ''' </summary>
    Public Class SfcFileTests
        Implements IDisposable

        ''' <summary>
        ''' xUnit builds a new instance of the class for each test, so each test gets a scratch
        ''' folder of its own under the temp path.
        ''' </summary>
        Private ReadOnly _data As New SfcTestData()

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Deletes the scratch folder with everything in it, so files written by one test are
            ' never seen by the next.
            _data.Dispose()
        End Sub

        <Fact>
        Public Sub DefNoFileIsWrittenFromTheTemplateAndReadBack()
            Dim collection As New DefNoCollection()
            collection.Add(New DefNoEntity(3, "serial 3"))
            collection.Add(New DefNoEntity(4, "serial 4"))
            Dim path As String = _data.WorkPath("defno.txt")

            Dim manager As New DefNoManager()
            ' The templates have to be loaded before Write, because the header line and the row
            ' layout come from the shipped Templates.xml and not from the collection.
            manager.Load(SfcTestData.DataPath("Templates.xml"))
            manager.Write(path, collection)

            ' The header comes first, then one "number,information" row per entry in the order
            ' added, and every line ends in CRLF, the last one too.
            Assert.Equal(";No,Information" & vbCrLf & "3,serial 3" & vbCrLf & "4,serial 4" & vbCrLf, IO.File.ReadAllText(path))
            Dim read As DefNoCollection = manager.Read(path)
            Assert.Equal(2, read.Count)
            ' The second entry read back equals the second entry written, so Read keeps the rows
            ' in file order.
            Assert.Equal(New DefNoEntity(4, "serial 4"), read(1))
            ' A file that is not there reads as an empty collection instead of raising an error.
            Assert.Empty(manager.Read(_data.WorkPath("missing.txt")))
        End Sub

        <Fact>
        Public Sub PulseCheckWritesTheResultAndAHistoryBesideIt()
            Dim first As New PulseCheckEntity() With {.DeviceID = 21, .ChannelNo = 2, .ConstantPulse = 0.1, .PulseStartValue = 1000, .PulsePresentValue = 1000}
            Dim readings As New List(Of PulseCheckEntity) From {first}
            ' The start time names the history file: 2024-05-06 07:08 becomes "202405060708.csv"
            ' in the folder of the result file.
            Dim start As New DateTime(2024, 5, 6, 7, 8, 0)
            Dim resultPath As String = _data.WorkPath("pulse.csv")

            Dim manager As New PulseCheckFileManager(resultPath, False, start)
            manager.Load(SfcTestData.DataPath("Templates.xml"))
            manager.WritePulseHistory(readings)
            ' The same entity is changed between the two history writes, so the second row records
            ' 1250 where the first recorded 1000.
            first.PulsePresentValue = 1250
            manager.WritePulseHistory(readings)
            manager.Close()
            manager.WritePulseResult(readings)

            ' Pulses are present minus start, 1250 - 1000 = 250, and power is pulses times the
            ' constant, 250 * 0.1 = 25.0, written with one decimal.
            Assert.Equal("Unit,Channel,Constant,Pulses,Power" & vbCrLf & "1,2,0.1,250,25.0" & vbCrLf, IO.File.ReadAllText(resultPath))
            Dim history As String() = IO.File.ReadAllLines(_data.WorkPath("202405060708.csv"))
            Assert.Equal({"Channel" & vbTab & "1-2", "Constant" & vbTab & "0.1"}, history.Take(2).ToArray())
            ' Two header lines plus one row for each WritePulseHistory call makes four lines.
            Assert.Equal(4, history.Length)
            Assert.EndsWith(vbTab & "1000", history(2))
            Assert.EndsWith(vbTab & "1250", history(3))
        End Sub

        <Fact>
        Public Sub DefinitionFilesAreReadBackIntoTheSettings()
            Dim folder As String = _data.WorkPath("def")
            Directory.CreateDirectory(folder)
            ' The array holds 51 bytes, all zero except the ones set below.
            Dim report(50) As Byte
            ' Byte 0 gives the hour and byte 1 the minute of the daily report (9 and 30 make
            ' 09:30), and byte 2 the monthly report day.
            report(0) = 9 : report(1) = 30 : report(2) = 25
            ' March 2024: the year is stored low byte first at 11 and 12, the two days at 13 and 14.
            report(11) = 2024 Mod 256 : report(12) = 2024 \ 256 : report(13) = 10 : report(14) = 20
            IO.File.WriteAllBytes(IO.Path.Combine(folder, "report.dat"), report)
            ' Only floors 1 and 2 exist in the settings, so row 9 of this file finds no floor and
            ' its name goes nowhere.
            IO.File.WriteAllLines(IO.Path.Combine(folder, "floor.def"), {";No,Name", "1,Lobby", "2,Office", "9,Unknown"})
            For Each name In {"tenant.def", "area.def", "anbun.def"}
                IO.File.WriteAllText(IO.Path.Combine(folder, name), ";No,Name" & vbCrLf)
            Next
            ' The floors exist before the reading with no names, and the reading fills in each
            ' name by its number.
            Dim settings As New Settings(SystemTypes.TouchScreen) With {.SystemModelNo = 1}
            settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(1))
            settings.ZoneNameSetting.FloorNames.Add(New ZoneNameEntity(2))

            Dim manager As New ReadDefFileManager(settings)
            manager.ReadDefFileSetting(folder)

            Assert.Equal(New TimeSpan(9, 30, 0), settings.SystemSetting.DailyReport.TimeOfDay)
            Assert.Equal(25, settings.SystemSetting.MonthlyReport)
            Dim reading As MonthlyMeterReadingEntity = settings.SystemSetting.MonthlyMeterReadings.Single()
            Assert.Equal(New DateTime(2024, 3, 1), reading.YearMonth)
            Assert.Equal(10, reading.FirstDay)
            Assert.Equal(20, reading.SecondDay)
            Assert.Equal({"Lobby", "Office"}, settings.ZoneNameSetting.FloorNames.Select(Function(z) z.Name).ToArray())
            ' A report file that is not there stops the reading.
            IO.File.Delete(IO.Path.Combine(folder, "report.dat"))
            ' Once the report file is gone, the whole reading fails with FileNotFoundException.
            Assert.Throws(Of FileNotFoundException)(Sub() manager.ReadDefFileSetting(folder))
            ' The failed reading leaves no new report file behind.
            Assert.False(IO.File.Exists(IO.Path.Combine(folder, "report.dat")))
        End Sub

        <Fact>
        Public Sub CultureSwitchRewritesTheCultureSegmentOfTheProgramsConfig()
            Dim folder As String = _data.WorkPath("app")
            Directory.CreateDirectory(folder)
            ' The compiled program loads the manager's assembly from its own folder, so the
            ' assembly is copied next to it.
            IO.File.Copy(GetType(AppConfigManager).Assembly.Location, IO.Path.Combine(folder, "Midarel.SFC.dll"))
            Dim exe As String = IO.Path.Combine(folder, "Tool.exe")
            Dim options As New CodeDom.Compiler.CompilerParameters({"System.dll", IO.Path.Combine(folder, "Midarel.SFC.dll")}, exe) With {.GenerateExecutable = True}
            ' The program exits with 1 when CheckCultureName accepts the new name, and otherwise
            ' switches the culture and exits with 0, so an exit code of 0 means the check rejected
            ' "ja-JP" against the current "en-US".
            Dim compiled = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(options,
                "static class P { static int Main(string[] a) { var m = new Midarel.SFC.Manager.AppConfigManager(a[0]);" &
                " if (m.CheckCultureName(a[1])) return 1; m.ChangeAppConfig(); return 0; } }")
            Assert.Empty(compiled.Errors)
            ' Culture and Model carry an en-US segment, Template is a key the switch must leave
            ' alone, and Short has no culture segment at all.
            IO.File.WriteAllText(exe & ".config",
                "<?xml version=""1.0"" encoding=""utf-8""?><configuration><appSettings>" &
                "<add key=""Culture"" value=""Data\en-US\culture"" /><add key=""Model"" value=""Data\en-US\Model.xml"" />" &
                "<add key=""Template"" value=""Data\en-US\Templates.xml"" /><add key=""Short"" value=""Model.xml"" /></appSettings></configuration>")

            ' The manager edits the configuration of the running program, so the small program made
            ' here runs it in a process of its own, with the runtime that runs the tests.
            Dim start As New ProcessStartInfo(Process.GetCurrentProcess().MainModule.FileName, """" & exe & """ en-US ja-JP") With {.UseShellExecute = False}
            ' Under Mono the test runtime's own executable has to launch the program; on other
            ' runtimes the program is started directly.
            If Type.GetType("Mono.Runtime") Is Nothing Then start = New ProcessStartInfo(exe, "en-US ja-JP") With {.UseShellExecute = False}
            Using tool As Process = Process.Start(start)
                ' A hanging program fails the test after 60 seconds instead of blocking the run.
                Assert.True(tool.WaitForExit(60000))
                Assert.Equal(0, tool.ExitCode)
            End Using

            Dim config As String = IO.File.ReadAllText(exe & ".config")
            Assert.Contains("value=""Data\ja-JP\culture""", config)
            Assert.Contains("value=""Data\ja-JP\Model.xml""", config)
            ' Keys the switch does not know keep their value.
            Assert.Contains("value=""Data\en-US\Templates.xml""", config)
            ' With no name given the check answers False; with a name equal to the manager's
            ' culture it answers True.
            Assert.False(New AppConfigManager("en-US").CheckCultureName(CObj(Nothing)))
            Assert.True(New AppConfigManager("ja-JP").CheckCultureName(CObj("ja-JP")))
        End Sub

    End Class

End Namespace
