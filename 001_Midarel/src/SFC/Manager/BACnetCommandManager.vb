' Runs a scripted sequence of actions against one server: ping checks, FTP transfers, remote-login
' command exchanges and local steps whose results go to an invoker. The script definition is read
' by Load from either a plain XML file or an encrypted file, and Save writes it back in the same
' format. Load must run before Execute, because Execute reads the deserialized script. Within one
' Execute call, a single FTP client and a single remote-login client are carried from action to
' action, so "login" actions open sessions that later actions reuse, and both are closed in
' Finally. Progress, state and per-action results are reported through events, which are
' marshalled through SynchronizingObject when it is set.
Imports System.Text
Imports System.ComponentModel
Imports System.Threading
Imports Midarel.SFC.Connects
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Trace
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Net.Scripts
Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports Midarel.Common.Util

Namespace SFC.Manager
	Public Class BACnetCommandManager
        ''' <summary>
        ''' When set, every event is routed through this object. Progress, process-state and status
        ''' events use BeginInvoke, which does not wait for the handler. Action-execution events use
        ''' Invoke, which blocks until the handler finishes.
        ''' </summary>
        Private _synchronizingObject As ISynchronizeInvoke
        ''' <summary>
        ''' The script path is the application path joined with the "Script" setting. Its extension
        ''' decides, in both Load and Save, whether the file is plain XML or encrypted.
        ''' </summary>
        Private _path As String = String.Format("{0}\{1}", AppUtils.GetAppPath, AppUtils.GetAppSetting("Script"))
        ''' <summary>
        ''' Local folder that FTP "get" and "put" join plain file names onto with a backslash. It is
        ''' Nothing until WorkDirectory is assigned.
        ''' </summary>
        Private _workDirectory As String
        ''' <summary>
        ''' Assigned only by Load. Execute and Save both read it, so Load has to run first.
        ''' </summary>
        Private _command As Command
		''' <summary>
		''' Receives each action's Identifier together with the parameters collected for that
		''' action.
		''' </summary>
		Private _invoker As Midarel.Controller.AbstractInvoker
		Private _trace As LogWriter = New LogWriter()

        Public Event ProcessStateChanged As ProcessStateChangedEventHandler
        Public Event StatusChanged As StatusChangedEventHandler
        Public Event ProgressChanged As VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventHandler
        Public Event ActionExecution As ActionExecutionEventHandler
#Region " Constructors "
        ''' <summary>
        ''' Loads the invoker immediately, but does not read the script. Callers still have to call
        ''' Load before Execute.
        ''' </summary>
        Public Sub New(ByVal invoker As Midarel.Controller.AbstractInvoker)
            _trace.Name = "debug"
            _invoker = invoker
            _invoker.Load()
        End Sub
#End Region

#Region " Public Methods "
        Public Sub Load()
            ' The comparison ignores case, so a name ending in ".XML" is also treated as plain
            ' XML.
            If _path.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                Dim xmlSerializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                _command = xmlSerializer.Deserialize(_path)
            Else
                ' The encrypted branch reads the whole file into one byte array, decrypts it into
                ' msPlain, and then deserializes from a copy of the decrypted bytes.
                Using fsRead As System.IO.FileStream = New System.IO.FileStream(_path, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                    Using msPlain As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim fsLen As Long = fsRead.Length
                        ' The upper bound fsLen - 1 sizes the array to exactly fsLen bytes; for
                        ' example, a 1024-byte file gives indexes 0 to 1023. The Integer cast
                        ' limits the file to what fits in an Integer length.
                        Dim fullByte(CType(fsLen - 1, Integer)) As Byte
                        'Read from the stream
                        fsRead.Read(fullByte, 0, CType(fullByte.Length, Integer))

                        Dim cry As VALRIVIA.Framework.Security.Cryptography.RijndaelManager = New VALRIVIA.Framework.Security.Cryptography.RijndaelManager()
                        cry.Decrypt(msPlain, fullByte, "<encryption-password>")

                        ' Copying ToArray into a new stream gives the deserializer a stream that
                        ' starts at the first byte, wherever Decrypt left the position of msPlain.
                        Using msPlain1 As System.IO.MemoryStream = New System.IO.MemoryStream(msPlain.ToArray)
                            Dim xmlSerializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                            _command = xmlSerializer.Deserialize(msPlain1)
                        End Using
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' Mirrors Load: the same extension test picks plain XML or encrypted output. The script's
        ''' folder is created first if it is missing.
        ''' </summary>
        Public Sub Save()
            ' Make sure file directory existence
            Dim directoryName As String = System.IO.Path.GetDirectoryName(_path)
            If Not System.IO.Directory.Exists(directoryName) Then
                System.IO.Directory.CreateDirectory(directoryName)
            End If

            If _path.EndsWith(".xml", StringComparison.OrdinalIgnoreCase) Then
                Dim xmlSerializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                xmlSerializer.Serialize(_path, _command)
            Else
                ' FileMode.Create replaces any existing file, so a smaller script leaves no stale
                ' trailing bytes.
                Using fsWrite As System.IO.FileStream = New System.IO.FileStream(_path, System.IO.FileMode.Create)
                    Using msWrite As System.IO.MemoryStream = New System.IO.MemoryStream
                        Dim xmlSerializer As XmlFileSerializer(Of Command) = New XmlFileSerializer(Of Command)
                        ' The XML is serialized into memory first, so that the encryptor receives
                        ' the complete plaintext in a single call.
                        xmlSerializer.Serialize(msWrite, _command)

                        Dim cry As VALRIVIA.Framework.Security.Cryptography.RijndaelManager = New VALRIVIA.Framework.Security.Cryptography.RijndaelManager()
                        cry.Encrypt(fsWrite, msWrite.ToArray(), "<encryption-password>")
                    End Using
                End Using
            End If
        End Sub

        ''' <summary>
        ''' operation indexes the script list of the device selected by the server's system and
        ''' server types, and the actions run in order. A non-ignored failure throws
        ''' ScriptException, which stops the remaining actions. The outer Catch logs it, raises
        ''' Failed and rethrows.
        ''' </summary>
        Public Sub Execute(ByVal operation As Integer, ByVal server As ServerEntity)
            Dim pingRemote As New VALRIVIA.Framework.Net.Sockets.Ping
            ' Declared outside the loop so that a session opened by one action's login is still
            ' available to later actions.
            Dim ftpClient As IFtpClient = Nothing
            Dim remoteLoginClient As IRemoteLoginClient = Nothing

            Try
                Dim actions As ActionCollection = _command.GetDevice(server.SystemType, server.ServerType).ScriptCollection(operation).ActionCollection
                For i As Integer = 0 To actions.Count - 1
                    Dim action As ActionEntity = actions(i)

                    '触发通知处理
                    If Not String.IsNullOrEmpty(action.Progress) AndAlso _Messages.ContainsKey(action.Progress) Then
                        OnProgressChange(Convert.ToInt32(i / (actions.Count) * 100), _Messages(action.Progress))
                    End If

                    ' Retry counts extra attempts, because each loop decrements after trying and
                    ' continues while the value is still at least 0. Retry = 2 gives up to 3
                    ' attempts. A negative value becomes 255, which allows up to 256 attempts.
                    Dim retryTimes As Integer = action.Retry
                    If retryTimes < 0 Then retryTimes = Byte.MaxValue ' -1 代表最大次数 (Note: Byte.MaxValue = 255)
                    Dim actionSuccessed As Boolean = False


                    ' The server is always the first parameter. Each service branch appends its
                    ' results, and the whole list goes to the invoker after the branch.
                    Dim parameters As New List(Of Object)
                    parameters.Add(server)

                    Select Case action.Service
                        ' Success depends only on whether Send throws. A Response of "true"
                        ' succeeds when it does not throw, and "false" succeeds when it does. An
                        ' empty Response is written back onto the action as "true". Any other
                        ' value never succeeds, so every retry is used up.
                        Case Service.Ping
                            If String.IsNullOrEmpty(action.Response) Then action.Response = "true"

                            Do
                                Try
                                    pingRemote.Send(server.Address)
                                    If action.Response.ToLowerInvariant = "true" Then actionSuccessed = True
                                Catch ex As Exception
                                    If Not action.IgnoreException Then
                                        ' Each failed attempt is reported with its exception,
                                        ' unless the action ignores exceptions.
                                        OnActionExecution(server, action, ex)
                                    End If

                                    If action.Response.ToLowerInvariant = "false" Then actionSuccessed = True
                                End Try
                                retryTimes -= 1
                            Loop While Not actionSuccessed AndAlso retryTimes >= 0

                            ' This closing report carries no exception and is raised whether or
                            ' not any attempt succeeded.
                            OnActionExecution(server, action, Nothing)

                        Case Service.Ftp
                            ' SplitData breaks Request into fields. The first field is the verb,
                            ' matched case-insensitively below, and the rest are its arguments.
                            Dim requestParams As String() = Midarel.Common.Util.StringUtils.SplitData(action.Request)
                            Dim newFtpFile As VALRIVIA.Framework.Net.Ftp.FtpFile()
                            Dim newListing As VALRIVIA.Framework.Net.Ftp.Listing

                            Do
                                Try
                                    If requestParams(0).ToLowerInvariant = "login" Then
                                        ' Each login attempt creates a new client. Any earlier one
                                        ' is closed first.
                                        Try
                                            ' Any earlier client is closed inside its own Try, so
                                            ' an error while closing cannot stop the new login.
                                            If ftpClient IsNot Nothing AndAlso ftpClient.Connected Then ftpClient.Close()
                                        Catch
                                        End Try
                                        ftpClient = Connects.FtpClientFactory.Create(server)
                                        ' Default timeout, replaced by the fourth field when one
                                        ' is present. Transfers are fixed to ASCII type with the
                                        ' "euc-jp" charset.
                                        ftpClient.Timeout = 60000
                                        ftpClient.Server = server.Address
                                        ftpClient.Username = requestParams(1)
                                        ftpClient.Password = requestParams(2)
                                        ftpClient.FileType = VALRIVIA.Framework.Net.Ftp.FileType.Ascii
                                        ftpClient.Charset = "euc-jp"

                                        If requestParams.Length > 3 Then
                                            ftpClient.Timeout = Convert.ToInt32(requestParams(3))
                                        End If

                                    ElseIf requestParams(0).ToLowerInvariant = "logoff" Then
                                        ' Only closes the session. The client object stays set
                                        ' until a later login replaces it.
                                        If ftpClient.Connected Then
                                            ftpClient.Close()
                                        End If

                                    ElseIf requestParams(0).ToLowerInvariant = "cd" Then
                                        ftpClient.SetDirectory(requestParams(1))

                                    ElseIf requestParams(0).ToLowerInvariant = "get" Then
                                        ' A "*" in the third field downloads by mask into the work
                                        ' directory. For example, "*.csv" is passed as it stands,
                                        ' while a bare "*" becomes an empty mask. The returned
                                        ' file array is appended to the parameters.
                                        If requestParams(2).IndexOf("*") > -1 Then
                                            Dim fileMask As String = String.Empty
                                            If requestParams(2) <> "*" Then
                                                fileMask = requestParams(2)
                                            End If
                                            newFtpFile = ftpClient.Get(requestParams(1), fileMask, _workDirectory, True, False)
                                            parameters.Add(newFtpFile)
                                        Else
                                            ' The ?MEMORY form first appends every field from the
                                            ' fourth onward. It then splits the second field on
                                            ' ";" into remote masks, each downloaded as a
                                            ' directory plus filter.
                                            If String.Equals(requestParams(2), "?MEMORY", StringComparison.InvariantCultureIgnoreCase) Then
                                                For j As Integer = 3 To requestParams.Length - 1
                                                    parameters.Add(requestParams(j))
                                                Next

                                                Dim fileMasks() As String = requestParams(1).Split(";"c)
                                                Dim targets As New List(Of String)
                                                Dim filters As New List(Of String)
                                                For Each fileMask As String In fileMasks
                                                    Dim ftpTarget As String = fileMask.Substring(fileMask.IndexOf("/"), fileMask.LastIndexOf("/") - fileMask.IndexOf("/") + 1)
                                                    targets.Add(ftpTarget)
                                                    If fileMask.IndexOf("*") > -1 AndAlso fileMask.IndexOf("*") <> fileMask.Length - 1 Then
                                                        filters.Add(fileMask.Substring(fileMask.IndexOf("*")))
                                                    Else
                                                        filters.Add(String.Empty)
                                                    End If
                                                Next
                                                For j As Integer = 0 To targets.Count - 1
                                                    ' Each directory is fetched with its filter. A clone
                                                    ' of the action, with Request set to "directory
                                                    ' filter", reports each download separately.
                                                    newFtpFile = ftpClient.Get(targets(j), filters(j), False)
                                                    parameters.Add(newFtpFile)

                                                    Dim newAction As ActionEntity = action.Clone()
                                                    newAction.Request = targets(j) + " " + filters(j)
                                                    OnActionExecution(server, newAction, Nothing)
                                                Next
                                            Else
                                                Dim filePath As String = String.Empty
                                                ' ?TEMPORARY downloads into a fresh file from
                                                ' GetTempFileName. Any other name is placed under
                                                ' the work directory.
                                                If String.Equals(requestParams(2), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                                                    filePath = System.IO.Path.GetTempFileName()
                                                Else
                                                    filePath = _workDirectory + "\" + requestParams(2)
                                                End If
                                                Dim newFtpLocalFile As VALRIVIA.Framework.Net.Ftp.FtpFile = ftpClient.Get(requestParams(1), filePath)
                                                parameters.Add(newFtpLocalFile)
                                            End If
                                        End If
                                    ElseIf requestParams(0).ToLowerInvariant = "put" Then
                                        ' The local side is chosen as in "get": ?TEMPORARY gives a
                                        ' new temp file from GetTempFileName, and any other name
                                        ' is resolved under the work directory.
                                        Dim filePath As String = String.Empty
                                        If String.Equals(requestParams(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                                            filePath = System.IO.Path.GetTempFileName()
                                        Else
                                            filePath = _workDirectory + "\" + requestParams(1)
                                        End If

                                        ' Uploads the file chosen above to the remote path in
                                        ' the third field.
                                        Dim newFtpLocalFile As VALRIVIA.Framework.Net.Ftp.FtpFile = ftpClient.Put(filePath, requestParams(2))
                                        parameters.Add(newFtpLocalFile)

                                    ElseIf requestParams(0).ToLowerInvariant = "mkdir" Then
                                        ' Sends MKD for each ";"-separated path. Success depends
                                        ' only on whether Invoke throws; the response code is not
                                        ' tested.
                                        Dim ftpTargets() As String = requestParams(1).Split(";"c)
                                        For Each ftpTarget As String In ftpTargets
                                            Dim responseCode = ftpClient.Invoke(VALRIVIA.Framework.Net.Ftp.FtpCommand.Mkd, ftpTarget, False).Response.Code
                                        Next

                                    ElseIf requestParams(0).ToLowerInvariant = "delete" Then
                                        Dim newFtpFiles As New List(Of VALRIVIA.Framework.Net.Ftp.FtpFile)
                                        Dim ftpTargets() As String = requestParams(1).Split(";"c)
                                        ' Sorting and then reversing gives descending order, so a
                                        ' nested path is deleted before the path it starts with.
                                        ' For example, "/a/b" is handled before "/a". Each
                                        ' deletion is reported through its own clone.
                                        Array.Sort(ftpTargets)
                                        Array.Reverse(ftpTargets)
                                        For Each ftpTarget As String In ftpTargets
                                            newFtpFiles.AddRange(ftpClient.Delete(ftpTarget, String.Empty, True, True))

                                            Dim newAction As ActionEntity = action.Clone()
                                            newAction.Request = ftpTarget
                                            OnActionExecution(server, newAction, Nothing)
                                        Next

                                    ElseIf requestParams(0).ToLowerInvariant = "list" Then
                                        ' The listing is appended first, followed by every field
                                        ' from the third onward, in order.
                                        newListing = ftpClient.List(requestParams(1), True)
                                        parameters.Add(newListing)
                                        For j As Integer = 2 To requestParams.Length - 1
                                            parameters.Add(requestParams(j))
                                        Next
                                    End If
                                    ' Reached only when the verb's branch runs without throwing. A
                                    ' verb that none of the branches recognizes also counts as
                                    ' success.
                                    actionSuccessed = True
                                Catch ex As Exception
                                    If Not action.IgnoreException Then
                                        OnActionExecution(server, action, ex)
                                    End If
                                End Try
                                retryTimes -= 1
                            Loop While Not actionSuccessed AndAlso retryTimes >= 0

                            OnActionExecution(server, action, Nothing)

                        Case Service.Telnet
                            Dim requestParams As String() = Midarel.Common.Util.StringUtils.SplitData(action.Request)

                            ' Holds the text read back by the current attempt. It is appended to
                            ' the parameters each time an attempt completes without throwing.
                            Dim newCommandLine As String = String.Empty

                            ' Serves as the loop condition. It sleeps one second only when another
                            ' attempt will follow, so a successful or final attempt returns
                            ' without waiting. The Boolean argument passed to it is not used.
                            Dim matchedWith As Predicate(Of Boolean) =
                            Function()
                                Dim matched As Boolean = Not actionSuccessed AndAlso retryTimes >= 0
                                If matched Then
                                    Thread.Sleep(1000)
                                End If
                                Return matched
                            End Function

                            Do
                                ' Cleared on each attempt, so output from an earlier attempt is
                                ' not carried into the next one.
                                newCommandLine = String.Empty
                                Try
                                    If requestParams(0).ToLowerInvariant = "login" Then
                                        Try
                                            If remoteLoginClient IsNot Nothing AndAlso remoteLoginClient.Connected Then remoteLoginClient.Close()
                                        Catch
                                        End Try
                                        ' Each login builds a new client with a connect timeout of
                                        ' 30000 and a receive timeout of 180000, using the
                                        ' "euc-jp" charset. A later "telnet timeout" step can
                                        ' change the receive timeout.
                                        remoteLoginClient = RemoteLoginFactory.Create(server)
                                        remoteLoginClient.ConnectTimeout = 30000
                                        remoteLoginClient.ReceiveTimeout = 180000
                                        remoteLoginClient.Charset = "euc-jp"

                                        ' With four or more fields, the second, third and fourth
                                        ' fields go straight to Login. Otherwise, the second and
                                        ' third fields are passed together with empty strings and
                                        ' the prompt text "word :".
                                        If requestParams.Length >= 4 Then
                                            remoteLoginClient.Login(server.Address, requestParams(1), requestParams(2), requestParams(3))
                                        Else
                                            remoteLoginClient.Login(server.Address, String.Empty, String.Empty, requestParams(1), "word :", requestParams(2))
                                        End If

                                    ElseIf requestParams(0).ToLowerInvariant = "logoff" Then
                                        If remoteLoginClient.Connected Then
                                            remoteLoginClient.Close()
                                        End If

                                    Else
                                        ' Any other verb sends the whole raw Request, not only its
                                        ' first field, followed by CRLF.
                                        remoteLoginClient.Send(action.Request + vbCrLf)
                                        ' A Response without a leading "-" is text to wait for,
                                        ' and the output up to it is collected. Otherwise the code
                                        ' reads the stream until some non-empty text arrives.
                                        If Not String.IsNullOrEmpty(action.Response) AndAlso Not action.Response.StartsWith("-") Then
                                            newCommandLine += remoteLoginClient.WaitFor(action.Response)
                                        Else
                                            While String.IsNullOrEmpty(newCommandLine)
                                                newCommandLine += remoteLoginClient.Stream.Read()
                                            End While
                                        End If
                                    End If

                                    ' A leading "-" means the text after it must be absent. For
                                    ' example, "-ERROR" fails the attempt and retries if the
                                    ' output contains "ERROR". Login and logoff leave the output
                                    ' empty, so they pass this check.
                                    If Not String.IsNullOrEmpty(action.Response) AndAlso action.Response.StartsWith("-") Then
                                        actionSuccessed = newCommandLine.IndexOf(action.Response.Substring(1)) < 0
                                    Else
                                        actionSuccessed = True
                                    End If

                                    ' Every attempt that finishes without throwing appends its
                                    ' output, so an attempt that is retried after a "-" mismatch
                                    ' leaves one string per try.
                                    parameters.Add(newCommandLine)
                                Catch ex As Exception
                                    If Not action.IgnoreException Then
                                        OnActionExecution(server, action, ex)
                                    End If
                                End Try
                                retryTimes -= 1
                            Loop While matchedWith.Invoke(True)

                            OnActionExecution(server, action, Nothing)

                        Case Service.NoService
                            ' Local steps run once, with no retries. Their exceptions are always
                            ' reported, even when the action ignores exceptions.
                            Dim requestParams As String() = Midarel.Common.Util.StringUtils.SplitData(action.Request)
                            Try
                                ' Hands the current FTP client and the action to the invoker,
                                ' after the server. A second field of "truncate" also adds the
                                ' script, and then every field from the second onward follows.
                                If requestParams(0).ToLowerInvariant = "ftp" Then
                                    actionSuccessed = True
                                    parameters.Add(ftpClient)
                                    parameters.Add(action)

                                    If requestParams.Length > 1 AndAlso requestParams(1).ToLowerInvariant = "truncate" Then
                                        parameters.Add(_command)
                                    End If

                                    For j As Integer = 1 To requestParams.Length - 1
                                        parameters.Add(requestParams(j))
                                    Next

                                    OnActionExecution(server, action, Nothing)

                                ElseIf requestParams(0).ToLowerInvariant = "telnet" Then
                                    ' Changes the receive timeout of the current remote-login
                                    ' session. If the number cannot be parsed, the step stays
                                    ' unsuccessful, so a non-ignored action then throws.
                                    If requestParams(1).ToLowerInvariant = "timeout" Then
                                        Dim timeout As Integer = 0
                                        If Integer.TryParse(requestParams(2), timeout) Then
                                            remoteLoginClient.ReceiveTimeout = timeout
                                            actionSuccessed = True
                                            OnActionExecution(server, action, Nothing)
                                        End If
                                    End If

                                ElseIf requestParams(0).ToLowerInvariant = "sleep" Then
                                    ' The field is in seconds; for example, "sleep 5" waits 5000
                                    ' milliseconds.
                                    Dim timeout As Integer = Int32.Parse(requestParams(1))
                                    Thread.Sleep(timeout * 1000)
                                    actionSuccessed = True

                                ElseIf requestParams(0).ToLowerInvariant = "collection" Then
                                    ' Gives the invoker the action, the full action list and the
                                    ' current index, so the handler can see where it stands in the
                                    ' sequence.
                                    parameters.Add(action)
                                    parameters.Add(actions)
                                    parameters.Add(i)
                                    For j As Integer = 1 To requestParams.Length - 1
                                        parameters.Add(requestParams(j))
                                    Next
                                    actionSuccessed = True

                                ElseIf requestParams(0).ToLowerInvariant = "none" Then
                                    parameters.Add(action)
                                    For j As Integer = 1 To requestParams.Length - 1
                                        parameters.Add(requestParams(j))
                                    Next
                                    actionSuccessed = True
                                Else
                                    ' When the first field matches none of the local step names,
                                    ' the raw Request is passed on unchanged.
                                    parameters.Add(action.Request)
                                    actionSuccessed = True
                                End If
                            Catch ex As Exception
                                OnActionExecution(server, action, ex)
                            End Try

                        Case Else
                            ' An unrecognized service does nothing, and actionSuccessed stays
                            ' False.
                            Exit Select

                    End Select

                    ' The collected parameters go to the invoker under the action's Identifier,
                    ' and a clone whose Request is the Identifier reports the result. If the
                    ' invoker throws, the action is marked failed even when its service step
                    ' succeeded.
                    If Not String.IsNullOrEmpty(action.Identifier) Then
                        Dim newAction As ActionEntity = action.Clone()
                        newAction.Request = action.Identifier

                        Try
                            _invoker.Invoke(action.Identifier, parameters.ToArray())
                            OnActionExecution(server, newAction, Nothing)
                        Catch ex As Exception
                            OnActionExecution(server, newAction, ex)
                            actionSuccessed = False
                        End Try
                    End If
                    ' The value after the action is rounded down. For example, the first of 3
                    ' actions gives 33.33, which becomes 33, and the last action always gives 100.
                    Dim proValue As Double = NumberUtils.RoundDown((i + 1) / actions.Count * 100, 0)
                    OnProgressChange(Convert.ToInt32(proValue))


                    ' An ignored failure lets the loop continue. A non-ignored one aborts the
                    ' remaining actions.
                    If Not actionSuccessed AndAlso Not action.IgnoreException Then
                        Throw New ScriptException(action)
                    End If
                Next

                ' Completed is raised only when Messages has a "Complete" entry; otherwise success
                ' is signalled only by progress.
                If _Messages.ContainsKey("Complete") Then OnProcessStateChange(ProcessState.Completed, _Messages("Complete"))

            Catch ex As Exception
                ' A null action leaves out the Service and Request lines in the trace entry.
                TraceWrite(Nothing, ex)
                OnProcessStateChange(ProcessState.Failed, ex)
                Throw
            Finally
                ' Each close has its own Try, so an error while closing, or a client that was
                ' never created, cannot replace the original exception or skip the other close.
                Try
                    If ftpClient.Connected Then ftpClient.Close()
                Catch
                End Try

                Try
                    If remoteLoginClient.Connected Then remoteLoginClient.Close()
                Catch
                End Try
            End Try
        End Sub
#End Region

#Region " Properties "
        ''' <summary>
        ''' Typically a UI control, so that event handlers run on its thread instead of the thread
        ''' that called Execute.
        ''' </summary>
        Public Property SynchronizingObject() As ISynchronizeInvoke
            Get
                Return _synchronizingObject
            End Get
            Set(ByVal value As ISynchronizeInvoke)
                _synchronizingObject = value
            End Set
        End Property

        Public Property WorkDirectory() As String
            Get
                Return _workDirectory
            End Get
            Set(ByVal value As String)
                _workDirectory = value
            End Set
        End Property


        ''' <summary>
        ''' Keys are the Progress values of actions plus "Complete", and the values are the texts
        ''' shown for them. Execute reads this, so it must be assigned first.
        ''' </summary>
        Public Property Messages() As System.Collections.Generic.Dictionary(Of String, String)
            Get
                Return _Messages
            End Get
            Set(ByVal value As System.Collections.Generic.Dictionary(Of String, String))
                _Messages = value
            End Set
        End Property
#End Region

#Region " Private Methods "
        ''' <summary>
        ''' In VB, "\n" is two literal characters, not an escape. The Replace call turns each pair
        ''' into CRLF after formatting, and the text goes to both the diagnostics trace and the
        ''' "debug" log writer.
        ''' </summary>
        Private Sub TraceWrite(ByVal action As ActionEntity, ByVal ex As Exception)
            Dim trace As StringBuilder = New StringBuilder()
            trace.AppendFormat("[{0}]\n", Now())
            If Not action Is Nothing Then
                trace.AppendFormat("(Service)   {0}\n", action.Service)
                trace.AppendFormat("(Request)   {0}\n", action.Request)
            End If

            trace.AppendFormat("(Source)    {0}\n", ex.Source)
            trace.AppendFormat("(Message)   {0}\n", ex.Message)
            trace.AppendFormat("(StackTrace)\n{0}\n", ex.StackTrace)
            trace = trace.Replace("\n", vbCrLf)

            System.Diagnostics.Trace.WriteLine(trace.ToString())
            _trace.Write(trace.ToString())
        End Sub

        ''' <summary>
        ''' Every overload builds its event arguments and then funnels into the overload that takes
        ''' ProcessStateChangedEventArgs.
        ''' </summary>
        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState)
            OnProcessStateChange(state, String.Empty)
        End Sub

        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String)
            OnProcessStateChange(New ProcessStateChangedEventArgs(state, message))
        End Sub

        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal ex As Exception)
            OnProcessStateChange(New ProcessStateChangedEventArgs(state, ex))
        End Sub

        Protected Overloads Overridable Sub OnProcessStateChange(ByVal state As ProcessState, ByVal message As String, ByVal ex As Exception)
            OnProcessStateChange(New ProcessStateChangedEventArgs(state, message, ex))
        End Sub

        ''' <summary>
        ''' Does nothing when there are no subscribers. With a synchronizing object, BeginInvoke
        ''' queues the handler and returns, so it may run after Execute has moved on or rethrown.
        ''' </summary>
        Protected Overloads Overridable Sub OnProcessStateChange(ByVal e As ProcessStateChangedEventArgs)
            If Not ProcessStateChangedEvent Is Nothing Then
                If _synchronizingObject IsNot Nothing Then
                    _synchronizingObject.BeginInvoke(ProcessStateChangedEvent, New Object() {Me, e})
                Else
                    RaiseEvent ProcessStateChanged(Me, e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Progress events without a message use an empty string.
        ''' </summary>
        Protected Overloads Overridable Sub OnProgressChange(ByVal percentage As Integer)
            OnProgressChange(percentage, String.Empty)
        End Sub

        Protected Overloads Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
            OnProgressChange(New VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventArgs(percentage, message))
        End Sub

        ''' <summary>
        ''' Uses the same non-blocking marshalling as process-state events. The percentage is passed
        ''' through unchanged.
        ''' </summary>
        Protected Overloads Overridable Sub OnProgressChange(ByVal e As VALRIVIA.Framework.UI.Forms.Control.ProgressChangedEventArgs)
            If Not ProgressChangedEvent Is Nothing Then
                If _synchronizingObject IsNot Nothing Then
                    _synchronizingObject.BeginInvoke(ProgressChangedEvent, New Object() {Me, e})
                Else
                    RaiseEvent ProgressChanged(Me, e)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds its event arguments from the event type, device and exception, and dispatches
        ''' them the same way as the other non-blocking events.
        ''' </summary>
        Private Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As VALRIVIA.Framework.Net.INetDevice, ByVal exception As System.Exception)
            If Not StatusChangedEvent Is Nothing Then
                If _synchronizingObject IsNot Nothing Then
                    _synchronizingObject.BeginInvoke(StatusChangedEvent, New Object() {Me, New StatusChangedEventArgs(eventType, server, exception)})
                Else
                    RaiseEvent StatusChanged(Me, New StatusChangedEventArgs(eventType, server, exception))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Unlike the other events, this one uses Invoke, so Execute waits for each handler before
        ''' continuing. Handlers therefore see each action's report before the next step starts.
        ''' </summary>
        Protected Sub OnActionExecution(ByVal device As VALRIVIA.Framework.Net.INetDevice, ByVal action As VALRIVIA.Framework.Net.Scripts.ActionEntity, ByVal exception As Exception)
            If Not ActionExecutionEvent Is Nothing Then
                If _synchronizingObject IsNot Nothing Then
                    _synchronizingObject.Invoke(ActionExecutionEvent, New Object() {Me, New ActionExecutionEventArgs(device, action, exception)})
                Else
                    RaiseEvent ActionExecution(Me, New ActionExecutionEventArgs(device, action, exception))
                End If
            End If
        End Sub
#End Region

#Region "Fields"
        ''' <summary>
        ''' Nothing until Messages is assigned.
        ''' </summary>
        Private _Messages As System.Collections.Generic.Dictionary(Of String, String)
#End Region
    End Class
End Namespace
