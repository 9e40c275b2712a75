' Adapts a Dart.Ssh SFTP session to the IFtpClient interface, so callers can use FTP-style
' commands, listings, downloads and uploads over SSH. Operations that need the server connect
' lazily when the session is Closed. Connect starts the socket connect on a worker thread, polls
' two shared fields until it succeeds, fails or times out, and then authenticates. Listings are
' filtered on this side by a wildcard turned into a regex and handed to Listing as raw long-entry
' text; the batch Get, Put and Delete methods build on List and on the single-file overloads.
' Downloads pass through a temporary file before reaching the caller's stream, while uploads are
' written straight to a remote stream. Invoke maps a few FtpCommand values onto SFTP calls and
' reports success as 250 and failure as 550.
Imports Dart.Ssh
Imports Dart.Ssh.Sftp
Imports VALRIVIA.Framework.Net.Ftp
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace SFC.Connects
Public Class DartSftpClient
    Implements IFtpClient

#Region "定数"

    ''' <summary>
    ''' 既定のポート番号
    ''' </summary>
    Private Const PortNo As Integer = 22

#End Region

#Region "フィールド"

    ''' <summary>
    ''' SSH Sftp
    ''' </summary>
    Private ReadOnly _baseClient As New Sftp

    ''' <summary>
    ''' SSH に接続が完了したかどうか
    ''' </summary>
    Private _baseConnected As Boolean = False

    ''' <summary>
    ''' 接続時に発生したエラー
    ''' </summary>
    Private _baseConnectError As Exception = Nothing

#End Region

#Region "プロパティー"

    ''' <summary>
    ''' リモートサーバーのアドレス
    ''' </summary>
    Public Property Server As String Implements IFtpClient.Server

    ''' <summary>
    ''' リモートサーバーへの接続のタイムアウト時間
    ''' </summary>
    Public Property Timeout As Integer Implements IFtpClient.Timeout

    ''' <summary>
    ''' リモートサーバーへのアクセスに使用するユーザー名
    ''' </summary>
    Public Property Username As String Implements IFtpClient.Username

    ''' <summary>
    ''' リモートサーバーへのアクセスに使用するパスワード
    ''' </summary>
    Public Property Password As String Implements IFtpClient.Password

    ''' <summary>
    ''' ストリームにデータを送受信する際のデータ形式
    ''' </summary>
    Public Property FileType As VALRIVIA.Framework.Net.Ftp.FileType Implements IFtpClient.FileType

    ''' <summary>
    ''' ストリームにデータを送受信する際の文字コード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Charset As String Implements IFtpClient.Charset
        Get
            ' Reads back the name of the session's encoding, such as "utf-8" for UTF-8; Invoke
            ' passes the same encoding to FtpRequest.Create.
            Return _baseClient.Encoding.WebName
        End Get
        Set(ByVal value As String)
            ' Encoding.GetEncoding throws ArgumentException for a name it does not know, so the
            ' previous encoding stays in place.
            _baseClient.Encoding = System.Text.Encoding.GetEncoding(value)
        End Set
    End Property

#End Region

#Region "実装"

    ''' <summary>
    ''' ストリームへのリモートアクセスが確立されているかどうかを示す値を取得します。
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Connected As Boolean Implements IFtpClient.Connected
        Get
            ' Any state other than Closed counts as connected, so callers that test this property
            ' do not reconnect a session that is still opening.
            Return _baseClient.State <> ConnectionState.Closed
        End Get
    End Property

    ''' <summary>
    ''' FTPコマンドを実行します。
    ''' </summary>
    ''' <param name="command"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Invoke(ByVal command As FtpCommand) As Invoke Implements IFtpClient.Invoke
        ' Passes an empty modifier; the chain ends in the three-argument overload with
        ' throwExeption True.
        Return Me.Invoke(command, "")
    End Function

    ''' <summary>
    ''' FTPコマンドを実行します。
    ''' </summary>
    ''' <param name="command"></param>
    ''' <param name="modifier"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Invoke(ByVal command As FtpCommand, ByVal modifier As String) As Invoke Implements IFtpClient.Invoke
        ' Failures are thrown to the caller rather than turned into a 550 response.
        Return Me.Invoke(command, modifier, True)
    End Function

    ''' <summary>
    ''' FTPコマンドを実行します。
    ''' </summary>
    ''' <param name="command">実行するコマンド</param>
    ''' <param name="modifier">コマンドに渡されるパラメーター</param>
    ''' <param name="throwExeption">例外をスローするどうかを示す値。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Invoke(ByVal command As FtpCommand, ByVal modifier As String, ByVal throwExeption As Boolean) As Invoke Implements IFtpClient.Invoke
        'リクエストを作成する。
        Dim request As FtpRequest = FtpRequest.Create(command, modifier, _baseClient.Encoding)

        'リクエストを実行する。
        Dim response As VALRIVIA.Framework.Net.Response
        ' With throwExeption False, any failure in here, including a failed connect, is answered
        ' with a 550 response instead of being thrown.
        Try

            ' Only requests that need authentication trigger a connect; other requests run against
            ' whatever state the session is in.
            If Not Connected Then
                If request.RequireAuthentication Then Connect()
            End If

            '実行。
            Select Case command
                ' ChangeDirectory, DeleteFile, MakeDirectory and RemoveDirectory all take modifier
                ' as the remote path.
                Case FtpCommand.ChangeDirectory
                    _baseClient.ChangeWorkingDirectory(modifier)
                Case FtpCommand.DeleteFile
                    _baseClient.Remove(modifier)
                Case FtpCommand.List
                    ' List is refused here because a listing needs the parsing done by the List
                    ' method; with throwExeption False this still ends as a 550 response.
                    Throw New NotImplementedException("List メソッドを使用してください。")
                Case FtpCommand.MakeDirectory
                    ' The folder is created only when listing modifier yields nothing, so an
                    ' existing folder is left as it is and still answers 250.
                    Dim nlstCnt As Integer
                    Try
                        '存在する場合はカウントが1以上になるはず。
                        nlstCnt = _baseClient.List(modifier).Count
                    Catch ex As Exception
                        ' A listing that throws, as for a path that does not exist, is treated the
                        ' same as an empty result.
                        nlstCnt = 0
                    End Try
                    'フォルダーが存在しない場合は作成処理を実施。
                    If nlstCnt = 0 Then
                        'カレントフォルダのパーミッションを取得。
                        Dim attr = _baseClient.GetAttributes(_baseClient.WorkingDirectory, False)
                        ' Only the permission bits of the working directory are kept, so a mode
                        ' such as &O40755 becomes &O755 for the new folder.
                        Dim permissions As Integer = Convert.ToInt32(attr.Permissions) And &O777
                        'フォルダーを作成。
                        _baseClient.CreateDirectory(modifier, permissions)
                    End If
                Case FtpCommand.RemoveDirectory
                    _baseClient.RemoveDirectory(modifier)
                Case Else
                    ' Any other command is rejected, with the request text as the message.
                    Throw New NotImplementedException(request.ToString())
            End Select

            ' SFTP gives no reply codes, so a command done answers 250 and one that failed 550, as
            ' an FTP server does; callers test the code (CWD to a folder that exists gives 250).
            response = New VALRIVIA.Framework.Net.Response("250 " & request.ToString())
        Catch ex As Exception
            ' Throw without an operand keeps the original stack trace.
            If throwExeption Then
                Throw
            End If
            ' The exception message becomes the reply text after the 550 code.
            response = New VALRIVIA.Framework.Net.Response("550 " & ex.Message)
        End Try

        ' The request text is paired with the response built here, so callers see both.
        Return New VALRIVIA.Framework.Net.Ftp.Invoke(request.ToString(), response)
    End Function

#End Region

#Region "メソッド"

    ''' <summary>
    ''' Has the same shape as ConnectForSFTP, so that method can be started with BeginInvoke on a
    ''' thread-pool thread.
    ''' </summary>
    Private Delegate Sub ConnectForSFTPDelegate()

    ''' <summary>
    ''' 接続します。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Connect()

        '使用する実体の初期化。
        _baseClient.Connection.Proxy = Nothing
        ' Host and port are set on every call, and the port is always PortNo (22).
        _baseClient.Connection.RemoteEndPoint.HostNameOrAddress = Me.Server
        _baseClient.Connection.RemoteEndPoint.Port = PortNo

        ' The blocking connect runs only when the session is Closed, but the authentication below
        ' runs in both cases.
        If _baseClient.State = ConnectionState.Closed Then

            ' Both fields are shared with ConnectForSFTP and are reset first, so a result from an
            ' earlier attempt cannot end this wait.
            _baseConnected = False
            _baseConnectError = Nothing

            ' The connect runs on a worker thread, so this thread can enforce its own deadline by
            ' polling.
            Call New ConnectForSFTPDelegate(AddressOf ConnectForSFTP).BeginInvoke(Nothing, Nothing)

            Dim connectResult As New Stopwatch
            connectResult.Start()
            ' Waits up to Timeout × 1.2 milliseconds and checks once a second; with Timeout 10000
            ' the limit is 12000 ms, and because the sleep follows the check the real wait can run
            ' about one second longer.
            Do While Me.Timeout * 1.2 > connectResult.ElapsedMilliseconds
                If _baseConnected Then Exit Do
                ' An exception caught on the worker thread is rethrown here, on the caller's
                ' thread.
                If _baseConnectError IsNot Nothing Then Throw _baseConnectError
                Threading.Thread.Sleep(1000)
            Loop

            ' If neither field was set in time, the pending connect is aborted before the timeout
            ' is reported.
            If Not _baseConnected Then
                _baseClient.Abort()
                Throw New TimeoutException("一定時間内に SFTP で接続出来ませんでした。")
            End If

        End If

        '認証する。
        ' A failed authentication closes the session, so the next call connects again.
        Try
            ' The credentials are the Username and Password properties as they stand at the time
            ' of this call.
            _baseClient.Authenticate(Me.Username, Me.Password)
        Catch
            _baseClient.Close()
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Runs on the worker thread and reports back only through _baseConnected and
    ''' _baseConnectError, which Connect polls.
    ''' </summary>
    Private Sub ConnectForSFTP()

        Try

            ' The library call gets the same Timeout value that Connect scales by 1.2 for its own
            ' deadline.
            _baseClient.Connect(Me.Timeout)
            _baseConnected = True

        Catch ex As Exception
            _baseConnectError = ex
        End Try

    End Sub

    ''' <summary>
    ''' プロキシがある場合に、プロキシへの接続設定を行います。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ApplyExtension() Implements IFtpClient.ApplyExtension

    End Sub

    ''' <summary>
    ''' ストリームを閉じます。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Clear() Implements IFtpClient.Clear

    End Sub

    Public Sub Clear(ByVal milliseconds As Integer) Implements IFtpClient.Clear

    End Sub

    ''' <summary>
    ''' 現在の処理を中止します。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Close() Implements IFtpClient.Close
        ' The session is closed only when it is open, so calling this twice, or before any
        ' connect, does nothing.
        If Connected Then
            _baseClient.Close()
        End If
    End Sub

    ''' <summary>
    ''' 操作の対象とするリモートディレクトリを設定します。
    ''' </summary>
    ''' <param name="remoteDirectory">対象とするリモートディレクトリへの相対パス</param>
    ''' <remarks></remarks>
    Public Sub SetDirectory(ByVal remoteDirectory As String) Implements IFtpClient.SetDirectory

        ' Connects first when the session is Closed, whatever command comes next.
        If Not Connected Then Connect()

        _baseClient.ChangeWorkingDirectory(remoteDirectory)

    End Sub

    ''' <summary>
    ''' リモート ディレクトリの内容の一覧を取得します。
    ''' </summary>
    ''' <param name="searchPattern">検索パターン。</param>
    ''' <param name="full">各エントリの完全なパスを返すかどうか。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function List(ByVal searchPattern As String, ByVal full As Boolean) As Listing Implements IFtpClient.List
        ' The part after the last slash is the name pattern and the part before it the path; for
        ' "/data/*.txt" that is "*.txt" in "/data". Without a slash, the working directory is listed.
        Dim pos As Integer = searchPattern.LastIndexOf("/")
        ' A leading slash alone, as in "/a.txt", gives pos 0 and so also an empty path.
        Return List(searchPattern.Substring(pos + 1), searchPattern.Substring(0, Math.Max(pos, 0)), full)
    End Function

    ''' <summary>
    ''' リモート ディレクトリの内容の一覧を取得します。
    ''' </summary>
    ''' <param name="searchPattern">検索パターン。</param>
    ''' <param name="path">検索するコンテキストとなるパス</param>
    ''' <param name="full">各エントリの完全なパスを返すかどうか。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function List(ByVal searchPattern As String, ByVal path As String, ByVal full As Boolean) As Listing Implements IFtpClient.List

        ' Connecting here lets callers list without a prior Invoke or SetDirectory.
        If Connected = False Then
            Connect()
        End If

        '検索パターンごにょごにょ
        If searchPattern.Equals("*", StringComparison.OrdinalIgnoreCase) OrElse searchPattern.Equals("**", StringComparison.OrdinalIgnoreCase) OrElse searchPattern.Equals("*.*", StringComparison.OrdinalIgnoreCase) Then
            ' "*", "**" and "*.*" become an empty regex, which matches every name.
            searchPattern = String.Empty
        ElseIf searchPattern.Length > 0 Then
            ' "*" and "?" are wildcards and the rest is literal text that must match the whole
            ' name, so "*.txt" matches "a.txt" but not "a.txt.bak".
            searchPattern = "^" & Regex.Escape(searchPattern).Replace("\*", ".*").Replace("\?", ".") & "$"
        End If

        ' The pattern is matched without regard to case.
        Dim rex As New Regex(searchPattern, RegexOptions.IgnoreCase Or RegexOptions.Compiled)
        Dim builder As New StringBuilder
        ' The library lists the whole path; the pattern is tested here against FileName only, not
        ' against the full path.
        For Each entry As Dart.Ssh.ListEntry In _baseClient.List(path)
            If rex.IsMatch(entry.FileName) Then
                ' The LongEntry lines, one per match, form the raw listing text that Listing
                ' parses.
                builder.AppendLine(entry.LongEntry)
            End If
        Next

        ' Listing is built through a non-public constructor taking the text, the listing path and
        ' full; Activator.CreateInstance throws MissingMethodException if no constructor matches
        ' these three arguments.
        Return DirectCast(System.Activator.CreateInstance(GetType(Listing), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {builder.ToString, path, full}, Nothing), Listing)

    End Function

    ''' <summary>
    ''' リモート ファイルをローカル ファイルにダウンロードします。
    ''' </summary>
    ''' <param name="remoteFileName">ダウンロードするリモート ファイルのファイル名と必要に応じてパス。</param>
    ''' <param name="localFileName">作成するローカル ファイルの完全なパスとファイル名。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function [Get](ByVal remoteFileName As String, ByVal localFileName As String) As FtpFile Implements IFtpClient.Get
        ' Trim is called before the check, so a Nothing name fails with NullReferenceException
        ' rather than ArgumentException.
        If String.IsNullOrEmpty(remoteFileName.Trim) Then Throw New ArgumentException("要求された引数に無効な文字が含まれているか、引数が空か、または空白スペースのみが含まれています。", "remoteFileName")
        ' An empty local name saves the file under the remote file's name, relative to the current
        ' directory; for "/data/a.txt" that is "a.txt".
        If String.IsNullOrEmpty(localFileName.Trim) Then
            localFileName = Path.GetFileName(remoteFileName)
        End If
        Dim result As FtpFile = Nothing
        ' FileMode.Create overwrites any existing local file.
        Using fileStream As New FileStream(localFileName, FileMode.Create, FileAccess.Write)
            ' The stream overload does the transfer; only the Count of its result is reused below.
            result = [Get](remoteFileName, fileStream)
            ' The returned FtpFile records both names, the bytes now in the local file
            ' (fileStream.Length), the Count from the stream result and TransferComplete.
            result = DirectCast(System.Activator.CreateInstance(GetType(FtpFile), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {localFileName, remoteFileName, fileStream.Length, result.Count, FtpFileStatus.TransferComplete}, Nothing), FtpFile)
        End Using

        Return result
    End Function

    ''' <summary>
    ''' 指定された条件に一致するリモート ファイルをダウンロードします。
    ''' </summary>
    ''' <param name="remoteRoot">ダウンロードするファイルが存在するリモート ディレクトリへの相対パス。</param>
    ''' <param name="searchPattern">ダウンロードするファイルを選択するための検索文字列。</param>
    ''' <param name="subDirectories">操作対象を残りのサブディレクトリにも行うかどうか。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean) As FtpFile() Implements IFtpClient.Get
        '入力パラメーターをごにょごにょする。
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        ' Backslashes become slashes and a trailing slash is added, so "data\in" turns into
        ' "data/in/"; an empty root stays empty and lists the working directory.
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot &= "/"
        End If

        '戻り値にセットする FtpFile オブジェクトのリスト。
        Dim results As New List(Of FtpFile)

        'リモートフォルダ内の検索パターンに一致するファイルのエントリーを取得。
        Dim filesResult As ArrayList = Me.List(searchPattern, remoteRoot, True)

        For Each listEntry As VALRIVIA.Framework.Net.Ftp.ListEntry In filesResult
            ' Only entries typed as File are downloaded; directories and other entries are passed
            ' over.
            If listEntry.Type = VALRIVIA.Framework.Net.Ftp.EntryType.File Then
                '転送されるファイル用の MemoryStream を作成。
                Dim memory As New MemoryStream
                'ファイルをダウンロード。
                Dim remoteFileName As String = listEntry.Path & listEntry.Name.Replace(listEntry.Path, String.Empty)
                ' Each file goes into its own MemoryStream, which the returned FtpFile is built
                ' from, instead of onto disk.
                results.Add([Get](remoteFileName, memory))
            End If
        Next

        ' Files come back in listing order.
        Return results.ToArray
    End Function

    ''' <summary>
    ''' 指定された条件に一致するリモート ファイルをダウンロードします。
    ''' </summary>
    ''' <param name="remoteRoot">ダウンロードするファイルが存在するリモート ディレクトリへの相対パス。</param>
    ''' <param name="searchPattern">ダウンロードするファイルを選択するための検索文字列。</param>
    ''' <param name="localRoot">ダウンロードファイルが保存されるローカル ディレクトリへの相対または絶対パス</param>
    ''' <param name="subDirectories">操作対象を残りのサブディレクトリにも行うかどうか。</param>
    ''' <param name="synchronize">ローカル ディレクトリとリモート ディレクトリを自動的に同期するかどうか。ローカル ディレクトリとリモート ディレクトリは同期された後には、どちらも最初に存在したファイルの両方を含むように変更されたかどうかにかかわらず、同じファイルで構成されます。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function [Get](ByVal remoteRoot As String, ByVal searchPattern As String, ByVal localRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As FtpFile() Implements IFtpClient.Get
        '入力パラメーターをごにょごにょする。
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot &= "/"
        End If
        ' The local root gets backslashes and a trailing backslash, in the same way the remote
        ' root is handled.
        localRoot = localRoot.Replace("/"c, "\"c)
        If localRoot.Length > 0 AndAlso localRoot.EndsWith("\") = False Then
            localRoot &= "\"
        End If

        '戻り値にセットする FtpFile オブジェクトのリスト。
        Dim results As New List(Of FtpFile)

        'リモートフォルダ内の検索パターンに一致するファイルのエントリーを取得。
        Dim filesResult As ArrayList = Me.List(searchPattern, remoteRoot, True)

        For Each listEntry As VALRIVIA.Framework.Net.Ftp.ListEntry In filesResult
            If listEntry.Type = VALRIVIA.Framework.Net.Ftp.EntryType.File Then
                'ダウンロードファイルの保存先を特定する。
                Dim localDirectory As String = Path.GetFullPath(localRoot)
                If subDirectories Then
                    If listEntry.Path.Length > 0 AndAlso listEntry.Path.StartsWith("/") Then
                        ' The entry's remote path is mirrored under the local root: localRoot
                        ' "C:\out\" with Path "/data/sub" gives "C:\out\data\sub\".
                        localDirectory &= listEntry.Path.Substring(1).Replace("/"c, "\"c)
                    Else
                        localDirectory &= listEntry.Path.Replace("/"c, "\"c)
                    End If
                    If listEntry.Path.Length > 0 AndAlso listEntry.Path.EndsWith("/") = False Then
                        localDirectory &= "\"
                    End If
                    ' Missing local folders are created before the download opens its file there.
                    If Directory.Exists(localDirectory) = False Then
                        Directory.CreateDirectory(localDirectory)
                    End If
                End If
                ' Without subDirectories, the file goes straight into localRoot under its bare
                ' name.
                Dim localFileName As String = localDirectory & listEntry.Name.Replace(listEntry.Path, String.Empty)
                If synchronize Then
                    If IO.File.Exists(localFileName) Then
                        ' Only the size is compared: an existing local file with the listed size
                        ' is skipped and left out of the results, whatever its content.
                        If New FileInfo(localFileName).Length = listEntry.Size Then
                            '既に同じサイズのファイルが存在する場合は何もしない。
                            Continue For
                        End If
                    End If
                End If
                ' The remote name is built the same way as in the three-argument Get.
                Dim remoteFileName As String = listEntry.Path & listEntry.Name.Replace(listEntry.Path, String.Empty)
                'ファイルをダウンロード。
                results.Add([Get](remoteFileName, localFileName))
            End If
        Next

        Return results.ToArray
    End Function

    ''' <summary>
    ''' リモート ファイルをローカル ストリームにダウンロードします。
    ''' </summary>
    ''' <param name="remoteFileName"></param>
    ''' <param name="localStream"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function [Get](ByVal remoteFileName As String, ByVal localStream As Stream) As FtpFile Implements IFtpClient.Get
        ' Connects when Closed, because this overload is also called directly and not only through
        ' the batch Get methods.
        If Connected = False Then
            Connect()
        End If

        ' GetTempFileName creates an empty file, which the library then overwrites with the
        ' download.
        Dim localTempFileName As String = Path.GetTempFileName
        ' CopyMode.Overwrite is needed because the temporary file already exists.
        _baseClient.Get(remoteFileName, localTempFileName, CopyMode.Overwrite)

        '1KBごとにローカルストリームに転送する。
        Dim buf(1023) As Byte
        ' The temporary file is copied into localStream in 1 KB blocks, starting at localStream's
        ' current position; localStream is not rewound before or after.
        Using tmpStream As New FileStream(localTempFileName, FileMode.Open, FileAccess.Read)
            ' The loop ends when the read position reaches the file length, so a zero-length
            ' download writes nothing.
            Do While tmpStream.Position < tmpStream.Length
                Dim l As Integer = tmpStream.Read(buf, 0, buf.Length)
                localStream.Write(buf, 0, l)
            Loop
        End Using

        ' The temporary file is removed once its content is in localStream.
        IO.File.Delete(localTempFileName)

        ' The result is built from localStream and the remote name.
        Dim result As New FtpFile(localStream, remoteFileName)
        Return result
    End Function

    ''' <summary>
    ''' 同じローカル ファイルのコレクションをリモート ディレクトリにアップロードします。
    ''' </summary>
    ''' <param name="localFiles">アップロードする FtpFile オブジェクトの配列。</param>
    ''' <param name="remoteRoot">オプションのリモート ディレクトリ。</param>
    ''' <param name="subDirectories">操作対象を残りのサブディレクトリにも行うかどうか。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Put(ByVal localFiles() As FtpFile, ByVal remoteRoot As String, ByVal subDirectories As Boolean) As FtpFile() Implements IFtpClient.Put
        '入力パラメーターをごにょごにょする。
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        ' The remote root is normalised the same way as in Get.
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot &= "/"
        End If

        '戻り値にセットする FtpFile オブジェクトのリスト。
        Dim results As New List(Of FtpFile)

        For Each file As FtpFile In localFiles
            ' A relative remote name is taken below remoteRoot; an absolute one stays as it is.
            Dim remoteFileName As String = file.RemoteFileName
            ' With remoteRoot "up/", "a.txt" becomes "up/a.txt", while "/x/a.txt" is kept as it
            ' is.
            If Not remoteFileName.StartsWith("/") Then remoteFileName = remoteRoot & remoteFileName
            ' A file with no local name but with a stream is sent from the stream; any other file
            ' is sent by its LocalFileName.
            If String.IsNullOrEmpty(file.LocalFileName) AndAlso file.LocalStream IsNot Nothing Then
                ' A stream that cannot both seek and read is passed over and gives no entry in the
                ' result.
                If file.LocalStream.CanSeek AndAlso file.LocalStream.CanRead Then
                    ' The stream is rewound so all of it is sent, even after earlier reads.
                    file.LocalStream.Seek(0, SeekOrigin.Begin)
                    results.Add(Put(file.LocalStream, remoteFileName))
                End If
            Else
                results.Add(Put(file.LocalFileName, remoteFileName))
            End If
        Next

        Return results.ToArray
    End Function

    ''' <summary>
    ''' ローカル ファイルをリモート サーバーにアップロードします。
    ''' </summary>
    ''' <param name="localFileName"></param>
    ''' <param name="remoteFileName">いまのところ絶対パスのみ入力可能。</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Put(ByVal localFileName As String, ByVal remoteFileName As String) As FtpFile Implements IFtpClient.Put
        If String.IsNullOrEmpty(localFileName.Trim) Then Throw New ArgumentException("要求された引数に無効な文字が含まれているか、引数が空か、または空白スペースのみが含まれています。", "localFileName")
        If String.IsNullOrEmpty(remoteFileName.Trim) Then
            remoteFileName = Path.GetFileName(localFileName)
        End If
        Dim result As FtpFile = Nothing

        ' FileShare.Read lets other processes read the file during the upload but not write to it.
        Using fileStream As New FileStream(localFileName, FileMode.Open, FileAccess.Read, FileShare.Read)
            result = Put(fileStream, remoteFileName)
            ' As in Get, the result is rebuilt with both names, the local file length, the Count
            ' from the stream result and TransferComplete.
            result = DirectCast(System.Activator.CreateInstance(GetType(FtpFile), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {localFileName, remoteFileName, fileStream.Length, result.Count, FtpFileStatus.TransferComplete}, Nothing), FtpFile)
        End Using

        Return result
    End Function

    ''' <summary>
    ''' Uploads the files of localRoot that match searchPattern, using the file system's wildcard
    ''' rules rather than the regex of List.
    ''' </summary>
    Public Function Put(ByVal localRoot As String, ByVal searchPattern As String, ByVal remoteRoot As String, ByVal subDirectories As Boolean, ByVal synchronize As Boolean) As FtpFile() Implements IFtpClient.Put

        '入力パラメーターをごにょごにょする。
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot &= "/"
        End If
        localRoot = localRoot.Replace("/"c, "\"c)
        If localRoot.Length > 0 AndAlso localRoot.EndsWith("\") = False Then
            localRoot &= "\"
        End If

        '戻り値にセットする FtpFile オブジェクトのリスト。
        Dim results As New List(Of FtpFile)

        'searchPatternでローカルフォルダ内のファイルを抽出し、リモートに転送する。
        Dim localDirInfo As New DirectoryInfo(localRoot)
        ' GetFiles searches the top directory only, and throws DirectoryNotFoundException when
        ' localRoot does not exist.
        For Each localFileInfo As FileInfo In localDirInfo.GetFiles(searchPattern)
            Dim localFileName As String = localFileInfo.FullName
            Dim remoteFileName As String = localFileInfo.Name
            If subDirectories Then
                ' With subDirectories, the local folder's own name is added as a prefix: localRoot
                ' "C:\in\logs\", remoteRoot "/up/" and file "a.txt" give "/up/logs/a.txt".
                remoteFileName = localDirInfo.Name & "/" & remoteFileName
            End If
            remoteFileName = remoteRoot & remoteFileName
            results.Add(Put(localFileName, remoteFileName))
        Next

        Return results.ToArray
    End Function

    ''' <summary>
    ''' ローカル ストリームをリモート ファイルにアップロードします。
    ''' </summary>
    ''' <param name="localStream"></param>
    ''' <param name="remoteFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Put(ByVal localStream As Stream, ByVal remoteFileName As String) As FtpFile Implements IFtpClient.Put
        If Connected = False Then
            Connect()
        End If

        ' The library returns a stream onto the remote file; End Using closes it after the last
        ' block is written.
        Using remoteStream As Stream = _baseClient.Put(remoteFileName, 0L)
            '8KBごとにリモートストリームに転送する。
            Dim buf(8191) As Byte

            ' A seekable stream is sent from its start; a stream that cannot seek is sent from
            ' wherever it is now.
            If localStream.CanSeek() Then
                localStream.Seek(0, SeekOrigin.Begin)
            End If
            Do
                Dim l As Integer = localStream.Read(buf, 0, buf.Length)
                ' Read returns 0 only at the end of the stream, which ends the copy; shorter reads
                ' are written with their real length.
                If l = 0 Then Exit Do
                remoteStream.Write(buf, 0, l)
            Loop
        End Using

        ' As in Get, the result is built from the stream and the remote name.
        Dim result As New FtpFile(localStream, remoteFileName)
        Return result
    End Function

    ''' <summary>
    ''' 指定された検索パターンに一致するファイルをリモートで削除します。
    ''' </summary>
    ''' <param name="searchPattern"></param>
    ''' <param name="subDirectories"></param>
    ''' <param name="removeEmptyDirectories"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As FtpFile() Implements IFtpClient.Delete
        ' An empty root makes List read the working directory.
        Return Me.Delete(String.Empty, searchPattern, subDirectories, removeEmptyDirectories)
    End Function

    ''' <summary>
    ''' 指定された検索パターンに一致するファイルをリモートで削除します。
    ''' </summary>
    ''' <param name="remoteRoot"></param>
    ''' <param name="remoteFileName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal remoteRoot As String, ByVal remoteFileName As String) As FtpFile Implements IFtpClient.Delete
        If Connected = False Then
            Connect()
        End If

        ' The root is normalised as in Get, so ("logs", "a.txt") removes "logs/a.txt".
        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot &= "/"
        End If

        Dim remoteFileFullName As String = remoteRoot & remoteFileName
        _baseClient.Remove(remoteFileFullName)

        ' The result carries the name as passed, without the root, together with DeleteComplete; a
        ' failed Remove throws before this point.
        Return DirectCast(System.Activator.CreateInstance(GetType(FtpFile), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {remoteFileName, FtpFileStatus.DeleteComplete}, Nothing), FtpFile)
    End Function

    ''' <summary>
    ''' 指定された検索パターンに一致するファイルをリモートで削除します。
    ''' </summary>
    ''' <param name="remoteRoot">操作対象が存在するリモート ディレクトリまでの相対パス。</param>
    ''' <param name="searchPattern">削除するファイルを選択するための検索文字列。</param>
    ''' <param name="subDirectories">操作対象を残りのサブディレクトリにも行うかどうか。</param>
    ''' <param name="removeEmptyDirectories">空のディレクトリを削除するかどうか。</param>
    ''' <returns>削除されたリモート ファイルとディレクトリの一覧(配列)。削除されたファイルとディレクトリが存在しない場合は、長さゼロの配列を返します。</returns>
    ''' <remarks></remarks>
    Public Function Delete(ByVal remoteRoot As String, ByVal searchPattern As String, ByVal subDirectories As Boolean, ByVal removeEmptyDirectories As Boolean) As FtpFile() Implements IFtpClient.Delete
        If Connected = False Then
            Connect()
        End If

        remoteRoot = remoteRoot.Replace("\"c, "/"c)
        If remoteRoot.Length > 0 AndAlso remoteRoot.EndsWith("/") = False Then
            remoteRoot &= "/"
        End If

        '戻り値にセットする FtpFile オブジェクトのリスト。
        Dim results As New List(Of FtpFile)

        'リモートフォルダ内の検索パターンに一致するファイルのエントリーを取得。
        Dim entries As ArrayList = Me.List(searchPattern, remoteRoot, True)
        For Each listEntry As VALRIVIA.Framework.Net.Ftp.ListEntry In entries
            ' Dot entries and the names "." and ".." are skipped, so these self and parent links
            ' are not passed to RemoveDirectory.
            If listEntry.Type = VALRIVIA.Framework.Net.Ftp.EntryType.Dot _
                OrElse listEntry.Name = "." _
                OrElse listEntry.Name = ".." Then Continue For
            Dim remoteFileName As String = listEntry.Path & listEntry.Name.Replace(listEntry.Path, String.Empty)
            ' When the entry has no path, the name is placed under remoteRoot instead.
            If String.IsNullOrEmpty(listEntry.Path) Then
                remoteFileName = remoteRoot & listEntry.Name
            End If
            ' Files report DeleteComplete, and a directory can change this below.
            Dim result As FtpFileStatus = FtpFileStatus.DeleteComplete
            Select Case listEntry.Type
                Case VALRIVIA.Framework.Net.Ftp.EntryType.Dir
                    ' Directories are left alone, and not reported, unless removeEmptyDirectories.
                    If Not removeEmptyDirectories Then Continue For
                    ' The library's reply text decides the status: an empty message records
                    ' DeleteCompleteNotEmpty, and any other text keeps DeleteComplete.
                    Dim message As String = _baseClient.RemoveDirectory(remoteFileName)
                    If message.Length = 0 Then result = FtpFileStatus.DeleteCompleteNotEmpty
                ' Entries of unknown type are removed as files; any other type is reported without
                ' a delete call.
                Case VALRIVIA.Framework.Net.Ftp.EntryType.File, VALRIVIA.Framework.Net.Ftp.EntryType.Unknown
                    _baseClient.Remove(remoteFileName)
            End Select
            ' The result names the entry by its listed Name, not by the full remote path used for
            ' the delete.
            results.Add(DirectCast(System.Activator.CreateInstance(GetType(FtpFile), System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {listEntry.Name, result}, Nothing), FtpFile))
        Next

        ' Returns an empty array when nothing matched.
        Return results.ToArray
    End Function

#End Region

End Class
End Namespace
