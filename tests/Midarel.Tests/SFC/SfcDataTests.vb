Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Namespace SFC

    ''' <summary>
    ''' The data jobs of 007: the settings file, the model defaults, the model master and its backup,
    ''' the project parameters, the sheet settings and the default contacts and zone names.
    ''' </summary>
    Public Class SfcDataTests
        Implements IDisposable

        ''' <summary>
        ''' One SfcTestData per test, released in Dispose below.
        ''' </summary>
        Private ReadOnly _data As New SfcTestData()

        Public Sub Dispose() Implements IDisposable.Dispose
            _data.Dispose()
        End Sub

        <Fact>
        Public Sub SettingsFileIsWrittenWithTheProductStampAndReadBack()
            ' A non-default system, server and model number, so the read-back values below cannot
            ' come from defaults.
            Dim settings As New Settings(SystemTypes.TouchScreen1Series) With {.ServerType = ServerTypes.TouchScreenTypeCT, .SystemModelNo = 2}
            settings.SystemSetting.BuildingName = "North wing"
            Dim path As String = _data.WorkPath("settings.xml")

            Dim manager As New SettingManager()
            ' Write then Read on the same path: a round trip through the file.
            manager.Write(path, settings)
            Dim read As Settings = manager.Read(path)

            Assert.Equal(SystemTypes.TouchScreen1Series, read.SystemType)
            Assert.Equal(ServerTypes.TouchScreenTypeCT, read.ServerType)
            Assert.Equal(2, read.SystemModelNo)
            Assert.Equal("North wing", read.SystemSetting.BuildingName)
            ' The written product name ends with the version of the assembly that holds
            ' SettingManager.
            Assert.EndsWith(GetType(SettingManager).Assembly.GetName().Version.ToString(), read.ProductName)
            ' A file that is not a settings file reads as Nothing.
            IO.File.WriteAllText(_data.WorkPath("other.xml"), "<Other />")
            ' A well-formed file with another root element reads as Nothing rather than throwing.
            Assert.Null(manager.Read(_data.WorkPath("other.xml")))
        End Sub

        <Fact>
        Public Sub ModelDefaultsJoinTheCorrespondenceModelAndTheBmsEntry()
            ' The manager joins two files: the correspondence model list and the BMS file
            ' System.xml.
            Dim manager As New SystemModelDefaultManager(SfcTestData.DataPath("CorrespondenceModel.xml"), SfcTestData.DataPath("System.xml"))

            Dim model As SystemModelDefault = manager.GetSystemModelDefault(SystemTypes.TouchScreen, 2)
            Assert.Equal("2.00", model.SoftwareVersion)
            Assert.True(model.AllowControlObjectVentilationMode)
            ' DefaultAddress is indexed; entry 1 of model 2 holds this address in the data.
            Assert.Equal("192.168.1.2", model.DefaultAddress(1))
            ' The template path is built under the application path.
            Assert.Equal(IO.Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAppPath(), "Data/en-US/Templates.xml"), model.GetTemplateFullPath())
            ' On the web server, update number 1 maps to model 1.
            Assert.Equal(1, manager.GetDefaultWithUpdateNo(SystemTypes.TouchScreen, ServerTypes.WebServer, 1).ModelNo)
            ' Model 9 is not in the files; with False as the last argument the call gives Nothing.
            Assert.Null(manager.GetSystemModelDefault(SystemTypes.TouchScreen, 9, False))
            ' A system type the files do not list throws ArgumentException.
            Assert.Throws(Of ArgumentException)(Function() manager.GetSystemModelDefault(SystemTypes.Modbus, 1))
            ' The correspondence file alone, through the App.config key.
            Assert.Equal(CountryTypes.Japan, New CorrespondenceModelManager().Read().CountryType)
        End Sub

        <Fact>
        Public Sub ModelMasterIsLoadedByFrequencyAndCustomerWithSortedModels()
            ' 60 is the frequency and "STD" the customer that select the model master.
            Dim equipment As EquipmentEntity = New EquipmentManager().GetModel(60, "STD")

            Assert.Equal(60, equipment.Frequency)
            ' Outdoor capacities come sorted by name, indoor ones by number.
            Assert.Equal({"MMY-080", "MMY-100"}, equipment.Outdoor(0).Capacity.Select(Function(c) c.Name).ToArray())
            Assert.Equal({10, 11}, equipment.Indoor(0).Capacity.Select(Function(c) c.No).ToArray())
            ' An unknown customer throws ApplicationException.
            Assert.Throws(Of ApplicationException)(Function() New EquipmentManager().GetModel(60, "OTHER"))
        End Sub

        <Fact>
        Public Sub ModelListBackupIsNumberedBesideTheListAndTheListCanBeReplaced()
            Dim modelFile As String = SfcTestData.DataPath("Model.xml")
            ' The test writes into the real data folder, so the list's bytes are kept for the
            ' Finally block to restore.
            Dim original As Byte() = IO.File.ReadAllBytes(modelFile)
            ' Backups are named by today's date plus a sequence number; the pattern finds all of
            ' today's for the checks and the cleanup.
            Dim backupPattern As String = String.Format("model_backup_{0:yyyyMMdd}_*.xml", Date.Now)
            Dim folder As String = IO.Path.GetDirectoryName(modelFile)
            Try
                Dim manager As New UpdateSettingFileManager()
                manager.MakeBackupModelListFile()
                ' A second backup on the same day takes the next number, 002, without overwriting
                ' 001.
                manager.MakeBackupModelListFile()
                Dim backups = Directory.GetFiles(folder, backupPattern).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
                Assert.Equal({String.Format("model_backup_{0:yyyyMMdd}_001.xml", Date.Now), String.Format("model_backup_{0:yyyyMMdd}_002.xml", Date.Now)}, backups)

                Dim update As String = _data.WorkPath("model.xml")
                IO.File.WriteAllText(update, "<NotAModelList />")
                ' A file with another root is not accepted as a model list.
                Assert.False(manager.CheckTargetModelListFile(update))
                ' The first backup is a copy of the list itself, so it passes the check.
                IO.File.Copy(IO.Path.Combine(folder, backups(0)), update, True)
                Assert.True(manager.CheckTargetModelListFile(update))
                manager.UpdateModelListFile(update)
                ' Updating from that backup leaves the list byte for byte as it was.
                Assert.Equal(original, IO.File.ReadAllBytes(modelFile))
            Finally
                For Each backup In Directory.GetFiles(folder, backupPattern)
                    IO.File.Delete(backup)
                Next
                ' Runs even when an assertion fails, so the shared data folder is left as found.
                IO.File.WriteAllBytes(modelFile, original)
            End Try
        End Sub

        <Fact>
        Public Sub ProjectParametersFallBackToTheFrequencySettingAndRoundTrip()
            Dim projectFile As String = IO.Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAppPath(), "Project.xml")
            ' Removing Project.xml makes Read fall back to the frequency setting.
            If IO.File.Exists(projectFile) Then IO.File.Delete(projectFile)
            Try
                Dim manager As New ParameterManager()
                Dim parameter As Parameter = manager.Read()
                ' With no project file the frequency is 60.
                Assert.Equal(60, parameter.ProjectEntity.Frequency)

                parameter.ProjectEntity.Customer = "STD"
                parameter.ProjectEntity.HistoryCollection.Add(New HistoryEntity() With {.FilePath = "C:\site\a.xml", .SystemType = SystemTypes.TouchScreen})
                ' Write creates Project.xml, which the next Read loads instead of the fallback.
                manager.Write(parameter)
                Dim read As ProjectEntity = manager.Read().ProjectEntity
                Assert.Equal("STD", read.Customer)
                Assert.Equal("C:\site\a.xml", read.HistoryCollection(0).FilePath)
            Finally
                ' Deleted again so later tests meet the fallback too.
                If IO.File.Exists(projectFile) Then IO.File.Delete(projectFile)
            End Try
        End Sub

        <Fact>
        Public Sub SheetSettingsMergeTheGeneralSystemAndServerEntries()
            Dim general As SheetSetting = New SheetSettingManager().GetSheetSetting()
            ' The general entry limits this input to 20 bytes.
            Assert.Equal(20, general.GetInputLimit("SettingWindow", "IndoorSheet", "8", Nothing, Nothing).LimitInputByte)

            Dim merged As SheetSetting = New SheetSettingManager().GetSheetSetting(SystemTypes.TouchScreen1Series, ServerTypes.TouchScreenTypeCT)
            ' For this system and server the merged entry gives 12, so the specific entry wins
            ' over the general one.
            Assert.Equal(12, merged.GetInputLimit("SettingWindow", "IndoorSheet", "8", Nothing, Nothing).LimitInputByte)
            ' Looked up with an entity built from the same key fields, with "*" as the third.
            Dim size As SheetSizeEntity = merged.SheetSizeCollection.GetEntity(New SheetSizeEntity("SettingWindow", "IndoorSheet", "*", Nothing))
            Assert.Equal(60, size.MinimumWidth)
        End Sub

        <Fact>
        Public Sub DefaultContactsAndZoneNamesComeFromTheDefinitionFiles()
            Dim settings As New Settings(SystemTypes.TouchScreen0Series)
            ' "en" selects the English definitions for the contacts and names below.
            settings.SystemSetting.CodeFileLanguage = "en"
            ' A name set before SetDefine; the assertion below shows it survives.
            settings.LevelSetting.Items(1).Name = "Storey"

            Dim manager As New DefineManager()
            manager.SetDefine(settings)
            Assert.Equal("Maintenance office", settings.SystemSetting.Contacts(0))
            Assert.Equal("Service center", settings.SystemSetting.Contacts(1))
            ' Names already given are kept; every level takes its own default.
            Assert.Equal({"Building", "Storey", "Tenant", "Area", "Group"}, settings.LevelSetting.Levels.Select(Function(l) l.Name).ToArray())
            ' CheckZoneName is False here, while level 1 holds "Storey" rather than its default.
            Assert.False(manager.CheckZoneName(settings))

            ' With True, SetZoneName overwrites the given name as well, so level 1 becomes "Floor"
            ' and the check then passes.
            manager.SetZoneName(settings, True)
            Assert.Equal("Floor", settings.LevelSetting.Items(1).Name)
            Assert.True(manager.CheckZoneName(settings))
        End Sub

    End Class

End Namespace
