''' <summary>
''' Paths of the data files under Midarel/Data (found from the test output folder, as the App.config
''' keys are) and a scratch folder per test class.
''' </summary>
Public Class MidarelTestData
    Implements IDisposable

    Public ReadOnly Property WorkDirectory As String

    Public Sub New()
        WorkDirectory = Path.Combine(Path.GetTempPath(), "midarel-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(WorkDirectory)
    End Sub

    Public Shared Function DataPath(ByVal name As String) As String
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "Midarel", "Data", name))
    End Function

    Public Function WorkPath(ByVal ParamArray names As String()) As String
        Return Path.Combine(WorkDirectory, Path.Combine(names))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(WorkDirectory) Then Directory.Delete(WorkDirectory, True)
    End Sub

End Class
