' Starts server jobs on background threads and reports their outcome through status events. Each
' Begin method hands the server to a private worker through a delegate's BeginInvoke. The worker
' raises a starting state, creates a fresh timestamped work directory, and wires a ProxyInvoker
' and a command manager to the controller's handler fields, SynchronizingObject and Messages. It
' then calls Load and Execute. Some jobs pick BACnetCommandManager for the three Niagara AX system
' types and CommandManager otherwise, while the rest always use CommandManager. Any exception ends
' the job with the matching failed state.
Imports Midarel.Common
Imports Midarel.Common.Util
Imports Midarel.Controller
Imports Midarel.Entity
Imports Midarel.SFC.Connects
Imports Midarel.SFC.Entity
Imports Midarel.Net.Scripts
Imports System.IO

Namespace Controller

    Public Class OperationController : Inherits AbstractCommandController

#Region "Event"

        ''' <summary>
        ''' Backing field for ActionExecuting, declared Custom so this raw delegate can be handed to
        ''' each new ProxyInvoker. The invoker receives the handler list as it stands when the job
        ''' starts, so handlers added or removed later do not reach jobs already running.
        ''' </summary>
        Private _actionExecuting As EventHandler(Of ActionCancelEventArgs)

        Public Custom Event ActionExecuting As EventHandler(Of ActionCancelEventArgs)
            AddHandler(ByVal value As EventHandler(Of ActionCancelEventArgs))
                ' Combining with a Nothing field returns value itself, and removing the last
                ' handler returns Nothing, which is why RaiseEvent checks for Nothing before
                ' invoking.
                Me._actionExecuting = CType([Delegate].Combine(Me._actionExecuting, value), EventHandler(Of ActionCancelEventArgs))
            End AddHandler
            RemoveHandler(ByVal value As EventHandler(Of ActionCancelEventArgs))
                Me._actionExecuting = CType([Delegate].Remove(Me._actionExecuting, value), EventHandler(Of ActionCancelEventArgs))
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ActionCancelEventArgs)
                If Me._actionExecuting IsNot Nothing Then
                    Me._actionExecuting.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

#End Region

#Region "Operation"

        ''' <summary>
        ''' Runs Initialize on a thread-pool thread and returns at once; no callback is passed and
        ''' EndInvoke is never called, so results arrive only through the status events that
        ''' Initialize raises.
        ''' </summary>
        Public Sub BeginInitialize(ByVal server As Midarel.Entity.ServerEntity)
            Dim caller As Action(Of Midarel.Entity.ServerEntity) = AddressOf Initialize
            caller.BeginInvoke(server, Nothing, Nothing)
        End Sub

        Private Sub Initialize(ByVal server As Midarel.Entity.ServerEntity)

            Try
                ' Raised before the work directory is made, so a failure to create that directory
                ' is still reported as InitializeFailed by the Catch below.
                Me.OnStatusChanged(OperationState.Initialize, server, Nothing)
                ' Each run gets a new timestamped folder under the server's BackupDirectory, or
                ' under the default backup root when that directory is empty; see
                ' MakeBackupDirectory.
                Dim workDirectory As String = Me.MakeBackupDirectory(server.Name, server.BackupDirectory)
                Dim invoker As New ProxyInvoker()
                ' The invoker gets the controller's own handler delegates, so its events go
                ' straight to whoever subscribed to the controller, with no forwarding code here.
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                AddHandler invoker.ActionExecuting, Me._actionExecuting
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.StatusChanged, Me._statusChanged
                ' The invoker and the manager use the controller's SynchronizingObject, so all
                ' three share it for the events they raise.
                invoker.SynchronizingObject = Me.SynchronizingObject
                invoker.WorkDirectory = workDirectory
                ' The three Niagara AX system types get BACnetCommandManager; every other type
                ' falls through to CommandManager.
                Select Case server.SystemType
                    Case SystemTypes.TridiumNiagaraAXV311, SystemTypes.TridiumNiagaraAXV36, SystemTypes.TridiumNiagaraAXV37
                        ' BACnetCommandManager is wired exactly like CommandManager below: the
                        ' same three events, SynchronizingObject, WorkDirectory and Messages.
                        Dim manager As New Manager.BACnetCommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        ' The manager is given the same directory as the invoker, so both work in
                        ' the one folder made above.
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        ' Load is called before Execute here and in every other job in this class.
                        manager.Load()
                        ' Execute receives server.Operation rather than a fixed value, so the
                        ' server's Operation property, not the Begin method that started the job,
                        ' decides what runs.
                        manager.Execute(server.Operation, server)
                    Case Else
                        Dim manager As New SFC.Manager.CommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        manager.Load()
                        manager.Execute(server.Operation, server)
                End Select
                ' Reached only if Load and Execute returned without throwing; any exception skips
                ' this line and goes to InitializeFailed with the exception attached.
                Me.OnStatusChanged(OperationState.InitializeSucceed, server, Nothing)
            Catch ex As Exception
                ' The exception is not rethrown, and EndInvoke is never called, so this status is
                ' the only place a failure surfaces.
                Me.OnStatusChanged(OperationState.InitializeFailed, server, ex)
            End Try
        End Sub

        Public Sub BeginSetting(ByVal server As Midarel.Entity.ServerEntity)
            Dim caller As Action(Of Midarel.Entity.ServerEntity) = AddressOf Setting
            caller.BeginInvoke(server, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Unlike the other jobs, this method is Public and can also be run synchronously. It
        ''' always uses CommandManager regardless of system type, and it passes
        ''' Operation.Setting instead of server.Operation.
        ''' </summary>
        Public Sub Setting(ByVal server As Midarel.Entity.ServerEntity)
            Try
                ' A synchronous caller gets no exception from this method; a failure is visible
                ' only as the SettingFailed status.
                Me.OnStatusChanged(OperationState.Setting, server, Nothing)
                Dim workDirectory As String = Me.MakeBackupDirectory(server.Name, server.BackupDirectory)
                Dim invoker As New ProxyInvoker()
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                AddHandler invoker.ActionExecuting, Me._actionExecuting
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.StatusChanged, Me._statusChanged
                invoker.SynchronizingObject = Me.SynchronizingObject
                invoker.WorkDirectory = workDirectory

                Dim manager As New SFC.Manager.CommandManager(invoker)
                AddHandler manager.ProcessStateChanged, Me._processStateChanged
                AddHandler manager.ProgressChanged, Me._progressChanged
                AddHandler manager.ActionExecution, Me._actionExecution
                manager.SynchronizingObject = Me.SynchronizingObject
                manager.WorkDirectory = invoker.WorkDirectory
                manager.Messages = Me.Messages
                manager.Load()
                manager.Execute(Operation.Setting, server)

                Me.OnStatusChanged(OperationState.SettingSucceed, server, Nothing)
            Catch ex As Exception
                Me.OnStatusChanged(OperationState.SettingFailed, server, ex)
            End Try
        End Sub

        Public Sub BeginTruncate(ByVal server As Midarel.Entity.ServerEntity)
            Dim caller As Action(Of Midarel.Entity.ServerEntity) = AddressOf Truncate
            caller.BeginInvoke(server, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Truncate raises the Setting, SettingSucceed and SettingFailed states, so status
        ''' listeners see it exactly as they would see a setting job.
        ''' </summary>
        Private Sub Truncate(ByVal server As Midarel.Entity.ServerEntity)

            Try
                Me.OnStatusChanged(OperationState.Setting, server, Nothing)
                Dim workDirectory As String = Me.MakeBackupDirectory(server.Name, server.BackupDirectory)
                Dim invoker As New ProxyInvoker()
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                AddHandler invoker.ActionExecuting, Me._actionExecuting
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.StatusChanged, Me._statusChanged
                invoker.SynchronizingObject = Me.SynchronizingObject
                invoker.WorkDirectory = workDirectory
                Select Case server.SystemType
                    Case SystemTypes.TridiumNiagaraAXV311, SystemTypes.TridiumNiagaraAXV36, SystemTypes.TridiumNiagaraAXV37
                        Dim manager As New Manager.BACnetCommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        manager.Load()
                        ' As in Initialize, it is the server's Operation property, not the name of
                        ' this method, that decides what runs.
                        manager.Execute(server.Operation, server)
                    Case Else
                        Dim manager As New SFC.Manager.CommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        manager.Load()
                        manager.Execute(server.Operation, server)
                End Select
                Me.OnStatusChanged(OperationState.SettingSucceed, server, Nothing)
            Catch ex As Exception
                Me.OnStatusChanged(OperationState.SettingFailed, server, ex)
            End Try
        End Sub

        Public Sub BeginUpdate(ByVal server As Midarel.Entity.ServerEntity)
            ' Like every Begin method here, it does not wait, so a second call for the same server
            ' can run alongside the first.
            Dim caller As Action(Of Midarel.Entity.ServerEntity) = AddressOf Update
            caller.BeginInvoke(server, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Same steps as Initialize, reported with the Update states.
        ''' </summary>
        Private Sub Update(ByVal server As Midarel.Entity.ServerEntity)

            Try
                Me.OnStatusChanged(OperationState.Update, server, Nothing)
                Dim workDirectory As String = Me.MakeBackupDirectory(server.Name, server.BackupDirectory)
                Dim invoker As New ProxyInvoker()
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                AddHandler invoker.ActionExecuting, Me._actionExecuting
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.StatusChanged, Me._statusChanged
                invoker.SynchronizingObject = Me.SynchronizingObject
                invoker.WorkDirectory = workDirectory
                Select Case server.SystemType
                    Case SystemTypes.TridiumNiagaraAXV311, SystemTypes.TridiumNiagaraAXV36, SystemTypes.TridiumNiagaraAXV37
                        Dim manager As New Manager.BACnetCommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        manager.Load()
                        manager.Execute(server.Operation, server)
                    Case Else
                        Dim manager As New SFC.Manager.CommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        manager.Load()
                        manager.Execute(server.Operation, server)
                End Select
                Me.OnStatusChanged(OperationState.UpdateSucceed, server, Nothing)
            Catch ex As Exception
                Me.OnStatusChanged(OperationState.UpdateFailed, server, ex)
            End Try
        End Sub

        Public Sub BeginBackup(ByVal server As Midarel.Entity.ServerEntity)
            Dim caller As Action(Of Midarel.Entity.ServerEntity) = AddressOf Backup
            caller.BeginInvoke(server, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Backup has no system type switch, so Niagara AX servers also run through CommandManager,
        ''' with server.Operation as the operation.
        ''' </summary>
        Private Sub Backup(ByVal server As Midarel.Entity.ServerEntity)

            Try
                Me.OnStatusChanged(OperationState.Backup, server, Nothing)
                Dim workDirectory As String = Me.MakeBackupDirectory(server.Name, server.BackupDirectory)
                Dim invoker As New ProxyInvoker()
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                AddHandler invoker.ActionExecuting, Me._actionExecuting
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.StatusChanged, Me._statusChanged
                invoker.SynchronizingObject = Me.SynchronizingObject
                invoker.WorkDirectory = workDirectory

                Dim manager As New SFC.Manager.CommandManager(invoker)
                AddHandler manager.ProcessStateChanged, Me._processStateChanged
                AddHandler manager.ProgressChanged, Me._progressChanged
                AddHandler manager.ActionExecution, Me._actionExecution
                manager.SynchronizingObject = Me.SynchronizingObject
                manager.WorkDirectory = invoker.WorkDirectory
                manager.Messages = Me.Messages
                manager.Load()
                manager.Execute(server.Operation, server)

                Me.OnStatusChanged(OperationState.BackupSucceed, server, Nothing)
            Catch ex As Exception
                Me.OnStatusChanged(OperationState.BackupFailed, server, ex)
            End Try
        End Sub

        Public Sub BeginRestore(ByVal server As Midarel.Entity.ServerEntity)
            Dim caller As Action(Of Midarel.Entity.ServerEntity) = AddressOf Restore
            caller.BeginInvoke(server, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Like Backup, Restore always uses CommandManager whatever the system type.
        ''' </summary>
        Private Sub Restore(ByVal server As Midarel.Entity.ServerEntity)

            Try
                Me.OnStatusChanged(OperationState.Restore, server, Nothing)
                Dim workDirectory As String = Me.MakeBackupDirectory(server.Name, server.BackupDirectory)
                Dim invoker As New ProxyInvoker()
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                AddHandler invoker.ActionExecuting, Me._actionExecuting
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.StatusChanged, Me._statusChanged
                invoker.SynchronizingObject = Me.SynchronizingObject
                invoker.WorkDirectory = workDirectory

                Dim manager As New SFC.Manager.CommandManager(invoker)
                AddHandler manager.ProcessStateChanged, Me._processStateChanged
                AddHandler manager.ProgressChanged, Me._progressChanged
                AddHandler manager.ActionExecution, Me._actionExecution
                manager.SynchronizingObject = Me.SynchronizingObject
                manager.WorkDirectory = invoker.WorkDirectory
                manager.Messages = Me.Messages
                manager.Load()
                manager.Execute(server.Operation, server)

                Me.OnStatusChanged(OperationState.RestoreSucceed, server, Nothing)
            Catch ex As Exception
                Me.OnStatusChanged(OperationState.RestoreFailed, server, ex)
            End Try

        End Sub

        Public Sub BeginDownload(ByVal server As Midarel.Entity.ServerEntity)
            Dim caller As Action(Of Midarel.Entity.ServerEntity) = AddressOf Download
            caller.BeginInvoke(server, Nothing, Nothing)
        End Sub

        ''' <summary>
        ''' Download chooses the manager by system type, as Initialize does, and reports the
        ''' Download states.
        ''' </summary>
        Private Sub Download(server As Midarel.Entity.ServerEntity)

            Try
                Me.OnStatusChanged(OperationState.Download, server, Nothing)
                Dim workDirectory As String = Me.MakeBackupDirectory(server.Name, server.BackupDirectory)
                Dim invoker As New ProxyInvoker()
                AddHandler invoker.ProcessStateChanged, Me._processStateChanged
                AddHandler invoker.ActionExecuting, Me._actionExecuting
                AddHandler invoker.ActionExecution, Me._actionExecution
                AddHandler invoker.StatusChanged, Me._statusChanged
                invoker.SynchronizingObject = Me.SynchronizingObject
                invoker.WorkDirectory = workDirectory

                Select Case server.SystemType
                    Case SystemTypes.TridiumNiagaraAXV311, SystemTypes.TridiumNiagaraAXV36, SystemTypes.TridiumNiagaraAXV37
                        Dim manager As New Manager.BACnetCommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        manager.Load()
                        manager.Execute(server.Operation, server)
                    Case Else
                        Dim manager As New SFC.Manager.CommandManager(invoker)
                        AddHandler manager.ProcessStateChanged, Me._processStateChanged
                        AddHandler manager.ProgressChanged, Me._progressChanged
                        AddHandler manager.ActionExecution, Me._actionExecution
                        manager.SynchronizingObject = Me.SynchronizingObject
                        manager.WorkDirectory = invoker.WorkDirectory
                        manager.Messages = Me.Messages
                        manager.Load()
                        manager.Execute(server.Operation, server)
                End Select

                Me.OnStatusChanged(OperationState.DownloadSucceed, server, Nothing)
            Catch ex As Exception
                Me.OnStatusChanged(OperationState.DownloadFailed, server, ex)
            End Try
        End Sub

        ''' <summary>
        ''' Builds base\name\timestamp and creates it if needed. The base is path when that is
        ''' non-empty, and otherwise a backup folder under the all-users application data path. For
        ''' example, path D:\bk and name srv1 give D:\bk\srv1\ followed by a 14-digit yyyyMMddHHmmss
        ''' local time.
        ''' </summary>
        Private Function MakeBackupDirectory(ByVal name As String, ByVal path As String) As String
            Dim segments As New List(Of String)()
            ' String.IsNullOrEmpty treats Nothing and an empty string alike; a path made only of
            ' spaces is kept as given.
            If Not String.IsNullOrEmpty(path) Then
                segments.Add(path)
            Else
                segments.Add(System.IO.Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAllUsersAppDataPath(), "backup"))
            End If
            segments.Add(name)
            ' The timestamp has one-second resolution, so two jobs for the same server name
            ' started in the same second share one directory.
            segments.Add(System.DateTime.Now.ToString("yyyyMMddHHmmss"))
            ' Parts are joined with a literal backslash rather than Path.Combine, so a path that
            ' already ends in a backslash produces a doubled separator.
            Dim workDirectory As String = String.Join("\", segments.ToArray())
            If Not System.IO.Directory.Exists(workDirectory) Then
                ' CreateDirectory also creates any missing parent folders, so neither the base nor
                ' the server folder has to exist beforehand.
                System.IO.Directory.CreateDirectory(workDirectory)
            End If
            Return workDirectory
        End Function

#End Region

    End Class

End Namespace
