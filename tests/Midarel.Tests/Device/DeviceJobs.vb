Imports System.Threading
Imports System.Xml.Linq
Imports Midarel.Entity
Imports Midarel.ModelDefs
Imports Midarel.SFC.Entity
Imports VALRIVIA.Framework.Net.Scripts

Namespace Device

    ''' <summary>What a job is started with: the server entity's fields and the folders it uses.</summary>
    <Serializable>
    Public Class JobRequest
        Public Property Name As String = "device"
        Public Property SystemType As SystemTypes
        Public Property ServerType As ServerTypes
        Public Property ModelNo As Integer = 1
        Public Property Operation As Integer
        Public Property TruncateGroup As Integer
        Public Property WorkDirectory As String
        Public Property BackupDirectory As String
        Public Property RestoreDirectory As String
        ''' <summary>Items of the server's State; "pulse" becomes an empty list of pulse channels, an array of paths a list of files.</summary>
        Public Property State As Object()
        ''' <summary>Parameters whose values the result reports.</summary>
        Public Property Parameters As String() = New String() {}
    End Class

    ''' <summary>What a job left: the status codes raised, the failure and the server's fields.</summary>
    <Serializable>
    Public Class JobResult
        Public ReadOnly Property Statuses As New List(Of Integer)
        Public ReadOnly Property Actions As New List(Of String)
        Public Property Failure As String
        Public ReadOnly Property Values As New Dictionary(Of String, String)
    End Class

    ''' <summary>
    ''' Starts the jobs of 001 and 002 from their public calls, in a domain whose "Mapping",
    ''' "System", "CorrespondenceModel" and "Template" settings name the data files that 001 ships
    ''' (the shared test configuration keeps the 008 tests' own files), and waits for the status
    ''' that ends each job.
    ''' </summary>
    Public Class DeviceJobs
        Inherits MarshalByRefObject

        Public Shared Function CreateDomain(ByVal configFile As String) As AppDomain
            Dim config As XDocument = XDocument.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
            Dim settings As XElement = config.Root.Element("appSettings")
            For Each key As String In {"Mapping", "System", "CorrespondenceModel", "Template"}
                settings.Elements("add").Where(Function(e) e.Attribute("key").Value = key).Remove()
                settings.Add(New XElement("add", New XAttribute("key", key), New XAttribute("value", "Data/" & key.Replace("Template", "Templates") & ".xml")))
            Next
            config.Save(configFile)
            Return AppDomain.CreateDomain("device", Nothing, New AppDomainSetup() With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = configFile})
        End Function

        Public Shared Function Create(ByVal domain As AppDomain) As DeviceJobs
            Return CType(domain.CreateInstanceAndUnwrap(GetType(DeviceJobs).Assembly.FullName, GetType(DeviceJobs).FullName), DeviceJobs)
        End Function

        Public Overrides Function InitializeLifetimeService() As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' Runs a job: Upload, UploadBACnet, PulseDownload or SettingDownload of 001, or
        ''' Initialize, Setting, Truncate, Update, Backup, Restore or Download of 002.
        ''' </summary>
        Public Function Run(ByVal job As String, ByVal request As JobRequest) As JobResult
            Dim result As New JobResult()
            Dim server As New ServerEntity(request.Name) With {
                .Address = "127.0.0.1", .SystemType = request.SystemType, .ServerType = request.ServerType,
                .Operation = request.Operation, .TruncateGroup = request.TruncateGroup,
                .BackupDirectory = request.BackupDirectory, .RestoreDirectory = request.RestoreDirectory}
            server.SetParameter("SystemDefault", New Midarel.SFC.Manager.SystemModelDefaultManager().GetSystemModelDefault(request.SystemType, request.ModelNo))
            If request.State IsNot Nothing Then
                server.State = request.State.Select(AddressOf StateItem).ToArray()
            End If

            Dim ended As New ManualResetEvent(False)
            Dim final As Integer() = FinalStatuses(job)
            Dim onStatus As StatusChangedEventHandler =
                Sub(sender, e)
                    SyncLock result
                        result.Statuses.Add(e.EventType)
                        If e.Exception IsNot Nothing Then result.Failure = Describe(e.Exception)
                    End SyncLock
                    If final.Contains(e.EventType) Then ended.Set()
                End Sub
            Dim onAction As ActionExecutionEventHandler =
                Sub(sender, e)
                    SyncLock result
                        result.Actions.Add(e.Action.Request & If(e.Exception Is Nothing, "", " ! " & Describe(e.Exception)))
                    End SyncLock
                End Sub

            Dim messages As New Dictionary(Of String, String)()
            If job = "Upload" OrElse job = "UploadBACnet" OrElse job = "PulseDownload" OrElse job = "SettingDownload" Then
                Dim controller As New Midarel.SFC.Controller.OperationController() With {.Messages = messages}
                AddHandler controller.StatusChanged, onStatus
                AddHandler controller.ActionExecution, onAction
                Select Case job
                    Case "Upload" : controller.BeginUpload(request.WorkDirectory, server)
                    Case "UploadBACnet" : controller.BeginUploadBACnet(request.WorkDirectory, server)
                    Case "PulseDownload" : controller.BeginPulseDownload(request.WorkDirectory, server)
                    Case "SettingDownload" : controller.BeginSettingDownload(request.WorkDirectory, server)
                End Select
            Else
                Dim controller As New Midarel.IT.Controller.OperationController() With {.Messages = messages}
                AddHandler controller.StatusChanged, onStatus
                AddHandler controller.ActionExecution, onAction
                Select Case job
                    Case "Initialize" : controller.BeginInitialize(server)
                    Case "Setting" : controller.BeginSetting(server)
                    Case "Truncate" : controller.BeginTruncate(server)
                    Case "Update" : controller.BeginUpdate(server)
                    Case "Backup" : controller.BeginBackup(server)
                    Case "Restore" : controller.BeginRestore(server)
                    Case "Download" : controller.BeginDownload(server)
                End Select
            End If
            If Not ended.WaitOne(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException(job & " did not end")

            SyncLock result
                result.Values("Version") = server.Version
                result.Values("UIVersion") = server.UIVersion
                result.Values("WebVersion") = server.WebVersion
                result.Values("Address") = server.Address
                For Each key As String In request.Parameters
                    result.Values(key) = Describe(server.GetParameter(key))
                Next
                If request.State IsNot Nothing Then
                    Dim state As Object() = CType(server.State, Object())
                    For i As Integer = 0 To state.Length - 1
                        result.Values("State" & i) = Describe(state(i))
                    Next
                End If
            End SyncLock
            Return result
        End Function

        ''' <summary>"pulse" stands for an empty list of pulse channels, an array of paths for a list of files.</summary>
        Private Shared Function StateItem(ByVal item As Object) As Object
            If Equals(item, "pulse") Then Return New List(Of PulseCheckEntity)()
            If TypeOf item Is String() Then Return CType(item, String()).Select(Function(f) New IO.FileInfo(f)).ToList()
            Return item
        End Function

        ''' <summary>The statuses that end each job, with success first.</summary>
        Public Shared Function FinalStatuses(ByVal job As String) As Integer()
            Select Case job
                Case "Upload", "UploadBACnet" : Return {StatusValue.EndUpload, StatusValue.ExceptionUpload}
                Case "PulseDownload" : Return {StatusValue.EndPulseDownload, StatusValue.ExceptionPulseDownload}
                Case "SettingDownload" : Return {StatusValue.EndSettingDownload, StatusValue.ExceptionSettingDownload}
                Case "Initialize" : Return {Midarel.IT.OperationState.InitializeSucceed, Midarel.IT.OperationState.InitializeFailed}
                Case "Setting", "Truncate" : Return {Midarel.IT.OperationState.SettingSucceed, Midarel.IT.OperationState.SettingFailed}
                Case "Update" : Return {Midarel.IT.OperationState.UpdateSucceed, Midarel.IT.OperationState.UpdateFailed}
                Case "Backup" : Return {Midarel.IT.OperationState.BackupSucceed, Midarel.IT.OperationState.BackupFailed}
                Case "Restore" : Return {Midarel.IT.OperationState.RestoreSucceed, Midarel.IT.OperationState.RestoreFailed}
                Case Else : Return {Midarel.IT.OperationState.DownloadSucceed, Midarel.IT.OperationState.DownloadFailed}
            End Select
        End Function

        Private Shared Function Describe(ByVal value As Object) As String
            If value Is Nothing Then Return Nothing
            If TypeOf value Is Exception Then
                Dim ex As Exception = CType(value, Exception)
                Return ex.GetType().Name & ": " & ex.Message & If(ex.InnerException Is Nothing, "", " / " & Describe(ex.InnerException))
            End If
            If TypeOf value Is List(Of PulseCheckEntity) Then
                Return String.Join(";", CType(value, List(Of PulseCheckEntity)).Select(Function(p) String.Format("{0}:{1}:{2}:{3}", p.No, p.ChannelNo, p.PulseStartValue, p.PulsePresentValue)))
            End If
            If TypeOf value Is IEnumerable(Of String) Then Return String.Join(";", CType(value, IEnumerable(Of String)))
            Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
