Imports System.Xml.Linq
Imports Midarel.SFC.Entity

Namespace SFC

    ''' <summary>
    ''' The data files that 007 ships (copied to Data/en-US of the test output, where the App.config
    ''' keys point), a scratch folder per test class, and model defaults made in memory.
    ''' </summary>
    Public Class SfcTestData
        Implements IDisposable

        Public ReadOnly Property WorkDirectory As String

        Public Sub New()
            WorkDirectory = Path.Combine(Path.GetTempPath(), "sfc-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(WorkDirectory)
        End Sub

        Public Shared Function DataPath(ByVal name As String) As String
            Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "en-US", name)
        End Function

        Public Function WorkPath(ByVal ParamArray names As String()) As String
            Return Path.Combine(WorkDirectory, Path.Combine(names))
        End Function

        ''' <summary>The model defaults of the shipped correspondence and BMS files.</summary>
        Public Shared Function ModelDefault(ByVal system As SystemTypes) As SystemModelDefault
            Return New Midarel.SFC.Manager.SystemModelDefaultManager(DataPath("CorrespondenceModel.xml"), DataPath("System.xml")).GetSystemModelDefault(system, 1)
        End Function

        ''' <summary>
        ''' Runs a job in a domain of its own whose "System" key (the BMS file, which the 008 tests
        ''' read from the shared configuration) points at a copy of that file with the BMS entries
        ''' of 007's systems in place of the shared file's entries for those systems. The job finds the scratch folder in the domain data "folder".
        ''' </summary>
        Public Sub RunWithSystemFile(ByVal job As CrossAppDomainDelegate)
            Dim baseDirectory As String = AppDomain.CurrentDomain.BaseDirectory
            Dim configFile As String = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile
            Dim config As XDocument = XDocument.Load(configFile)
            Dim systemKey As XElement = config.Root.Element("appSettings").Elements("add").Single(Function(e) e.Attribute("key").Value = "System")
            Dim merged As XDocument = XDocument.Load(IO.Path.Combine(baseDirectory, systemKey.Attribute("value").Value))
            Dim items As XElement = merged.Root.Element("Items")
            For Each entry In XDocument.Load(DataPath("System.xml")).Root.Element("Items").Elements("BmsEntity")
                items.Elements("BmsEntity").Where(Function(e) e.Element("SystemType").Value = entry.Element("SystemType").Value).Remove()
                items.Add(entry)
            Next
            ' Templates named relative to the program folder keep working from the copy.
            For Each template In items.Descendants("TemplateFilePath")
                template.Value = IO.Path.Combine(baseDirectory, template.Value)
            Next
            merged.Save(WorkPath("System.xml"))
            systemKey.SetAttributeValue("value", WorkPath("System.xml"))
            config.Save(WorkPath("domain.config"))

            Dim domain As AppDomain = AppDomain.CreateDomain("sfc", Nothing, New AppDomainSetup() With {.ApplicationBase = baseDirectory, .ConfigurationFile = WorkPath("domain.config")})
            Try
                domain.SetData("folder", WorkDirectory)
                domain.DoCallBack(job)
            Finally
                AppDomain.Unload(domain)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Directory.Exists(WorkDirectory) Then Directory.Delete(WorkDirectory, True)
        End Sub

    End Class

End Namespace
