' Runs upload and download jobs for a server off the caller's thread. Each public Begin method
' starts its private worker through a delegate's BeginInvoke. The worker builds a ProxyInvoker and
' a command manager, hooks the controller's own event handlers onto both, and hands them the work
' directory and messages. It then loads the manager and calls Execute with a mode number: 0 for
' Upload, 1 for PulseDownload, 2 for SettingDownload, and 0 or 3 for UploadBACnet. The caller
' learns the outcome only as status events: a Begin value first, then an End value or, on any
' exception, an Exception value that carries it.
Imports VALRIVIA.Framework.Net
Imports Midarel.Controller
Imports Midarel.Entity
Imports Midarel.ModelDefs
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Manager

Namespace SFC.Controller
    Public Class OperationController : Inherits AbstractCommandController

#Region "执行合规性上传"

        Private Delegate Sub UploadCompliantDelegate(workDirectory As String, server As ServerEntity)
        ''' <summary>
        ''' 执行合规性上传
        ''' </summary>
        Public Sub BeginUpload(ByVal workDirectory As String, server As ServerEntity)
            Dim handler As New UploadCompliantDelegate(AddressOf Upload)

            ' No callback or state is passed and nothing waits on the returned result, so this
            ' returns at once and the outcome arrives only through status events.
            handler.BeginInvoke(workDirectory, server, Nothing, Nothing)

        End Sub

        ''' <summary>
        ''' 执行合规性上传
        ''' </summary>
        Private Sub Upload(ByVal workDirectory As String, server As ServerEntity)
            Try
                ' Raised before anything is built, so listeners see the start even when setup
                ' fails; any later exception is reported as ExceptionUpload instead of EndUpload.
                Call Me.OnStatusChanged(StatusValue.BeginUpload, server)

                Dim invoker As New ProxyInvoker()
                ' The same controller handlers go on the invoker and on the manager, so events
                ' from both reach one set of listeners through the shared SynchronizingObject.
                AddHandler invoker.StatusChanged, Me._statusChanged
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                invoker.SynchronizingObject = SynchronizingObject

                ' Invoker and manager get the same work directory; the manager is fully wired
                ' before Load, so events raised while loading already reach the handlers.
                invoker.WorkDirectory = workDirectory
                Dim commandMgr As New CommandManager(invoker)
                AddHandler commandMgr.StatusChanged, Me._statusChanged
                AddHandler commandMgr.ActionExecution, Me._actionExecution
                AddHandler commandMgr.ProcessStateChanged, Me._processStateChanged
                AddHandler commandMgr.ProgressChanged, Me._progressChanged
                commandMgr.SynchronizingObject = SynchronizingObject

                commandMgr.WorkDirectory = workDirectory
                commandMgr.Messages = Messages
                commandMgr.Load()

                ' Mode 0; EndUpload follows only if Execute returns without throwing.
                commandMgr.Execute(0, server)

                Call Me.OnStatusChanged(StatusValue.EndUpload, server)

            Catch ex As Exception
                ' The exception is reported and not rethrown, so nothing escapes the worker
                ' thread.
                Call Me.OnStatusChanged(StatusValue.ExceptionUpload, server, ex)
            End Try
        End Sub

#End Region

#Region "bacnet-执行合规性上传"
        Private Delegate Sub UploadBACnetDelegate(workDirectory As String, server As ServerEntity)
        ''' <summary>
        ''' bacnet-执行合规性上传
        ''' </summary>
        Public Sub BeginUploadBACnet(ByVal workDirectory As String, server As ServerEntity)
            Dim handler As New UploadBACnetDelegate(AddressOf UploadBACnet)

            handler.BeginInvoke(workDirectory, server, Nothing, Nothing)

        End Sub

        ''' <summary>
        ''' bacnet-执行合规性上传
        ''' </summary>
        Private Sub UploadBACnet(ByVal workDirectory As String, server As ServerEntity)
            Try
                Call Me.OnStatusChanged(StatusValue.BeginUpload, server)

                Dim invoker As New ProxyInvoker()
                AddHandler invoker.StatusChanged, Me._statusChanged
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                invoker.SynchronizingObject = SynchronizingObject

                invoker.WorkDirectory = workDirectory
                ' Same wiring as Upload, but with BACnetCommandManager doing the work.
                Dim commandMgr As New BACnetCommandManager(invoker)
                AddHandler commandMgr.StatusChanged, Me._statusChanged
                AddHandler commandMgr.ActionExecution, Me._actionExecution
                AddHandler commandMgr.ProcessStateChanged, Me._processStateChanged
                AddHandler commandMgr.ProgressChanged, Me._progressChanged
                commandMgr.SynchronizingObject = SynchronizingObject

                commandMgr.WorkDirectory = workDirectory
                commandMgr.Messages = Messages
                commandMgr.Load()

                If server.ServerType = ServerTypes.BACnet Then
                    ' CBool turns a missing parameter into False, and OrElse skips the second read
                    ' when the first is True. For example, IsSecretMode False with
                    ' IsDetailSettingMode True gives isAllData True and mode 3, while both False
                    ' give mode 0. A value CBool cannot convert throws and is reported as
                    ' ExceptionUpload.
                    Dim isAllData = CBool(server.GetParameter("IsSecretMode")) OrElse CBool(server.GetParameter("IsDetailSettingMode"))
                    commandMgr.Execute(If(isAllData, 3, 0), server) 'BACnet-是维护调试模式 则上传
                Else
                    ' Other server types run mode 0, exactly like Upload.
                    commandMgr.Execute(0, server)
                End If


                ' These are the same Begin, End and Exception values that Upload raises, so
                ' listeners cannot tell the two jobs apart by status alone.
                Call Me.OnStatusChanged(StatusValue.EndUpload, server)
            Catch ex As Exception
                Call Me.OnStatusChanged(StatusValue.ExceptionUpload, server, ex)
            End Try
        End Sub

#End Region

#Region "执行脉冲下载"

        Private Delegate Sub PulseDownloadDelegate(workDirectory As String, server As ServerEntity)
        ''' <summary>
        ''' 执行脉冲下载
        ''' </summary>
        Public Sub BeginPulseDownload(ByVal workDirectory As String, server As ServerEntity)
            Dim handler As New PulseDownloadDelegate(AddressOf PulseDownload)

            handler.BeginInvoke(workDirectory, server, Nothing, Nothing)

        End Sub

        ''' <summary>
        ''' 执行脉冲下载
        ''' </summary>
        Private Sub PulseDownload(ByVal workDirectory As String, server As ServerEntity)
            Try
                Call Me.OnStatusChanged(StatusValue.BeginPulseDownload, server)

                Dim invoker As New ProxyInvoker()
                AddHandler invoker.StatusChanged, Me._statusChanged
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                invoker.SynchronizingObject = SynchronizingObject

                invoker.WorkDirectory = workDirectory
                Dim commandMgr As New CommandManager(invoker)
                AddHandler commandMgr.StatusChanged, Me._statusChanged
                AddHandler commandMgr.ActionExecution, Me._actionExecution
                AddHandler commandMgr.ProcessStateChanged, Me._processStateChanged
                AddHandler commandMgr.ProgressChanged, Me._progressChanged
                commandMgr.SynchronizingObject = SynchronizingObject
                commandMgr.WorkDirectory = workDirectory
                commandMgr.Messages = Messages
                commandMgr.Load()

                ' Mode 1, reported with the pulse-download set of status values.
                commandMgr.Execute(1, server)

                Call Me.OnStatusChanged(StatusValue.EndPulseDownload, server)
            Catch ex As Exception
                Call Me.OnStatusChanged(StatusValue.ExceptionPulseDownload, server, ex)
            End Try
        End Sub

#End Region

#Region "执行设置下载"

        Public Sub BeginSettingDownload(ByVal downloadDirectory As String, server As ServerEntity)
            ' Reuses PulseDownloadDelegate because SettingDownload has the same signature; the
            ' delegate type does not choose the job.
            Dim action = New PulseDownloadDelegate(AddressOf SettingDownload)
            action.BeginInvoke(downloadDirectory, server, Nothing, Nothing)
        End Sub

        Private Sub SettingDownload(ByVal downloadDirectory As String, server As ServerEntity)
            Try
                Call Me.OnStatusChanged(StatusValue.BeginSettingDownload, server)

                Dim invoker As New ProxyInvoker()
                AddHandler invoker.StatusChanged, Me._statusChanged
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                invoker.SynchronizingObject = SynchronizingObject

                ' downloadDirectory serves as the work directory for both the invoker and the
                ' manager.
                invoker.WorkDirectory = downloadDirectory
                Dim commandMgr As New CommandManager(invoker)
                AddHandler commandMgr.StatusChanged, Me._statusChanged
                AddHandler commandMgr.ActionExecution, Me._actionExecution
                AddHandler commandMgr.ProcessStateChanged, Me._processStateChanged
                AddHandler commandMgr.ProgressChanged, Me._progressChanged
                commandMgr.SynchronizingObject = SynchronizingObject
                commandMgr.WorkDirectory = downloadDirectory
                commandMgr.Messages = Messages
                commandMgr.Load()

                ' Mode 2; EndSettingDownload follows only when Execute returns normally.
                commandMgr.Execute(2, server)


                Call Me.OnStatusChanged(StatusValue.EndSettingDownload, server)
            Catch ex As Exception
                Call Me.OnStatusChanged(StatusValue.ExceptionSettingDownload, server, ex)
            End Try
        End Sub

#End Region

    End Class

End Namespace
