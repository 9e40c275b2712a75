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

        ''' <summary>Model defaults of one system, as the correspondence and BMS files would give them.</summary>
        Public Shared Function ModelDefault(ByVal system As SystemTypes, ByVal server As ServerTypes, ByVal templateFile As String) As SystemModelDefault
            Dim model As New CorrespondenceModel() With {.SystemType = system, .No = 1, .TargetServerType = server, .ModelName = system.ToString()}
            model.DefaultSetting.TemplateFilePath = DataPath(templateFile)
            Dim bms As New Midarel.Entity.BmsEntity() With {.SystemType = system, .ServerType = server, .CountryType = CountryTypes.Japan}
            bms.DefaultAddress.Add("192.168.1.1")
            bms.DefaultAddress.Add("192.168.1.2")
            bms.DefaultNetMask = "255.255.255.0"
            bms.DefaultGateway = "192.168.1.254"
            Return New SystemModelDefault(model, bms)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If Directory.Exists(WorkDirectory) Then Directory.Delete(WorkDirectory, True)
        End Sub

    End Class

End Namespace
