' Runs a scripted sequence of network actions against one server and reports how it goes through
' events. Load reads the command definition from the script path, either as plain XML or as
' encrypted XML, and Save writes it back in the same form; Execute needs Load to have filled the
' command first. Execute picks the action list for the server's system type, server type and
' operation, then for each action runs a ping, FTP, Telnet or script step. It gathers the results
' into an argument list and passes them to the invoker under the action's identifier. The FTP and
' Telnet clients persist from one action to the next, so a login action opens the session that
' later actions use, and every notification goes through the On* helpers, which marshal to the
' synchronizing object when one is set.
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Scripts
Imports VALRIVIA.Framework.Security.Cryptography
Imports VALRIVIA.Framework.Serialization
Imports System.IO
Imports System.Text
Imports VALRIVIA.Framework.Trace
Imports VALRIVIA.Framework.UI.Forms.Control
Imports System.Threading

Namespace Manager
    Public Class BACnetCommandManager

#Region " Events "

        ''' <summary>
        ''' Each custom event keeps its handlers in a private delegate field, so the On* helpers can
        ''' call that field directly or hand it to the synchronizing object; the three events below
        ''' follow the same pattern.
        ''' </summary>
        Public Custom Event ProcessStateChanged As ProcessStateChangedEventHandler
            AddHandler(ByVal value As ProcessStateChangedEventHandler)
                _processStateChanged = CType([Delegate].Combine(_processStateChanged, value), ProcessStateChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As ProcessStateChangedEventHandler)
                _processStateChanged = CType([Delegate].Remove(_processStateChanged, value), ProcessStateChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ProcessStateChangedEventArgs)
                If _processStateChanged IsNot Nothing Then
                    _processStateChanged.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        Public Custom Event StatusChanged As StatusChangedEventHandler
            AddHandler(ByVal value As StatusChangedEventHandler)
                _statusChanged = CType([Delegate].Combine(_statusChanged, value), StatusChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As StatusChangedEventHandler)
                _statusChanged = CType([Delegate].Remove(_statusChanged, value), StatusChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As StatusChangedEventArgs)
                If _statusChanged IsNot Nothing Then
                    _statusChanged.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        Public Custom Event ProgressChanged As ProgressChangedEventHandler
            AddHandler(ByVal value As ProgressChangedEventHandler)
                _progressChanged = CType([Delegate].Combine(_progressChanged, value), ProgressChangedEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As ProgressChangedEventHandler)
                _progressChanged = CType([Delegate].Remove(_progressChanged, value), ProgressChangedEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
                If _progressChanged IsNot Nothing Then
                    _progressChanged.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

        Public Custom Event ActionExecution As ActionExecutionEventHandler
            AddHandler(ByVal value As ActionExecutionEventHandler)
                _actionExecution = CType([Delegate].Combine(_actionExecution, value), ActionExecutionEventHandler)
            End AddHandler
            RemoveHandler(ByVal value As ActionExecutionEventHandler)
                _actionExecution = CType([Delegate].Remove(_actionExecution, value), ActionExecutionEventHandler)
            End RemoveHandler
            RaiseEvent(ByVal sender As Object, ByVal e As ActionExecutionEventArgs)
                If _actionExecution IsNot Nothing Then
                    _actionExecution.Invoke(sender, e)
                End If
            End RaiseEvent
        End Event

#End Region


#Region " Fields "

        Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke
        ''' <summary>
        ''' The script path joins the application folder with the "Script" setting. A name ending in
        ''' ".xml" (any case) is read and written as plain XML, and any other name as encrypted XML.
        ''' </summary>
        Private _path As String = String.Format("{0}\{1}", AppUtils.GetAppPath(), AppUtils.GetAppSetting("Script"))
        Private _workDirectory As String
        ''' <summary>
        ''' Command definition filled by Load and read by Execute and Save, so Load has to run
        ''' before either of them.
        ''' </summary>
        Private _command As Midarel.Entity.Command
        ''' <summary>
        ''' Receives each action's identifier together with the collected arguments. It is loaded
        ''' once, in the constructor.
        ''' </summary>
        Dim _invoker As Midarel.Controller.AbstractInvoker
        ''' <summary>
        ''' Named "debug" in the constructor; TraceWrite writes each failure report here as well as
        ''' to Trace.
        ''' </summary>
        Private _trace As LogWriter = New LogWriter()
        Private _processStateChanged As ProcessStateChangedEventHandler
        Private _progressChanged As ProgressChangedEventHandler
        Private _statusChanged As StatusChangedEventHandler
        Private _actionExecution As ActionExecutionEventHandler
        ''' <summary>
        ''' Holds user-facing texts keyed by an action's Progress value and by "Complete". Execute
        ''' calls ContainsKey on it, so it has to be assigned before Execute runs.
        ''' </summary>
        Private _Messages As Dictionary(Of String, String)

#End Region

#Region " Properties "

        ''' <summary>
        ''' メッセージ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Messages As Dictionary(Of String, String)
            Get
                Return Me._Messages
            End Get
            Set(value As Dictionary(Of String, String))
                Me._Messages = value
            End Set
        End Property

        ''' <summary>
        ''' イベント発生元スレッド
        ''' </summary>
        ''' <remarks></remarks>
        Public Property SynchronizingObject As System.ComponentModel.ISynchronizeInvoke
            Get
                Return _synchronizingObject
            End Get
            Set(value As System.ComponentModel.ISynchronizeInvoke)
                ' When set, state, progress and status events are posted with BeginInvoke and do
                ' not block Execute, while action-execution events use Invoke and wait for the
                ' handler.
                _synchronizingObject = value
            End Set
        End Property

        ''' <summary>
        ''' 作業ディレクトリ
        ''' </summary>
        ''' <remarks></remarks>
        Public Property WorkDirectory As String
            Get
                Return _workDirectory
            End Get
            Set(value As String)
                ' Local folder used to build the local file name for FTP get and put, unless the
                ' request asks for a temporary file.
                _workDirectory = value
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New(ByVal invoker As Midarel.Controller.AbstractInvoker)
            _trace.Name = "debug"
            _invoker = invoker
            ' The invoker is loaded here, so its targets are ready before the first Execute.
            _invoker.Load()
        End Sub

#End Region

#Region " Methods "

        ''' <summary>
        ''' ファイルから読み込む。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Load()
            ' Case-insensitive extension check; an ".xml" path is deserialized straight from the
            ' file.
            If _path.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                Dim serializer As New XmlFileSerializer(Of Midarel.Entity.Command)
                _command = serializer.Deserialize(_path)
            Else
                Using fs As FileStream = New FileStream(_path, FileMode.Open, FileAccess.Read)
                    Using ms As New System.IO.MemoryStream

                        ' A VB array bound is the last index, so length - 1 makes the buffer
                        ' exactly fs.Length bytes, and the whole file is read in one call.
                        Dim data(CInt(fs.Length - 1)) As Byte
                        fs.Read(data, 0, data.Length)

                        Dim crypt As New RijndaelManager()
                        ' Save encrypts with the same passphrase, so files written by Save can be
                        ' decrypted here.
                        crypt.Decrypt(ms, data, "<encryption-passphrase>")

                        ' A new stream over the decrypted bytes starts at position zero, so
                        ' deserialization reads from the start wherever Decrypt left ms.
                        Using memoryStream As New System.IO.MemoryStream(ms.ToArray())
                            Dim serializer As New XmlFileSerializer(Of Midarel.Entity.Command)
                            _command = serializer.Deserialize(memoryStream)
                        End Using
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' ファイルへ保存する。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Save()

            ' Creates the script folder first, because the FileStream below can create the file
            ' but not a missing folder.
            Dim path As String = IO.Path.GetDirectoryName(Me._path)
            If IO.Directory.Exists(path) = False Then
                IO.Directory.CreateDirectory(path)
            End If

            If Me._path.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                Dim serializer As XmlFileSerializer(Of Midarel.Entity.Command) = New XmlFileSerializer(Of Midarel.Entity.Command)()
                serializer.Serialize(Me._path, _command)
            Else
                ' FileMode.Create truncates an existing file, so the old content is fully
                ' replaced.
                Using fs As FileStream = New FileStream(Me._path, FileMode.Create)
                    Using ms As System.IO.MemoryStream = New MemoryStream()
                        Dim serializer As XmlFileSerializer(Of Midarel.Entity.Command) = New XmlFileSerializer(Of Midarel.Entity.Command)()
                        ' The XML is serialized to memory first, because only encrypted bytes are
                        ' written to the file.
                        serializer.Serialize(ms, _command)
                        Dim data() As Byte = ms.ToArray()
                        Dim crypt As RijndaelManager = New RijndaelManager()
                        crypt.Encrypt(fs, data, "<encryption-passphrase>")
                    End Using
                End Using
            End If
        End Sub


        ''' <summary>
        ''' 実行する。
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Execute(ByVal operation As Integer, ByVal server As Midarel.Entity.ServerEntity)
            ' One ping object serves every Ping action. ftpClient and ts start empty and live
            ' across the whole loop, so a login action opens a session that later actions reuse;
            ' the Finally block closes both.
            Dim ping As New VALRIVIA.Framework.Net.Sockets.Ping()

            Dim ftpClient As Midarel.SFC.Connects.IFtpClient = Nothing
            Dim ts As Midarel.SFC.Connects.IRemoteLoginClient = Nothing

            Try

                ' Actions come from the device matching the server's system and server type, then
                ' the script at index operation; every progress percentage below is relative to
                ' actions.Count.
                Dim actions As ActionCollection = Me._command.GetDevice(server.SystemType, server.ServerType).ScriptCollection.Item(operation).ActionCollection
                For i As Integer = 0 To actions.Count - 1

                    Dim flag As Boolean
                    Dim retryCount As Integer

                    Dim entity As ActionEntity = actions.Item(i)

                    ' Before the step runs, a known Progress key reports the share already done.
                    ' For example, index 1 of 8 gives 12.5, which Convert.ToInt32 rounds to even:
                    ' 12.
                    If Not String.IsNullOrEmpty(entity.Progress) Then
                        If Me._Messages.ContainsKey(entity.Progress) Then
                            OnProgressChange(Convert.ToInt32((i / actions.Count) * 100.0), Me._Messages.Item(entity.Progress))
                        End If
                    End If

                    ' Retry counts extra attempts, and each loop ends once the decremented count
                    ' drops below zero. Retry 0 gives one attempt and Retry 2 gives three; a
                    ' negative Retry becomes 255 and allows 256.
                    retryCount = entity.Retry
                    If retryCount < 0 Then retryCount = Byte.MaxValue

                    ' flag records success for this action. If it is still False after the step
                    ' and the invoker call, a ScriptException ends the whole run unless
                    ' IgnoreException is set.
                    flag = False
                    ' The server is always the first argument; each service branch appends its
                    ' results after it.
                    Dim arguments As New List(Of Object)
                    arguments.Add(server)
                    Select Case entity.Service
                        Case VALRIVIA.Framework.Net.Scripts.Service.Ping

                            ' An empty Response counts as "true": the step succeeds as soon as a
                            ' ping does not throw. "false" succeeds only when the ping throws, and
                            ' any other value never succeeds, so every attempt runs.
                            If String.IsNullOrEmpty(entity.Response) Then entity.Response = "true"

                            Do
                                Try

                                    ping.Send(server.Address)
                                    If entity.Response.ToLowerInvariant() = "true" Then flag = True

                                Catch ex As Exception
                                    ' Failed attempts are reported only when IgnoreException is
                                    ' off; the retry loop continues either way.
                                    If entity.IgnoreException = False Then
                                        OnActionExecution(server, entity, ex)
                                    End If
                                    If entity.Response.ToLowerInvariant = "false" Then flag = True
                                End Try

                                retryCount -= 1
                            Loop While flag = False AndAlso retryCount >= 0

                            ' After the loop, a report with no exception is always sent, whether
                            ' or not an attempt succeeded.
                            OnActionExecution(server, entity, Nothing)

                        Case VALRIVIA.Framework.Net.Scripts.Service.Ftp

                            ' values(0) is the FTP verb and the rest are its parameters. Verbs are
                            ' compared case-insensitively, and an unknown verb does nothing but
                            ' still succeeds.
                            Dim values() As String = Midarel.Common.Util.StringUtils.SplitData(entity.Request)
                            Do
                                Try

                                    If values(0).ToLowerInvariant() = "login" Then

                                        Try
                                            ' Any open session is closed first, and close errors
                                            ' are ignored, so a second login replaces the earlier
                                            ' client.
                                            If ftpClient IsNot Nothing AndAlso ftpClient.Connected Then ftpClient.Close()
                                        Catch
                                        End Try
                                        ' The factory picks the client type from the server.
                                        ' Transfers use text mode in euc-jp with a 60000 ms
                                        ' timeout, which an optional fourth parameter overrides.
                                        ftpClient = Midarel.SFC.Connects.FtpClientFactory.Create(server)

                                        ftpClient.Timeout = 60000
                                        ftpClient.Server = server.Address
                                        ftpClient.Username = values(1)
                                        ftpClient.Password = values(2)
                                        ftpClient.FileType = VALRIVIA.Framework.Net.Ftp.FileType.Text
                                        ftpClient.Charset = "euc-jp"
                                        If values.Length > 3 Then ftpClient.Timeout = Convert.ToInt32(values(3))

                                    ElseIf values(0).ToLowerInvariant() = "logoff" Then
                                        If ftpClient.Connected Then ftpClient.Close()

                                    ElseIf values(0).ToLowerInvariant() = "cd" Then
                                        ftpClient.SetDirectory(values(1))

                                    ElseIf values(0).ToLowerInvariant() = "get" Then

                                        ' A "*" in the local-name slot means a wildcard download
                                        ' into the work directory. A bare "*" becomes an empty
                                        ' pattern, and any other value containing "*" is passed on
                                        ' as the pattern.
                                        If values(2).IndexOf("*") > -1 Then
                                            Dim pattern As String = String.Empty
                                            If values(2) <> "*" Then pattern = values(2)
                                            Dim files As VALRIVIA.Framework.Net.Ftp.FtpFile() = ftpClient.[Get](values(1), pattern, _workDirectory, True, False)
                                            arguments.Add(files)
                                        ElseIf String.Equals(values(2), "?MEMORY", StringComparison.InvariantCultureIgnoreCase) Then

                                            For j = 3 To values.Length - 1
                                                arguments.Add(values(j))
                                            Next

                                            Dim targets() As String = values(1).Split(";"c)
                                            Dim paths As New List(Of String)
                                            Dim patterns As New List(Of String)

                                            For Each t In targets
                                                Dim path As String = t.Substring(t.IndexOf("/"), t.LastIndexOf("/") - t.IndexOf("/") + 1)
                                                paths.Add(path)
                                                If t.IndexOf("*") > -1 AndAlso t.IndexOf("*") <> t.Length - 1 Then
                                                    patterns.Add(t.Substring(t.IndexOf("*")))
                                                Else
                                                    patterns.Add(String.Empty)
                                                End If
                                            Next

                                            ' Each path is fetched with its pattern and no local
                                            ' file. A cloned action whose Request is "path
                                            ' pattern" is reported, so listeners see every fetch
                                            ' separately.
                                            For j = 0 To paths.Count - 1
                                                Dim files As VALRIVIA.Framework.Net.Ftp.FtpFile() = ftpClient.[Get](paths(j), patterns(j), False)
                                                arguments.Add(files)

                                                Dim subAction As Scripts.ActionEntity = entity.Clone()
                                                subAction.Request = paths(j) & " " & patterns(j)
                                                OnActionExecution(server, subAction, Nothing)
                                            Next

                                        Else
                                            ' ?TEMPORARY downloads into a newly created temporary
                                            ' file; any other name is placed under the work
                                            ' directory.
                                            Dim file As String = String.Empty
                                            If String.Equals(values(2), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                                                file = Path.GetTempFileName()
                                            Else
                                                file = (Me._workDirectory & ("\" & values(2)))
                                            End If
                                            Dim files As VALRIVIA.Framework.Net.Ftp.FtpFile = ftpClient.[Get](values(1), file)
                                            arguments.Add(files)
                                        End If

                                    ElseIf values(0).ToLowerInvariant() = "put" Then

                                        ' The local source follows the same rule: ?TEMPORARY names
                                        ' a new temporary file, otherwise the file is under the
                                        ' work directory. values(2) is the remote target.
                                        Dim file As String = String.Empty
                                        If String.Equals(values(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                                            file = Path.GetTempFileName()
                                        Else
                                            file = (Me._workDirectory & ("\" & values(1)))
                                        End If
                                        Dim files As VALRIVIA.Framework.Net.Ftp.FtpFile = ftpClient.Put(file, values(2))
                                        arguments.Add(files)

                                    ElseIf values(0).ToLowerInvariant() = "mkdir" Then

                                        ' Each ';'-separated directory is created with a raw MKD
                                        ' command, in the order given.
                                        Dim path() As String = values(1).Split(";"c)
                                        For Each p In path
                                            Dim code As String = ftpClient.Invoke(VALRIVIA.Framework.Net.Ftp.FtpCommand.Mkd, p, False).Response.Code
                                        Next

                                    ElseIf values(0).ToLowerInvariant() = "delete" Then

                                        ' Sorting and then reversing puts deeper paths before
                                        ' their parents. For example, "/a;/a/b" is deleted as
                                        ' "/a/b" first and then "/a".
                                        Dim files As New List(Of VALRIVIA.Framework.Net.Ftp.FtpFile)
                                        Dim t() As String = values(1).Split(";"c)
                                        Array.Sort(t)
                                        Array.Reverse(t)

                                        For Each p In t
                                            files.AddRange(ftpClient.Delete(p, String.Empty, True, True))

                                            Dim subAction As Scripts.ActionEntity = entity.Clone()
                                            subAction.Request = p
                                            OnActionExecution(server, subAction, Nothing)
                                        Next

                                    ElseIf values(0).ToLowerInvariant() = "list" Then

                                        ' The listing is added first, followed by any parameters
                                        ' after the path.
                                        Dim lists As VALRIVIA.Framework.Net.Ftp.Listing = ftpClient.[List](values(1), True)
                                        arguments.Add(lists)

                                        For j = 2 To values.Length - 1
                                            arguments.Add(values(j))
                                        Next

                                    End If
                                    ' Reached only when the verb's work did not throw, which also
                                    ' covers unknown verbs.
                                    flag = True

                                Catch ex As Exception
                                    If entity.IgnoreException = False Then
                                        OnActionExecution(server, entity, ex)
                                    End If
                                End Try

                                retryCount -= 1
                            Loop While flag = False AndAlso retryCount >= 0

                            OnActionExecution(server, entity, Nothing)

                        Case VALRIVIA.Framework.Net.Scripts.Service.Telnet

                            Dim values() As String = Midarel.Common.Util.StringUtils.SplitData(entity.Request)
                            Dim buffer As String = String.Empty
                            ' canRetry keeps looping while the action has not succeeded and
                            ' retries remain, sleeping one second before each new attempt. Its
                            ' Boolean argument is ignored.
                            Dim canRetry As New Predicate(Of Boolean)(Function()
                                                                          Dim retry As Boolean = flag = False AndAlso Not (retryCount < 0)
                                                                          If retry Then Thread.Sleep(1000)
                                                                          Return retry
                                                                      End Function)

                            Do

                                ' The buffer is cleared on every attempt, so each argument holds
                                ' output from a single attempt only.
                                buffer = String.Empty
                                Try

                                    If values(0).ToLowerInvariant() = "login" Then

                                        Try
                                            If ts IsNot Nothing AndAlso ts.Connected Then ts.Close()
                                        Catch
                                        End Try
                                        ts = Midarel.SFC.Connects.RemoteLoginFactory.Create(server)

                                        ' Connecting may take 30 s, and each receive may take 180
                                        ' s unless a "telnet timeout" script step changes it.
                                        ts.ConnectTimeout = 30000
                                        ts.ReceiveTimeout = 180000
                                        ts.Charset = "euc-jp"

                                        ' With four or more values the four-argument Login is
                                        ' used; shorter requests use the six-argument overload
                                        ' with the fixed "word :" text.
                                        If values.Length >= 4 Then
                                            ts.Login(server.Address, values(1), values(2), values(3))
                                        Else
                                            ts.Login(server.Address, String.Empty, String.Empty, values(1), "word :", values(2))
                                        End If

                                    ElseIf values(0).ToLowerInvariant() = "logoff" Then

                                        If ts.Connected Then
                                            ts.Close()
                                        End If
                                    Else
                                        ' Any other verb sends the whole Request line. An empty
                                        ' Response, or one starting with "-", reads until some
                                        ' output arrives; otherwise the client waits for the
                                        ' Response text.
                                        ts.Send(entity.Request & vbCrLf)
                                        If String.IsNullOrEmpty(entity.Response) OrElse entity.Response.StartsWith("-") Then
                                            Do While String.IsNullOrEmpty(buffer)
                                                buffer &= ts.Stream.Read()
                                            Loop
                                        Else
                                            buffer &= ts.WaitFor(entity.Response)
                                        End If
                                    End If

                                    ' A Response starting with "-" means the rest must be absent:
                                    ' "-ERROR" succeeds only when the output has no "ERROR". Login
                                    ' and logoff leave the buffer empty, so they pass this check.
                                    If Not String.IsNullOrEmpty(entity.Response) AndAlso entity.Response.StartsWith("-") Then
                                        flag = buffer.IndexOf(entity.Response.Substring(1)) < 0
                                    Else
                                        flag = True
                                    End If
                                    ' Output is added on every attempt, so an action that retries
                                    ' adds one string per attempt.
                                    arguments.Add(buffer)

                                Catch ex As Exception
                                    If entity.IgnoreException = False Then
                                        OnActionExecution(server, entity, ex)
                                    End If
                                End Try

                                ' The count is decremented before canRetry checks it, so attempts
                                ' match the other loops: Retry 1 gives two attempts with a
                                ' one-second pause between them.
                                retryCount -= 1
                            Loop While canRetry(True)

                            OnActionExecution(server, entity, Nothing)

                        Case VALRIVIA.Framework.Net.Scripts.Service.Script
                            ' Script steps run once with no retry, and their exceptions are
                            ' reported even when IgnoreException is set.
                            Dim values() As String = Midarel.Common.Util.StringUtils.SplitData(entity.Request)
                            Try

                                ' "ftp" passes the current FTP client and the action, plus the
                                ' command when the first parameter is "truncate", followed by all
                                ' parameters.
                                If values(0).ToLowerInvariant() = "ftp" Then
                                    flag = True
                                    arguments.Add(ftpClient)
                                    arguments.Add(entity)
                                    If values.Length > 1 AndAlso values(1).ToLowerInvariant() = "truncate" Then
                                        arguments.Add(_command)
                                    End If
                                    For i2 = 1 To values.Length - 1
                                        arguments.Add(values(i2))
                                    Next
                                    OnActionExecution(server, entity, Nothing)
                                ElseIf values(0).ToLowerInvariant() = "telnet" Then
                                    ' "telnet timeout n" changes the receive timeout of the
                                    ' current session. A non-numeric n leaves flag False, so the
                                    ' step fails.
                                    If values(1).ToLowerInvariant() = "timeout" Then
                                        Dim number As Integer = 0
                                        If Int32.TryParse(values(2), number) Then
                                            ts.ReceiveTimeout = number
                                            flag = True
                                            OnActionExecution(server, entity, Nothing)
                                        End If
                                    End If
                                ElseIf values(0).ToLowerInvariant() = "sleep" Then
                                    ' The parameter is in seconds: "sleep 5" waits 5000 ms.
                                    Thread.Sleep(Int32.Parse(values(1)) * 1000)
                                    flag = True
                                ElseIf values(0).ToLowerInvariant() = "collection" Then
                                    ' "collection" passes the action, the whole action list and
                                    ' the current index, so the invoked target can read the
                                    ' surrounding steps.
                                    arguments.Add(entity)
                                    arguments.Add(actions)
                                    arguments.Add(i)
                                    For i2 = 1 To values.Length - 1
                                        arguments.Add(values(i2))
                                    Next
                                    flag = True
                                ElseIf values(0).ToLowerInvariant() = "none" Then
                                    arguments.Add(entity)
                                    For i2 = 1 To values.Length - 1
                                        arguments.Add(values(i2))
                                    Next
                                    flag = True
                                Else
                                    ' Any other first word passes the raw Request as the only
                                    ' extra argument.
                                    arguments.Add(entity.Request)
                                    flag = True
                                End If
                            Catch ex As Exception
                                OnActionExecution(server, entity, ex)
                            End Try
                    End Select

                    ' The invoker runs only when the action has an Identifier, after the service
                    ' step. If it fails, the failure is reported and the step is marked failed
                    ' even when the service part succeeded.
                    If Not String.IsNullOrEmpty(entity.Identifier) Then

                        Dim action As ActionEntity = entity.Clone()
                        action.Request = entity.Identifier
                        Try
                            Me._invoker.Invoke(entity.Identifier, arguments.ToArray)
                            OnActionExecution(server, action, Nothing)

                        Catch ex As Exception
                            OnActionExecution(server, action, ex)
                            flag = False
                        End Try
                    End If

                    ' Completion is rounded down: 1 of 3 gives 33.33, reported as 33, and the last
                    ' action gives 100.
                    Dim percentage As Double = NumberUtils.RoundDown(CDbl(((i + 1) / CDbl(actions.Count))) * 100.0, 0)
                    OnProgressChange(Convert.ToInt32(percentage))

                    If flag = False AndAlso entity.IgnoreException = False Then
                        Throw New ScriptException(entity)
                    End If

                Next
                ' Completed is raised only when Messages has a "Complete" text; otherwise a
                ' successful run ends silently.
                If Me._Messages.ContainsKey("Complete") Then
                    OnProcessStateChange(ProcessState.Completed, Me._Messages.Item("Complete"))
                End If

            Catch ex As Exception
                ' Every failure, including a ScriptException from a failed step, is logged and
                ' raised as Canceled, then rethrown so the caller also sees it.
                TraceWrite(Nothing, ex)
                OnProcessStateChange(ProcessState.Canceled, ex)
                Throw
            Finally
                ' Each client is closed in its own Try, so an error closing one does not skip the
                ' other.
                Try
                    If ftpClient.Connected Then ftpClient.Close()

                Catch
                End Try

                Try
                    If ts.Connected Then ts.Close()

                Catch
                End Try
            End Try
        End Sub

        ''' <summary>
        ''' Writes a timestamped failure report with the action's service and request when an action
        ''' is given, then the exception's source, message and stack trace.
        ''' </summary>
        Private Sub TraceWrite(ByVal action As ActionEntity, ByVal ex As Exception)
            Dim builder As New StringBuilder
            builder.AppendFormat("[{0}]\n", Now)
            If Not action Is Nothing Then
                builder.AppendFormat("(Service)   {0}\n", action.Service)
                builder.AppendFormat("(Request)   {0}\n", action.Request)
            End If
            builder.AppendFormat("(Source)    {0}\n", ex.Source)
            builder.AppendFormat("(Message)   {0}\n", ex.Message)
            builder.AppendFormat("(StackTrace)\n{0}\n", ex.StackTrace)
            ' VB string literals have no escape sequences, so "\n" above is two literal
            ' characters; this step turns them into CRLF.
            builder = builder.Replace("\n", vbCrLf)

            Trace.WriteLine(builder.ToString)
            Me._trace.Write(builder.ToString)
        End Sub

        ''' <summary>
        ''' Every OnProcessStateChange overload builds its event args and ends in the overload that
        ''' dispatches them.
        ''' </summary>
        Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState)
            OnProcessStateChange(state, String.Empty)
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String)
            OnProcessStateChange(New ProcessStateChangedEventArgs(state, message))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal ex As Exception)
            OnProcessStateChange(New ProcessStateChangedEventArgs(state, ex))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String, ByVal ex As Exception)
            OnProcessStateChange(New ProcessStateChangedEventArgs(state, message, ex))
        End Sub

        Protected Overridable Sub OnProcessStateChange(ByVal e As ProcessStateChangedEventArgs)
            If _processStateChanged Is Nothing Then Exit Sub
            If Me._synchronizingObject Is Nothing Then
                _processStateChanged.Invoke(Me, e)
            Else
                ' BeginInvoke only queues the call, so the handler may run after Execute has moved
                ' on or rethrown.
                Me._synchronizingObject.BeginInvoke(_processStateChanged, New Object() {Me, e})
            End If
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal percentage As Integer)
            OnProgressChange(percentage, String.Empty)
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
            OnProgressChange(New ProgressChangedEventArgs(percentage, message))
        End Sub

        Protected Overridable Sub OnProgressChange(ByVal e As ProgressChangedEventArgs)
            If _progressChanged Is Nothing Then Exit Sub
            If Me._synchronizingObject Is Nothing Then
                _progressChanged.Invoke(Me, e)
            Else
                Me._synchronizingObject.BeginInvoke(_progressChanged, New Object() {Me, e})
            End If
        End Sub

        ''' <summary>
        ''' A fresh StatusChangedEventArgs is built on each path, and the handler is posted without
        ''' waiting, like the other state events.
        ''' </summary>
        Private Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As INetDevice, ByVal exception As Exception)
            If _statusChanged Is Nothing Then Exit Sub
            If Me._synchronizingObject Is Nothing Then
                _statusChanged.Invoke(Me, New StatusChangedEventArgs(eventType, server, exception))
            Else
                Me._synchronizingObject.BeginInvoke(_statusChanged, New Object() {Me, New StatusChangedEventArgs(eventType, server, exception)})
            End If
        End Sub

        Protected Sub OnActionExecution(ByVal device As INetDevice, ByVal action As ActionEntity, ByVal exception As Exception)
            If _actionExecution Is Nothing Then Exit Sub
            If Me._synchronizingObject Is Nothing Then
                _actionExecution.Invoke(Me, New ActionExecutionEventArgs(device, action, exception))
            Else
                ' Invoke blocks until the handler finishes on the synchronizing thread, so Execute
                ' waits for each action report before continuing.
                Me._synchronizingObject.Invoke(_actionExecution, New Object() {Me, New ActionExecutionEventArgs(device, action, exception)})
            End If
        End Sub

#End Region

    End Class

End Namespace
