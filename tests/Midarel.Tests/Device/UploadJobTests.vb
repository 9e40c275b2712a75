Imports Midarel.ModelDefs

Namespace Device

    ''' <summary>
    ''' The jobs of 001's OperationController against the controller on 127.0.0.1, run by the
    ''' scripts of the shipped Data/Command.xml.
    ''' </summary>
    <Collection(DeviceCollection.Name)>
    Public Class UploadJobTests
        Implements IDisposable

        Private ReadOnly _device As DeviceFixture
        Private ReadOnly _data As New MidarelTestData()

        Public Sub New(ByVal device As DeviceFixture)
            _device = device
            _device.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _device.SetPassword(DeviceFixture.Password)
            _data.Dispose()
        End Sub

        ''' <summary>A touch screen controller of version 1.23 with two data files, a UI library and an empty setting folder.</summary>
        Private Sub SeedTouchScreen()
            _device.Seed("version.txt", "[VERSION] 1.23" & vbLf & "[RELEASE] 2016/05/20" & vbLf)
            _device.Seed("data/a.csv", "1,2,3" & vbLf)
            _device.Seed("data/b.csv", "4,5,6" & vbLf)
            _device.Seed("rom/ui.dll", IO.File.ReadAllBytes(GetType(Midarel.SFC.Controller.OperationController).Assembly.Location))
            _device.Seed("setting/")
            IO.File.WriteAllText(_data.WorkPath("setting.xml"), "<Settings />")
            IO.File.WriteAllText(_data.WorkPath("floor.def"), "1,Lobby" & vbCrLf)
        End Sub

        Private Function Upload() As JobResult
            Return _device.Jobs.Run("Upload", New JobRequest() With {
                .SystemType = SystemTypes.TouchScreen, .ServerType = ServerTypes.WebServer,
                .WorkDirectory = _data.WorkDirectory, .Parameters = {"UIProductVersion"}})
        End Function

        <Fact>
        Public Sub UploadReadsTheVersionBacksUpTheDataAndSendsTheSettingFiles()
            SeedTouchScreen()

            Dim result As JobResult = Upload()

            Assert.Equal({StatusValue.BeginUpload, StatusValue.EndUpload}, result.Statuses.ToArray())
            Assert.Equal("1.23", result.Values("Version"))
            Assert.Equal(Diagnostics.FileVersionInfo.GetVersionInfo(GetType(Midarel.SFC.Controller.OperationController).Assembly.Location).ProductVersion, result.Values("UIProductVersion"))
            Assert.Equal("<Settings />", IO.File.ReadAllText(_device.DevicePath("setting/setting.xml")))
            Assert.Equal("1,Lobby" & vbCrLf, IO.File.ReadAllText(_device.DevicePath("setting/floor.def")))
            Dim zip As String = Assert.Single(Directory.GetFiles(_data.WorkDirectory, "*.zip"))
            Using archive As New Midarel.File.ZipStream(zip, "device-zip")
                Assert.True(archive.Exists("data/a.csv"))
                Assert.True(archive.Exists("data/b.csv"))
                archive.Read("version.txt")
                Assert.Contains("[VERSION] 1.23", Text.Encoding.UTF8.GetString(archive.BaseStream.ToArray()))
            End Using
        End Sub

    End Class

End Namespace
