' Loads an action script from disk, then runs the script's steps against one server, reporting
' progress and results through events. Load and Save read or write the script as plain XML when
' the configured path ends in ".xml", and otherwise as encrypted XML. Execute picks the action
' list for the server's system type, server type and operation, then runs each action through the
' FTP client, the remote-login client, the process manager or custom pass-through handling. Each
' action's results are gathered into a list, which is handed to the invoker when the action names
' an identifier. The FTP and login connections persist across actions within one Execute call and
' are closed at its end.
Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Sockets
Imports VALRIVIA.Framework.Net.Ftp
Imports VALRIVIA.Framework.Net.Scripts
Imports VALRIVIA.Framework.UI.Forms.Control
Imports VALRIVIA.Framework.Trace
Imports VALRIVIA.Framework.Security.Cryptography
Imports VALRIVIA.Framework.Util
Imports VALRIVIA.Framework.Serialization

Imports Midarel.Controller
Imports Midarel.Entity
Imports Midarel.Common.Util
Imports Midarel.Manager
Imports Midarel.SFC.Connects

Imports System.IO
Imports System.Text
Imports VALRIVIA.Framework.Collections

Namespace SFC.Manager

	Public Class CommandManager

#Region " Constructors "

		''' <summary>
		''' The script path joins the application folder with the "Script" app setting; the invoker
		''' is loaded here, once, before any Execute call can use it.
		''' </summary>
		Public Sub New(ByVal invoker As AbstractInvoker)
			_path = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("Script"))
			_trace = New LogWriter()
			_trace.Name = "debug"
			_invoker = invoker
			_invoker.Load()
		End Sub

		Public Sub New(ByVal invoker As AbstractInvoker, ByVal process As AbstractProcessManager)
			Me.New(invoker)
			_process = process
		End Sub

#End Region

#Region " Private verialbles "

		''' <summary>
		''' When set, events are marshalled through this object; progress, state and status events
		''' post asynchronously, while action events wait for the handler to finish.
		''' </summary>
		Private _synchronizingObject As System.ComponentModel.ISynchronizeInvoke
		Private _path As String
		Private _workDirectory As String
		''' <summary>
		''' Script read by Load; Execute dereferences it, so Load must run first.
		''' </summary>
		Private _command As Command
		Private _invoker As AbstractInvoker
		''' <summary>
		''' Maps progress keys and the "Complete" key to display text; Execute calls ContainsKey on
		''' it, so it must be assigned before Execute.
		''' </summary>
		Private _messages As Dictionary(Of String, String)
		''' <summary>
		''' Only the two-argument constructor sets this; Process actions call it, and Execute
		''' disposes it when it finishes.
		''' </summary>
		Private _process As AbstractProcessManager
		Private _trace As LogWriter

#End Region

#Region " Public properties "

		Public Property SynchronizingObject() As System.ComponentModel.ISynchronizeInvoke
			Set(ByVal value As System.ComponentModel.ISynchronizeInvoke)
				_synchronizingObject = value
			End Set
			Get
				Return _synchronizingObject
			End Get
		End Property

		Public Property WorkDirectory() As String
			Get
				Return _workDirectory
			End Get
			Set(ByVal value As String)
				_workDirectory = value
			End Set
		End Property

		Public Property Messages() As Dictionary(Of String, String)
			Get
				Return _messages
			End Get
			Set(ByVal value As Dictionary(Of String, String))
				_messages = value
			End Set
		End Property

#End Region

#Region " Public events "

		Public Event ProcessStateChanged As ProcessStateChangedEventHandler
		Public Event ProgressChanged As ProgressChangedEventHandler
		Public Event StatusChanged As StatusChangedEventHandler
		Public Event ActionExecution As ActionExecutionEventHandler

#End Region

#Region " Public methods "

		''' <summary>
		''' Any extension other than ".xml" means the file holds encrypted XML, which is decrypted
		''' into memory before deserializing.
		''' </summary>
		Public Sub Load()
			If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
				Dim seri As New XmlFileSerializer(Of Command)
				_command = seri.Deserialize(_path)
				Exit Sub
			End If
			Using input As New FileStream(_path, FileMode.Open, FileAccess.Read, FileShare.Read)
				Using output As MemoryStream = New MemoryStream()
					' The whole file is read into one buffer, sized from the stream length.
					Dim pass As Byte() = New Byte(input.Length - 1) {}
					input.Read(pass, 0, pass.Length)
					Dim rijndael As New RijndaelManager
					Call rijndael.Decrypt(output, pass, "<SCRIPT_FILE_PASSPHRASE>")
					Using stream As MemoryStream = New MemoryStream(output.ToArray)
						Dim seri As New XmlFileSerializer(Of Command)
						_command = seri.Deserialize(stream)
					End Using
				End Using
			End Using
		End Sub

		''' <summary>
		''' Mirrors Load: the same extension test selects plain or encrypted output, so a file saved
		''' here reads back with Load. The target folder is created first if it does not exist.
		''' </summary>
		Public Sub Save()
			Dim dir As String = Path.GetDirectoryName(_path)
			If Not Directory.Exists(dir) Then Call Directory.CreateDirectory(dir)
			If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
				Dim seri As New XmlFileSerializer(Of Command)
				Call seri.Serialize(_path, _command)
				Exit Sub
			End If
			Using output As New FileStream(_path, FileMode.Create)
				Using stream As MemoryStream = New MemoryStream()
					Dim seri As New XmlFileSerializer(Of Command)
					Call seri.Serialize(stream, _command)
					Dim rijndael As New RijndaelManager
					Call rijndael.Encrypt(output, stream.ToArray, "<SCRIPT_FILE_PASSPHRASE>")
				End Using
			End Using
		End Sub

		''' <summary>
		''' Runs every action of the chosen script in order. Each action may retry, adds its results
		''' to a list that starts with the server, optionally passes that list to the invoker, and
		''' throws ScriptException on failure unless the action ignores exceptions. Any exception
		''' raises an Abort state change and is rethrown.
		''' </summary>
		Public Sub Execute(ByVal operation As Integer, ByVal server As ServerEntity)
			Dim pinger As New Ping
			Dim ftp As IFtpClient = Nothing
			Dim login As IRemoteLoginClient = Nothing
			Try
				Dim action As ActionCollection = _
					_command.GetDevice(server.SystemType, server.ServerType).ScriptCollection(operation).ActionCollection

				For i As Integer = 0 To action.Count - 1
					Dim ae As ActionEntity = action(i)
					If Not String.IsNullOrEmpty(ae.Progress) AndAlso _
					   _messages.ContainsKey(ae.Progress) Then
						' VB "/" divides as floating point, so with 4 actions the third (i = 2)
						' reports 50 before it runs.
						OnProgressChange(Convert.ToInt32(i / action.Count * 100), _messages.Item(ae.Progress))
					End If

					'Retryを終了ステータスとして使用するため取り出し
					Dim retry As Integer = ae.Retry
					' The loops below stop once retry drops below zero, so attempts equal Retry +
					' 1: Retry 2 gives 3 tries, and a negative Retry gives 256.
					If retry < 0 Then retry = 255
					Dim isSuccess As Boolean = False
					Dim elem As New List(Of Object)
					elem.Add(server)
					Select Case ae.Service
						Case Service.Ping
							' Response decides what counts as success: "true" (the default) needs
							' an echo reply with Success status, while "false" succeeds only when
							' Send throws.
							If String.IsNullOrEmpty(ae.Response) Then ae.Response = "true"
							Do
								Try
									Dim reply As EchoResult = pinger.Send(server.Address)
									If reply.Status = System.Net.NetworkInformation.IPStatus.Success Then
										If ae.Response.ToLower = "true" Then
											isSuccess = True
										End If
									End If
								Catch ex As Exception
									If Not ae.IgnoreException Then
										OnActionExecution(server, ae, ex)
									End If
									If ae.Response.ToLower = "false" Then
										isSuccess = True
									End If
								End Try
								retry -= 1
							Loop Until isSuccess OrElse retry < 0
							OnActionExecution(server, ae, Nothing)
						Case Service.NetworkObject
							' Request is split into a verb and arguments; the FTP client built by
							' "login" is kept in a local variable, so later verbs in the same
							' Execute call reuse it.
							Dim param As String() = Midarel.Common.Util.StringUtils.SplitData(ae.Request)
							Do
								Try
									If param(0).ToLower = "login" Then
										Try
											If ftp IsNot Nothing AndAlso ftp.Connected Then ftp.Close()
										Catch
										End Try
										' A new client replaces any earlier one, which was closed
										' above with errors ignored; its charset comes from the
										' building-management settings and throws when none is
										' configured.
										ftp = FtpClientFactory.Create(server)
										ftp.Timeout = 60000
										ftp.Server = server.Address
										ftp.Username = param(1)
										ftp.Password = param(2)
										ftp.FileType = FileType.Ascii
										ftp.Charset = GetFileSystemCharset(server.SystemType, server.ServerType)
										ftp.Invoke(FtpCommand.System, "", False)
										ftp.ApplyExtension()
										ftp.Clear(5000)
									ElseIf param(0).ToLower = "logoff" Then
										If (ftp.Connected) Then ftp.Close()
									ElseIf param(0).ToLower = "cd" Then
										ftp.SetDirectory(param(1))
									ElseIf param(0).ToLower = "get" Then
										' A "*" in the file argument fetches many files into the
										' work directory; the bare "*" becomes an empty mask, so
										' no filter is applied.
										If param(2).IndexOf("*") > -1 Then
											Dim mask As String = String.Empty
											If param(2) <> "*" Then mask = param(2)
											Dim pr As FtpFile() = ftp.Get(param(1), mask, _workDirectory, True, False)
											elem.Add(pr)
										Else
											' ?MEMORY fetches without writing to the work
											' directory; the arguments after the third go into the
											' result list ahead of the fetched files.
											If String.Equals(param(2), "?MEMORY", StringComparison.InvariantCultureIgnoreCase) Then
												For i2 As Integer = 3 To param.Length - 1
													elem.Add(param(i2))
												Next
												' ?MEMORY;/(DIR)/(FILE);[;/(DIR)/(FILE)] 形式
												Dim ar As String() = param(1).Split(";"c)
												Dim root As New List(Of String)
												Dim mask As New List(Of String)
												For Each s As String In ar
													Dim r As String = s.Substring(s.IndexOf("/"), s.LastIndexOf("/") - s.IndexOf("/") + 1)
													root.Add(r)

													If s.IndexOf("*") > -1 AndAlso s.IndexOf("*") <> s.Length - 1 Then
														mask.Add(s.Substring(s.IndexOf("*")))
													Else
														mask.Add(String.Empty)
													End If
												Next
												For j As Integer = 0 To root.Count - 1
													' Workstation and Callcenter servers fetch a folder
													' only when a LIST of it answers 250; other system
													' types always fetch.
													If (server.SystemType <> SystemTypes.Workstation AndAlso server.SystemType <> SystemTypes.Callcenter) OrElse _
													   ftp.Invoke(FtpCommand.List, root(j), False).Response.Code = 250 Then
														Dim pr As FtpFile() = ftp.Get(root(j), mask(j), False)
														elem.Add(pr)
														'ファイル取得が行われた場合にアクションログを出力（GetにPath設定は書き込んでいないのでやむなく）
														Dim ae2 As ActionEntity = ae.Clone()
														ae2.Request = root(j) & " " & mask(j)
														OnActionExecution(server, ae2, Nothing)
													End If
												Next
											Else
												Dim file As String = String.Empty
												' ?TEMPORARY uses a new temp file name; any other
												' name is taken relative to the work directory.
												If String.Equals(param(2), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
													file = System.IO.Path.GetTempFileName()
												Else
													file = _workDirectory & "\" & param(2)
												End If
												Dim pr As FtpFile = ftp.Get(param(1), file)
												elem.Add(pr)
											End If
										End If
									ElseIf param(0).ToLower = "put" Then
										Dim file As String = String.Empty
										If String.Equals(param(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
											file = System.IO.Path.GetTempFileName()
										Else
											file = _workDirectory & "\" & param(1)
										End If
										Dim pr As FtpFile = ftp.Put(file, param(2))
										elem.Add(pr)
									ElseIf param(0).ToLower = "mkdir" Then
										Dim dir As String() = param(1).Split(";"c)
										For Each s As String In dir
											' Each semicolon-separated folder is created in turn;
											' the reply code is read but not checked.
											Dim c As Integer = ftp.Invoke(FtpCommand.MakeDirectory, s, False).Response.Code
										Next
									ElseIf param(0).ToLower = "delete" Then
										Dim l As New List(Of FtpFile)
										Dim file As String() = param(1).Split(";"c)
										' Descending order puts a path before any shorter path it
										' extends, such as "/a/b" before "/a". Each deleted path
										' is reported through its own cloned action.
										Array.Sort(file)
										Array.Reverse(file)
										For Each s As String In file
											l.AddRange(ftp.Delete(s, String.Empty, True, True))

											Dim logAe As ActionEntity = ae.Clone()
											logAe.Request = s
											OnActionExecution(server, logAe, Nothing)
										Next
									ElseIf param(0).ToLower = "list" Then
										' Workstation and Callcenter servers change into the
										' folder before listing it; the listing and any extra
										' arguments go into the result list.
										If server.SystemType = SystemTypes.Workstation OrElse server.SystemType = SystemTypes.Callcenter Then
											Call ftp.SetDirectory(param(1))
										End If
										Dim l As Listing = ftp.List(param(1), True)
										elem.Add(l)
										For j As Integer = 2 To param.Length - 1
											elem.Add(param(j))
										Next
									ElseIf param(0).ToLower = "timeout" Then
										Dim t As Integer = 0
										' The argument is in seconds: "30" sets 30000 ms, and a
										' non-numeric value leaves the timeout unchanged.
										If Integer.TryParse(param(1), t) Then ftp.Timeout = t * 1000
									End If
									' Every verb that returns without throwing counts as success,
									' including an unrecognised one.
									isSuccess = True
								Catch ex As System.Exception
									If Not ae.IgnoreException Then
										OnActionExecution(server, ae, ex)
									End If
								End Try
								retry -= 1
							Loop Until isSuccess OrElse retry < 0
							OnActionExecution(server, ae, Nothing)
						Case Service.Login
							' "login" opens a session with fixed connect and receive timeouts;
							' "logoff" closes it; any other request is sent as a whole line and
							' its output is captured into the result list.
							Dim param As String() = Midarel.Common.Util.StringUtils.SplitData(ae.Request)
							Dim buf As String = String.Empty
							Do
								buf = String.Empty
								Try
									If param(0).ToLower = "login" Then
										Try
											If login IsNot Nothing AndAlso login.Connected Then login.Close()
										Catch
										End Try
										login = RemoteLoginFactory.Create(server)
										login.ConnectTimeout = 30000
										login.ReceiveTimeout = 180000
										login.Charset = "euc-jp"
										' With four or more parts the three arguments go straight
										' to Login; otherwise Login also receives the "word :"
										' prompt text and the second argument.
										If param.Length >= 4 Then
											login.Login(server.Address, param(1), param(2), param(3))
										Else
											login.Login(server.Address, String.Empty, String.Empty, param(1), "word :", param(2))
										End If
									ElseIf param(0).ToLower = "logoff" Then
										If login.Connected Then login.Close()
									Else
										login.Send(ae.Request & vbCr)
										If Not String.IsNullOrEmpty(ae.Response) Then
											' With an expected Response, output is read up to it;
											' otherwise reading repeats until some text arrives.
											buf &= login.WaitFor(ae.Response)
										Else
											Do
												buf &= login.Stream.Read()
											Loop While String.IsNullOrEmpty(buf)
										End If
									End If
									isSuccess = True
									elem.Add(buf)
								Catch ex As System.Exception
									If Not ae.IgnoreException Then
										OnActionExecution(server, ae, ex)
									End If
								End Try
								retry -= 1
							Loop Until isSuccess OrElse retry < 0
							OnActionExecution(server, ae, Nothing)
						Case Service.Process
							Try
								' The process manager receives the result list so far, which holds
								' only the server; this path runs once and never retries.
								_process.Execute(server, ae, elem)
								isSuccess = True
							Catch ex As System.Exception
								If Not ae.IgnoreException Then
									OnActionExecution(server, ae, ex)
								End If
							End Try
							OnActionExecution(server, ae, Nothing)
						Case Service.Custom
							Dim param As String() = Midarel.Common.Util.StringUtils.SplitData(ae.Request)
							Try
								' Pass-through: the FTP client, the action and the remaining
								' arguments are queued in the result list for the invoker to use.
								If param(0).ToLower = "ftp" Then
									'workaround 次アクションに登録
									isSuccess = True
									elem.Add(ftp)
									elem.Add(ae)
									For j As Integer = 1 To param.Length - 1
										elem.Add(param(j))
									Next
									OnActionExecution(server, ae, Nothing)
								ElseIf param(0).ToLower = "telnet" Then
									If param(1).ToLower = "timeout" Then
										'レスポンス取得までのタイムアウト時間を指定
										Dim timeout As Integer = 0
										If Integer.TryParse(param(2), timeout) Then
											' The value is used as given; unlike the FTP timeout
											' it is not scaled, and a non-numeric value leaves
											' isSuccess false.
											login.ReceiveTimeout = timeout
											isSuccess = True

											OnActionExecution(server, ae, Nothing)
										End If
									ElseIf param(1).ToLower = "noneresponsereboot" Then
										'指定時間再起動応答なし
										login.Send(param(2) & vbCr)
										Dim sw As New Stopwatch
										sw.Start()
										' After the command is sent, this polls every 500 ms until
										' the session drops or ConnectTimeout ms (30000 after
										' login) have passed; both outcomes count as success.
										Do While login.Connected
											Call Threading.Thread.Sleep(500)
											If Not login.ConnectTimeout > sw.ElapsedMilliseconds Then
												Exit Do
											End If
										Loop
										isSuccess = True
										sw.Stop()

										OnActionExecution(server, ae, Nothing)
									ElseIf param(1).ToLower = "checkresponse" Then
										'応答確認
										Dim cmd As String = param(2).Replace("{\quot}", """")
										Do
											Try
												login.Send(cmd & vbCr)
												Dim response As String = login.WaitFor(ae.Response)
												If response.IndexOf(ae.Response, StringComparison.OrdinalIgnoreCase) < 0 Then
													Throw New ApplicationException("レスポンス内容に期待値に一致する内容が存在しません。：" & ae.Response)
												End If
												isSuccess = True
											Catch ex As Exception
												' Failures are swallowed while tries remain; on the
												' last one, unless exceptions are ignored, the error
												' escapes to the catch below and the action fails.
												If Not ae.IgnoreException AndAlso retry <= 1 Then Throw
											End Try
											retry -= 1
										Loop Until isSuccess OrElse retry < 0

										OnActionExecution(server, ae, Nothing)
									End If
								ElseIf param(0).ToLower = "collection" Then
									' The invoker gets the action, the whole action list and the
									' current index, so it can act on the script's other steps.
									elem.Add(ae)
									elem.Add(action)
									elem.Add(i)
									For j As Integer = 1 To param.Length - 1
										elem.Add(param(j))
									Next
									isSuccess = True
								Else
									' Any other custom verb passes the action and every part,
									' including the verb itself.
									elem.Add(ae)
									For j As Integer = 0 To param.Length - 1
										elem.Add(param(j))
									Next
									isSuccess = True
								End If
							Catch ex As System.Exception
								OnActionExecution(server, ae, ex)
							End Try
					End Select

					'アクションログの書き込み
					If Not String.IsNullOrEmpty(ae.Identifier) Then
						Dim ae2 As ActionEntity = ae.Clone()
						ae2.Request = ae.Identifier
						Try
							' The invoker runs the identified handler with everything gathered so
							' far; the server is always the first element.
							_invoker.Invoke(ae.Identifier, elem.ToArray())
							OnActionExecution(server, ae2, Nothing)
						Catch ex As System.Exception
							OnActionExecution(server, ae2, ex)
							' A handler failure makes the step fail, so the check below stops the
							' script unless the action ignores exceptions.
							isSuccess = False '例外が発生した場合はスクリプトを中止
						End Try
					End If

					If Not isSuccess AndAlso Not ae.IgnoreException Then
						Throw New ScriptException(ae)
					End If

					OnProgressChange(Convert.ToInt32((i + 1) / action.Count * 100))
				Next

				' The Complete state is raised only when a "Complete" message is configured.
				If _messages.ContainsKey("Complete") Then
					OnProcessStateChange(ProcessState.Complete, _messages.Item("Complete"))
				End If
			Catch ex As Exception
				TraceWrite(Nothing, ex)
				OnProcessStateChange(ProcessState.Abort, ex)
				Throw
			Finally
				Try
					' Each cleanup has its own Try, so a client that was never created, or a
					' failed close, does not stop the others.
					If ftp.Connected Then ftp.Close()
				Catch ex As Exception
				End Try
				Try
					If login.Connected Then login.Close()
				Catch ex As Exception
				End Try
				Try
					If _process IsNot Nothing Then _process.Dispose()
				Catch ex As Exception
				End Try
			End Try
		End Sub

#End Region

#Region " Private methods "

		''' <summary>
		''' VB string literals have no escapes, so "\n" is two literal characters until the Replace
		''' below turns each into CRLF. The text goes to both the debug trace and the "debug" log.
		''' </summary>
		Private Sub TraceWrite(ByVal action As ActionEntity, ByVal ex As Exception)
			Dim sb As New StringBuilder

			sb.AppendFormat("[{0}]\n", Now)
			If action IsNot Nothing Then
				sb.AppendFormat("(Service)   {0}\n", action.Service)
				sb.AppendFormat("(Request)   {0}\n", action.Request)
			End If
			sb.AppendFormat("(Source)    {0}\n", ex.Source)
			sb.AppendFormat("(Message)   {0}\n", ex.Message)
			sb.AppendFormat("(StackTrace)\n{0}\n", ex.StackTrace)

			sb = sb.Replace("\n", vbCrLf)
			Trace.WriteLine(sb.ToString())

			_trace.Write(sb.ToString())
		End Sub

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

		''' <summary>
		''' BeginInvoke returns at once, so the handler may run after the worker has moved on.
		''' </summary>
		Protected Overridable Sub OnProcessStateChange(ByVal e As ProcessStateChangedEventArgs)
			If ProcessStateChangedEvent IsNot Nothing Then
				If _synchronizingObject IsNot Nothing Then
					_synchronizingObject.BeginInvoke(ProcessStateChangedEvent, New Object() {Me, e})
				Else
					RaiseEvent ProcessStateChanged(Me, e)
				End If
			End If
		End Sub

		Protected Overridable Sub OnProgressChange(ByVal percentage As Integer)
			OnProgressChange(percentage, String.Empty)
		End Sub

		Protected Overridable Sub OnProgressChange(ByVal percentage As Integer, ByVal message As String)
			OnProgressChange(New ProgressChangedEventArgs(percentage, message))
		End Sub

		Protected Overridable Sub OnProgressChange(ByVal e As ProgressChangedEventArgs)
			If ProgressChangedEvent IsNot Nothing Then
				If _synchronizingObject IsNot Nothing Then
					_synchronizingObject.BeginInvoke(ProgressChangedEvent, New Object() {Me, e})
				Else
					RaiseEvent ProgressChanged(Me, e)
				End If
			End If
		End Sub

		''' <summary>
		''' Raises StatusChanged with a new argument object on each path.
		''' </summary>
		Private Sub OnStatusChanged(ByVal eventType As Integer, ByVal server As INetDevice, ByVal exception As Exception)
			If StatusChangedEvent IsNot Nothing Then
				If _synchronizingObject IsNot Nothing Then
					_synchronizingObject.BeginInvoke(StatusChangedEvent, _
						New Object() {Me, New StatusChangedEventArgs(eventType, server, exception)})
				Else
					RaiseEvent StatusChanged(Me, New StatusChangedEventArgs(eventType, server, exception))
				End If
			End If
		End Sub

		''' <summary>
		''' Invoke blocks until the handler finishes, so it sees each action before the next step
		''' runs.
		''' </summary>
		Protected Sub OnActionExecution(ByVal device As INetDevice, ByVal action As ActionEntity, ByVal exception As Exception)
			If ActionExecutionEvent IsNot Nothing Then
				If _synchronizingObject IsNot Nothing Then
					_synchronizingObject.Invoke(ActionExecutionEvent, _
						New Object() {Me, New ActionExecutionEventArgs(device, action, exception)})
				Else
					RaiseEvent ActionExecution(Me, New ActionExecutionEventArgs(device, action, exception))
				End If
			End If
		End Sub

		''' --------------------------------------------------------------------
		''' <summary>
		'''     ビルド、動作環境のファイルシステムが使用しているエンコーディングを取得します。
		''' </summary>
		''' <param name="systemType">システム区分を指定します。</param>
		''' <param name="serverType">サーバー区分を指定します。</param>
		''' <returns>エンコード名を返します。</returns>
		''' -----------------------------------------------------------------------
		Private Shared Function GetFileSystemCharset(ByVal systemType As SystemTypes, _
		 ByVal serverType As ServerTypes) As String
			' Throws when no settings entry exists for the pair or its charset is blank, which
			' makes an FTP login fail.
			Dim manager As New BmsManager
			Dim bms As BmsEntity = manager.GetBmsEntity(systemType, serverType)
			If bms Is Nothing Then
				Throw New InvalidOperationException( _
				 String.Format("{0} {1} のビルマネジメントシステム設定が見つかりませんでした。", systemType, serverType))
			End If
			If Not VALRIVIA.Framework.Util.StringUtils.HasText(bms.SystemCharset) Then
				Throw New InvalidOperationException( _
				 String.Format("{0} {1} のプログラム動作時のコードページ名が未設定です。", systemType, serverType))
			End If
			Return bms.SystemCharset
		End Function

#End Region

	End Class

End Namespace
