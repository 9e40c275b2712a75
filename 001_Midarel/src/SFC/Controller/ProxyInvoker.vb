' Runs named script actions against a device reached over FTP: backing up and restoring archives,
' reading and checking version data, uploading setting files, deleting selected data files and
' waiting for ping replies. Each action is a private method tagged with an Invoke attribute name
' and takes an Object array whose first element is the target ServerEntity; most also take the FTP
' client at index 1 and the current ActionEntity at index 2. Results go back by writing
' ServerEntity properties or parameters, or by raising OnActionExecution and OnProcessStateChange.
' Several methods share state: _recentFileName is set by the backup actions and read by the
' extract, check, history and skip-directory actions, so a backup must run first. _command is
' filled only by Load, and the mapping collection is loaded once and then cached.
Option Strict On

Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Ftp
Imports VALRIVIA.Framework.Net.Scripts
Imports Midarel.SFC.Connects
Imports Midarel.Entity
Imports Midarel.SFC.Entity
Imports Midarel.SFC.Library
Imports Midarel.SFC.Manager
Imports System.IO
Imports VALRIVIA.Framework.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports VALRIVIA.Framework.Util
Imports Midarel.Common.Util
Imports VALRIVIA.Framework.Serialization
Imports System.Threading
Imports System.Globalization

Namespace SFC.Controller

    Public Class ProxyInvoker
        Inherits Midarel.Controller.AbstractInvoker

        ''' <summary>
        ''' Full path of the last zip written by BackupManufacture or RestoreZipManufacture.
        ''' ExtractFiles, CheckExists, UploadSettingHistory in "restore" mode and
        ''' BackupManufactureDirectorySkip take their folder and file name from it, so one of the
        ''' two backup actions must run before them in the same instance.
        ''' </summary>
        Private _recentFileName As String
        ''' <summary>
        ''' Script definition path, built from the application folder and the "Script" app setting
        ''' when the instance is created. Load treats it as plain XML when it ends in ".xml" and as
        ''' an encrypted file in every other case.
        ''' </summary>
        Private _path As String = IO.Path.Combine(VALRIVIA.Framework.Util.AppUtils.GetAppPath, VALRIVIA.Framework.Util.AppUtils.GetAppSetting("Script"))
        ''' <summary>
        ''' Device and truncate definitions read by Load. TruncateSpecificDataFiles and
        ''' TruncateSpecificDataCommon look devices up here, so Load must run before either of them.
        ''' </summary>
        Private _command As Command

        ''' <summary>
        ''' Local folder the manufacture managers, the DefNo file, DownloadDirectory and
        ''' SettingFileDownload read from and write to. The backup actions may hand their manager a
        ''' different folder without changing this property.
        ''' </summary>
        Public Property WorkDirectory As String

        ''' <summary>
        ''' Fills _command from the script file. An ".xml" path is deserialized as it is. Any other
        ''' file is read whole, decrypted with RijndaelManager and the key literal below into a
        ''' memory stream, and that plaintext is then deserialized as the same Command XML.
        ''' </summary>
        Public Overrides Sub Load()
            If Me._path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                Dim serializer As New XmlFileSerializer(Of Command)()
                Me._command = serializer.Deserialize(_path)
            Else
                Using reader As New FileStream(Me._path, FileMode.Open, FileAccess.Read, FileShare.Read)
                    Using decrypted As New MemoryStream()
                        ' A VB array bound is the upper index, so Length - 1 gives a buffer
                        ' exactly as long as the file. The CInt conversion means a file longer
                        ' than Integer.MaxValue bytes cannot be loaded.
                        Dim sourceData(CInt(reader.Length - 1)) As Byte
                        reader.Read(sourceData, 0, sourceData.Length)
                        ' Decrypting and deserialize.
                        Dim provider As New RijndaelManager()
                        provider.Decrypt(decrypted, sourceData, "PLACEHOLDER_KEY")
                        Using u As New MemoryStream(decrypted.ToArray)
                            Dim serializer As New XmlFileSerializer(Of Command)()
                            ' The decrypted bytes are copied into a new stream so the deserializer
                            ' reads from position zero, not from the end where Decrypt left the
                            ' write position.
                            Me._command = CType(serializer.Deserialize(u), Command)
                        End Using
                    End Using
                End Using
            End If
        End Sub

#Region " バックアップ "

        ''' <summary>
        ''' バックアップします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("backup_manufacture")> _
        Private Sub BackupManufacture(ByVal args As Object())
            ' args(1) holds "dateFormat/password". The part before the slash is a DateTime.Now
            ' format that becomes the zip name; for example a format of "yyyyMMdd" gives an
            ' eight-digit name plus ".zip". The part after the slash is the zip password. A value
            ' with no slash throws IndexOutOfRange on the next line.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim fileName As String = System.DateTime.Now.ToString(CStr(args(1)).Split("/"c)(0)) & ".zip"
            Dim password As String = CStr(args(1)).Split("/"c)(1)
            Dim identifier As String = CStr(args(2))
            '引数からファイルの一覧を作成します.
            Dim files As New List(Of FtpFile)()
            ' Every FtpFile array found anywhere in args is merged, whatever its position.
            ' BackupManufactureDirectorySkip depends on this because it appends one array per
            ' scanned directory after the fixed arguments.
            For Each arg In args
                If TypeOf arg Is FtpFile() Then
                    files.AddRange(CType(arg, FtpFile()))
                End If
            Next
            ' The manager gets its folder, zip name, password and server before Load(identifier)
            ' chooses its definition. The folder may still be replaced below, before Backup runs.
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.ZipFileName = fileName
            manager.Password = password
            manager.Server = server
            manager.Load(identifier)
            ' 5. 一時フォルダの作成.
            If String.Equals(CStr(args(3)), "?AVOIDANCE", StringComparison.InvariantCultureIgnoreCase) OrElse CBool(args(3)) Then
                Dim builder As New StringBuilder()
                builder.AppendFormat("{0}\backup\", VALRIVIA.Framework.Util.AppUtils.GetAllUsersAppDataPath)
                builder.Append(server.Name)
                builder.Append("\")
                builder.Append(System.DateTime.Now.ToString("yyyyMMddHHmmss"))
                manager.WorkDirectory = builder.ToString
                If Not Directory.Exists(manager.WorkDirectory) Then Directory.CreateDirectory(manager.WorkDirectory)
            End If
            ' With no FtpFile arrays in args, the manager backs up by itself; otherwise only the
            ' collected files go into the zip.
            If files.Count = 0 Then
                manager.Backup()
            Else
                manager.Backup(files.ToArray)
            End If
            ' Saves the zip location for the actions that later reopen this archive, using the
            ' working folder the manager actually used, which may be the timestamped one.
            Me._recentFileName = Path.Combine(manager.WorkDirectory, manager.ZipFileName)
        End Sub

#Region " 指定したディレクトリ内容 バックアップ処理 "

        ''' <summary>
        ''' バックアップの除外ファイルを指定する場合
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("backup_manufacture_skipdir")> _
        Private Sub BackupManufactureDirectorySkip(ByVal args As Object())

            ' The catch below compares this True against the result of the "SKIP" test. A failing
            ' directory is therefore logged and skipped when field 6 of the request is "SKIP" in
            ' any case, and rethrown otherwise.
            Dim error_ignore As Boolean = True

            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim sourceAction As ActionEntity = CType(args(2), ActionEntity)


            ' The request is split into fields: field 1 lists the directories to back up separated
            ' by ";", fields 3 to 5 become the format/password, identifier and temporary-folder
            ' flag for BackupManufacture, and field 6 decides whether listing errors are skipped.
            Dim ActionSplited = Midarel.Common.Util.StringUtils.SplitData(sourceAction.Request)
            Dim splitedValue As String() = ActionSplited

            ' Reconstract args.
            Dim arguments As New List(Of Object)()
            arguments.Add(server)
            arguments.Add(ActionSplited(3))
            arguments.Add(ActionSplited(4))
            arguments.Add(ActionSplited(5))

            ' Arguments deserialize.
            Dim buf = ActionSplited(1).Split(";"c)
            Dim directoryFullPath As New List(Of String)
            Dim searchFileName As New List(Of String)

            For Each d In buf
                Dim dirName As String = d.Substring(d.IndexOf("/"), d.LastIndexOf("/") - d.IndexOf("/") + 1)
                directoryFullPath.Add(dirName)

                '指定ディレクトリ下のファイルやディレクトリを除外対象
                If d.IndexOf("*") > -1 AndAlso d.IndexOf("*") <> (d.Length - 1) Then
                    searchFileName.Add(d.Substring(d.IndexOf("*")))
                Else
                    searchFileName.Add(String.Empty)
                End If
            Next


            Dim skipTxt As New LogCollection()
            Dim skipDirList As New List(Of String)
            For i As Integer = 0 To directoryFullPath.Count - 1

                ' Only the BEMS and BEMSCORE system types are checked with CWD first. There a
                ' directory is scanned only if the server answers 250. Because OrElse
                ' short-circuits, every other system type is scanned without sending CWD.
                If (server.SystemType <> SystemTypes.SOLVIMEX_BEMS AndAlso _
                      server.SystemType <> SystemTypes.SOLVIMEX_BEMSCORE) OrElse _
                     (ftp.Invoke(VALRIVIA.Framework.Net.Ftp.FtpCommand.CWD, directoryFullPath(i), False).Response.Code = 250) Then

                    Try

                        ' A directory that lists no files is still backed up as an empty array,
                        ' and is also remembered in skipDirList so it can be added to the zip as
                        ' an empty directory afterwards.
                        Dim recurseFiles() As FtpFile = ftp.Get(directoryFullPath(i), searchFileName(i), False)
                        arguments.Add(recurseFiles)

                        If recurseFiles.Length = 0 Then
                            skipDirList.Add(directoryFullPath(i))
                        End If
                    Catch ex As ProtocolException

                        If error_ignore = String.Equals("SKIP", splitedValue(6), StringComparison.OrdinalIgnoreCase) Then

                            ' A skipped directory is recorded for the skip log added to the zip
                            ' and reported with the protocol message. Continue For then moves on,
                            ' so no per-directory action is raised for it.
                            skipTxt.Add(New LogEntity() With {.FileName = directoryFullPath(i)})

                            OnActionExecution(server, _
                                New ActionEntity() With {.Request = String.Format("SKIP DIRECTORY : {0} [{1}]" _
                                    , directoryFullPath(i), ex.Message)}, Nothing)
                            Continue For
                        Else

                            Throw
                        End If
                    End Try

                    ' Each directory that was read is reported as a clone of the source action
                    ' whose Request is "<directory> <pattern>".
                    Dim nextAction As ActionEntity = sourceAction.Clone()
                    nextAction.Request = String.Format("{0} {1}", directoryFullPath(i), searchFileName(i))

                    OnActionExecution(server, nextAction, Nothing)
                End If
            Next


            ' Runs the normal backup with every collected array. It also sets _recentFileName,
            ' which the steps below use to find the zip they append to.
            BackupManufacture(arguments.ToArray)


            ' A second manager opens the same zip and adds the skip log and the empty directory
            ' list. It is configured only through properties and is not loaded with an identifier.
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Path.GetDirectoryName(_recentFileName)
            ' Password comes from field 3, as in BackupManufacture; the zip is the one it wrote.
            manager.ZipFileName = Path.GetFileName(_recentFileName)
            manager.Password = splitedValue(3).Split("/"c)(1)
            manager.Server = server
            manager.AddSkipTxt(skipTxt)
            manager.AddEmptyDirectory(skipDirList)
        End Sub

#End Region

#End Region

#Region " ファイルの解凍 "

        ''' <summary>
        ''' ファイルの解凍を行います.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("extract_files")> _
        Private Sub ExtractFiles(ByVal args As Object())
            ' Reopens the zip left by the last backup in this instance and extracts it. args(3)
            ' carries the same "format/password" value as the backup, and only the password half
            ' is used.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim password As String = CStr(args(3)).Split("/"c)(1)
            Dim identifier As String = CStr(args(4))

            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Path.GetDirectoryName(_recentFileName)
            manager.ZipFileName = Path.GetFileName(_recentFileName)
            manager.Password = password
            manager.Server = server
            manager.Load(identifier)
            manager.Extract()
        End Sub


#End Region

        ''' <summary>
        ''' ファイル名によりバージョンを取得します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks>
        ''' <para>LONは2010年以降　V2のベータ版　最後にリリースファイルは日付を含まない1行の文字列</para>
        ''' <para>atus13　日付を含まない1行の文字列</para>
        ''' </remarks>
        <Attribute.Invoke("rom_version")> _
        Private Sub AnalyzeRomVersion(ByVal args As Object())
            ' Passes the raw version text in args(1) to the server, which interprets it.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim value As String = CStr(args(1))
            server.SetRomInformation(value)
        End Sub


        ''' <summary>
        ''' BACnetのバージョンを取得を構成します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks>現在の日付を設定する</remarks>
        <Attribute.Invoke("bac_version")> _
        Private Sub AnalyzeBacVersion(ByVal args As Object())
            ' Takes the version from the lowercased server type name and the release time from the
            ' local clock, since this action reads nothing from the device.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            server.Version = server.ServerType.ToString.ToLowerInvariant
            server.Release = DateTime.Now
        End Sub

        ''' <summary>
        ''' TCS/CTの共通バージョンを取得します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("tcs_ct_version")> _
        Private Sub AnalyzeTcsCtVersion(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)

            ' args(3) names a parameter that holds the version; the matching release date is read
            ' from "<name>_Release". For example "SoftwareVersion" reads "SoftwareVersion" and
            ' "SoftwareVersion_Release".
            Dim romVersionItemName = args(3).ToString '"SoftwareVersion"
            server.Version = server.GetParameter(String.Format("{0}", romVersionItemName)).ToString
            Dim romUpdateRelease As String = server.GetParameter(String.Format("{0}_Release", romVersionItemName)).ToString
            ' On a parse failure, TryParse writes DateTime.MinValue, so Release is overwritten
            ' even when the text is not a date.
            DateTime.TryParse(romUpdateRelease, server.Release)
            ' WEB
            If args.Length >= 5 Then
                Dim webVersionItemName As String = args(4).ToString
                server.UIVersion = server.GetParameter(String.Format("{0}", webVersionItemName)).ToString
                Dim webUpdateRelease As String = server.GetParameter(String.Format("{0}_Release", webVersionItemName)).ToString
                DateTime.TryParse(webUpdateRelease, server.UIRelease)
            End If
            ' WebVersion
            If args.Length >= 6 Then
                Dim emVersionItemName As String = args(5).ToString

                Dim emSearched As Object = server.GetParameter(String.Format("{0}", emVersionItemName))
                If emSearched IsNot Nothing Then

                    server.WebVersion = emSearched.ToString
                    Dim emUpdateRelease As String = server.GetParameter(String.Format("{0}_Release", emVersionItemName)).ToString
                    DateTime.TryParse(emUpdateRelease, server.WebRelease)
                End If

            End If

            ' EtherMgr(2014年マネージャ 共通版2.5以降)
            If args.Length >= 7 Then

                Dim emNewVersionItemName As String = args(6).ToString

                Dim emNewSearched As Object = server.GetParameter(String.Format("{0}", emNewVersionItemName))

                If emNewSearched IsNot Nothing Then

                    server.EMVersion = emNewSearched.ToString
                    Dim emNewUpdateRelease As String = server.GetParameter(String.Format("{0}_Release", emNewVersionItemName)).ToString
                    DateTime.TryParse(emNewUpdateRelease, server.EMRelease)
                End If

            End If
        End Sub

        ''' <summary>
        ''' バージョンを取得します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("get_tsc_ct_version_exe")> _
        Private Sub GetTscCtVersionFromExe(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)

            'TSC1e/ct 旧）fsc_ct 、tsc_hw_ui　2015年　TSC-Pro/ct/TSC-1w/ct

            Dim romFiles() As String = args(3).ToString.Split(";"c)
            Dim romVersionItemName = args(4).ToString '"SoftwareVersion"

            Dim romFileTemporary As String = Path.GetTempFileName()
            Try
                For Each remoteFilePath In romFiles
                    Try
                        ftp.Get(remoteFilePath, romFileTemporary)
                        Exit For
                    Catch ex As ProtocolException
                        ' A "550" reply means that candidate is missing, so the next one is tried.
                        ' Any other protocol error stops the loop and reaches the outer handler.
                        If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                            Throw
                        End If
                        '  (550 file not found の例外は無視するため、何もしない)
                    End Try
                Next
                ' Reads the product version from the downloaded executable's version resource and
                ' stores it under the parameter name in args(4).
                Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(romFileTemporary)
                server.SetParameter(romVersionItemName, info.ProductVersion)

            Catch ex As ProtocolException

                ' Errors other than 550 are wrapped with the current action from args(2) so the
                ' script reports which step failed.
                If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Throw New ScriptException(CType(args(2), ActionEntity), ex)
                End If
            Finally
                ' The temp file from GetTempFileName is always deleted, whether or not a download
                ' succeeded.
                IO.File.Delete(romFileTemporary)
            End Try
        End Sub
        ''' <summary>
        ''' ファイル保存タイムスタンプから、バージョン日付を取得する
        ''' Tsc128_ct
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("get_tsc128_version_response")> _
        Private Sub GetTsc128VersionResponse(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' First half of a pair: the raw version reply is stored under "Version_Response".
            ' SetTsc128Version reads it back, so this action must run before that one.
            server.SetParameter("Version_Response", args(1).ToString)

        End Sub


        ''' <summary>
        ''' Tsc128_ct
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("set_tsc128_version")> _
        Private Sub SetTsc128Version(ByVal args As Object())
            ' Parses the response saved by GetTsc128VersionResponse with the key in args(2), and
            ' stores the result under that same key. If the response was never stored,
            ' GetParameter's result is used without a null check.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim manager As New VersionAnalyzeManager()
            Dim response As String = server.GetParameter("Version_Response").ToString()
            server.SetParameter(args(2).ToString, manager.GetVersionTsc128FromResponse(args(2).ToString, response))
        End Sub

        ''' <summary>
        ''' 2014年版、新ツール開発　ファイル保存タイムスタンプから、バージョン日付を取得する
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("get_file_timestamp")> _
        Private Sub GetFileTimeStamp(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)

            ' Candidates separated by ";" are listed in order. A 550 reply moves on to the next
            ' candidate; any other error is wrapped as a ScriptException for the action in
            ' args(2).
            Dim romFiles() As String = args(3).ToString.Split(";"c)


            Dim romListData As VALRIVIA.Framework.Net.Ftp.Listing = Nothing
            For Each romFile In romFiles
                Try
                    romListData = ftp.List(romFile, True)
                    Exit For
                Catch ex As ProtocolException
                    If Not ex.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                        Throw New ScriptException(CType(args(2), ActionEntity), ex)
                    End If
                    '  (550 file not found の例外は無視するため、何もしない)
                End Try
            Next

            ' When no candidate could be listed, nothing is written. Otherwise only the first
            ' listing entry's timestamp is used.
            If romListData IsNot Nothing Then

                Dim updateRelease As DateTime = DateTime.Now


                ' Listings differ by device. The ACTUS13 type shows either a time of day or a year
                ' after the month and day, chosen here by the presence of ":". Other types use the
                ' "MM-dd-yy hh:mmtt" form with an AM/PM suffix. Parsing uses invariant month
                ' names.
                Select Case server.SystemType
                    Case SystemTypes.SOLVIMEX_TCSACTUS13
                        ' TCS/CT A's  Solid Style →　"Nov  1 18:27"
                        ' TCS/CT 受電量データ追加（一括) タイムスタンプは年 (TCS2001ct) Dec  2 2013

                        Dim timeStampFormat = If(romListData(0).TimeStamp.Contains(":"), "MMM d HH:mm", "MMM d yyyy")

                        DateTime.TryParseExact(romListData(0).TimeStamp _
                                               , timeStampFormat _
                                               , Globalization.DateTimeFormatInfo.InvariantInfo _
                                               , System.Globalization.DateTimeStyles.None _
                                               , updateRelease)

                    Case Else
                        ' "MM-dd-yy hh:mmtt" のフォーマットでTryParse
                        DateTime.TryParseExact(romListData(0).TimeStamp, "MM-dd-yy hh:mmtt", Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None, updateRelease)

                End Select

                ' The date is stored under "<args(4)>_Release", the same naming
                ' AnalyzeTcsCtVersion reads release dates from.
                Dim romUpdateRelease As String = args(4).ToString
                server.SetParameter(String.Format("{0}_Release", romUpdateRelease), updateRelease)
            End If

        End Sub

        <Attribute.Invoke("confirm_target_server_version")> _
        Private Sub ConfirmTargetServerVersion(ByVal args As Object())
            ' Checks the device's version against the SoftwareVersion of the "SystemDefault" model
            ' stored on the server. The validator decides what happens on a mismatch; the FTP
            ' client is read but not used.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)

            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)

            UploadVersionValidator.Validate( _
                                            server, _
                                            systemDefault.SoftwareVersion, _
                                            True _
                                            )
        End Sub

        <Attribute.Invoke("confirm_target_server_version_multi")> _
        Private Sub ConfirmTargetServerVersionMulti(ByVal args As Object())
            ' Same check as ConfirmTargetServerVersion, through the validator's multi-version
            ' rule.
            Dim server As ServerEntity = CType(args(0), ServerEntity)

            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)

            UploadVersionValidator.ValidateMultiVersion( _
                server, _
                systemDefault.SoftwareVersion, _
                True _
            )
        End Sub

        <Attribute.Invoke("confirm_target_server_each_version")> _
        Private Sub ConfirmTargetServerEachVersion(ByVal args As Object())

            ' Checks ROM and web versions separately against the model's SoftwareVersion and
            ' WebVersion.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)

            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)

            UploadVersionValidator.ValidateRomAndWeb( _
                server, _
                systemDefault.SoftwareVersion, _
                systemDefault.WebVersion _
            )

        End Sub


        ''' <summary>
        ''' 指定されたURLよりバージョン情報を取得します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks>2016年度 リニューアルWEB　末尾はt.jsファイル</remarks>
        <Attribute.Invoke("get_web_information")> _
        Private Sub GetWebInformation(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)

            ' Every argument from index 2 on must be an FtpFile array, because each one is cast
            ' without a type test.
            Dim source As New List(Of FtpFile)()
            For i As Integer = 2 To args.Length - 1
                source.AddRange(CType(args(i), FtpFile()))
            Next

            Dim files As New List(Of String)(args(1).ToString.Split(";"c)) ' ファイルリスト

            ' Picks the first newly downloaded file whose name, compared without case, appears in
            ' the ";" list from args(1). If none matches, infoFile is Nothing and the reader below
            ' fails.
            Dim infoFile As FtpFile = source.FindAll(Function(x) x.Status = FtpFileStatus.NewFile).Find _
                (Function(x) files.Exists(Function(y) _
                    Path.GetFileName(x.RemoteFileName).Equals(y, StringComparison.OrdinalIgnoreCase)))

            Dim infoLines As New List(Of String)()
            Using reader As New StreamReader(infoFile.LocalStream)
                ' The count is checked before each read, so at most four lines are taken from the
                ' top of the file.
                While reader.EndOfStream = False AndAlso infoLines.Count <= 3
                    infoLines.Add(reader.ReadLine())
                End While
            End Using

            Using dataStream As New MemoryStream()
                Dim fileSetter As New StreamWriter(dataStream)

                '' バージョン取得　" * " で始まる行
                For Each line In infoLines
                    ' Only header lines starting with " * " carry version data. The marker is
                    ' removed, so " * ver 1.2" becomes "ver 1.2", and each kept line goes into a
                    ' memory stream for WebVersionManager.
                    If line.StartsWith(" * ", StringComparison.InvariantCultureIgnoreCase) Then
                        fileSetter.WriteLine(line.Replace(" * ", ""))
                        fileSetter.Flush()
                    End If
                Next


                ' Rewinds after writing so the manager reads from the first line. The writer is
                ' flushed per line, so the stream already holds every kept line.
                dataStream.Seek(0, SeekOrigin.Begin)

                Dim manager As New WebVersionManager()
                manager.SetWebInformation(server, dataStream)
            End Using


        End Sub


        ''' <summary>
        ''' BACnet 通信機能仕様書（管理運行集約ツール実装以降）　各加コントローラログファイル等から最新バージョンを取得する
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("get_bac_latest_version_log")> _
        Private Sub GetBacLatestVersionFromLog(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim fileName As String = CStr(args(3))
            Dim remotePathLog As String = CStr(args(4)) '"Log"
            ' Lists the files in the log folder from args(4) that match the file name pattern in
            ' args(3). With no match the action ends without changing the server.
            Dim remoteFileList As Listing = ftp.List(remotePathLog, fileName, True)
            Dim remoteEntries As New List(Of ListEntry)()
            For Each remoteEntry As ListEntry In remoteFileList
                remoteEntries.Add(remoteEntry)
            Next
            If remoteEntries.Count = 0 Then Return
            ' 日時、名前の昇順にソートする.
            remoteEntries.Sort(AddressOf CompareEntryTimeStamp)
            Dim entry As ListEntry = remoteEntries(remoteEntries.Count - 1)

            ' Listing names that already start with "/" are treated as full paths; other names are
            ' joined to the entry's path.
            Dim remoteFileName As String = If(entry.Name.StartsWith("/"), entry.Name, entry.Path & entry.Name)


            ' ダウンロードする.
            Dim logFile As FtpFile = ftp.Get(remoteFileName, New MemoryStream)

            ' The optional sixth argument becomes the key for the "Software start" version;
            ' without it the key is an empty string.
            Dim specificKey As String = If(args.Length > 5, CStr(args(5)), "")

            ExtractVersionFromLog(logFile, server, specificKey)
        End Sub

        ''' <summary>
        ''' ※　ListEntry はTimeStamp文字列のため比較
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function CompareEntryTimeStamp(ByVal x As ListEntry, ByVal y As ListEntry) As Integer
            ' Orders two listing entries by their parsed timestamps. Equal times fall back to an
            ' ordinal, case-insensitive name comparison, so the sort order is fixed even for logs
            ' written in the same minute.
            Dim ret As Integer = DateTime.Compare(ConvertTimeStamp(x.TimeStamp), ConvertTimeStamp(y.TimeStamp))
            If ret = 0 Then
                ret = String.Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase)
            End If
            Return ret
        End Function

        ' 時間部分を解析する
        Private Shared Function ConvertTimeStamp(ByVal timeStamp As String) As DateTime
            ' Splits a listing timestamp at its last space. For "Nov  1 18:27" the date part "Nov
            ' 1" is parsed in the current year and 18 hours 27 minutes are added. For "Dec  2
            ' 2013" the last part has no ":" and becomes the year. A timestamp with no space makes
            ' Substring throw.
            Dim lastSpace As Integer = timeStamp.LastIndexOf(" "c)
            Dim datePart As String = timeStamp.Substring(0, lastSpace).Trim()
            Dim timePart As String = timeStamp.Substring(lastSpace + 1)
            Dim baseDate As DateTime = DateTime.Parse(datePart, CultureInfo.InvariantCulture)
            If timePart.Contains(CultureInfo.InvariantCulture.DateTimeFormat.TimeSeparator) Then
                Dim time As DateTime = DateTime.Parse(timePart, CultureInfo.InvariantCulture)
                Return baseDate.AddHours(time.Hour).AddMinutes(time.Minute)
            Else
                ' 年部分のみ設定されている場合がある
                Dim yearValue As Integer = Integer.Parse(timePart, CultureInfo.InvariantCulture)
                Return New DateTime(yearValue, baseDate.Month, baseDate.Day)
            End If
        End Function
        ''' <summary>
        ''' ログファイル指定よりバージョン更新を解析する
        ''' </summary>
        ''' <param name="logFile">ログファイル</param>
        ''' <remarks></remarks>
        Private Sub ExtractVersionFromLog(ByVal logFile As FtpFile, server As ServerEntity, Optional specificKey As String = "")

            ' Keeps only log lines that mention application start, BACnet library initialization
            ' or software start, compared without case, and turns each into a "key:value" line for
            ' UpgradeManager.
            Dim logs As New List(Of String)()
            Dim warmstart As String = "Application start"
            Dim bacnetlib As String = "BACnet library initialize"
            Dim bactool As String = "Software start"

            logFile.LocalStream.Seek(0, SeekOrigin.Begin)

            Using reader As New StreamReader(logFile.LocalStream)
                While reader.EndOfStream = False
                    Dim line As String = reader.ReadLine()

                    If line.IndexOf(warmstart, StringComparison.InvariantCultureIgnoreCase) > -1 _
            OrElse line.IndexOf(bacnetlib, StringComparison.InvariantCultureIgnoreCase) > -1 _
            OrElse line.IndexOf(bactool, StringComparison.InvariantCultureIgnoreCase) > -1 Then

                        logs.Add(line)
                    End If
                End While
            End Using

            Dim manager As New UpgradeManager()

            Using versionStream As New MemoryStream
                Dim writer As New StreamWriter(versionStream)

                ''編集して保存
                For Each line In logs

                    ' The lines are comma separated, with the event text in field 2 and the
                    ' version text in field 3. A kept line with fewer than four fields throws
                    ' IndexOutOfRange.
                    Dim fields() As String = line.Split(","c)
                    If fields(2).StartsWith(warmstart, StringComparison.InvariantCultureIgnoreCase) Then

                        ' Removes "Warm Start Ver" and cuts at the first "-", so " 050-00-00B"
                        ' left after the removal becomes " 050". The leading space is kept.
                        Dim warmStartValue As String = fields(3).Replace("Warm Start Ver", String.Empty)
                        ' "Warm Start Ver 050-00-00B" の "-" より前を取得
                        Dim index As Integer = warmStartValue.IndexOf("-", StringComparison.InvariantCultureIgnoreCase)
                        If index > -1 Then
                            warmStartValue = warmStartValue.Substring(0, index)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", manager.GetBACnetAacKey, warmStartValue))
                        writer.Flush()

                    ElseIf fields(2).StartsWith(bacnetlib, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Ver141-klv44NP14040702 の空白より前を取得
                        Dim libVersion As String = fields(3).Replace("Ver", String.Empty)
                        Dim index As Integer = libVersion.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)

                        If index > -1 Then
                            libVersion = libVersion.Substring(0, index)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", manager.GetBACnetLibKey, libVersion))
                        writer.Flush()
                    ElseIf fields(2).StartsWith(bactool, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Ver 入力内容　Application start,AAC:80cc6002.log, 2015 Sep  3 09:47 : 22 Software start Ver 2.0.3  12 Nov 2014 18:36:10

                        Dim bactoolVersion As String = Regex.Replace(fields(3), "VER ", String.Empty, RegexOptions.IgnoreCase)

                        ' "VER " is removed in any case, and the value ends at the first
                        ' space.
                        Dim index As Integer = bactoolVersion.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)

                        If index > -1 Then
                            bactoolVersion = bactoolVersion.Substring(0, index)
                        End If

                        writer.WriteLine(String.Format("{0}:{1}", specificKey, bactoolVersion))
                        writer.Flush()

                    End If

                Next


                versionStream.Seek(0, SeekOrigin.Begin)

                ' The rewound stream of "key:value" lines is interpreted by UpgradeManager for
                ' this server type. Only keys with non-empty values are copied to server
                ' parameters, so a missing entry leaves any earlier value in place.
                Dim ValuePairs As IDictionary = manager.GetBacVersion(server.ServerType, versionStream)

                For Each key As String In ValuePairs.Keys
                    If Not String.IsNullOrEmpty(ValuePairs(key).ToString) Then

                        server.SetParameter(key, ValuePairs(key))
                    End If
                Next


            End Using


        End Sub

        <Attribute.Invoke("set_bac_version")> _
        Private Sub SetBacVersion(ByVal args As Object())
            ' Copies the BACnet version from the parameter named in args(1) into Version. A
            ' missing or empty value throws, which stops the script.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim key As String = CType(args(1), String)


            server.Version = CStr(server.GetParameter(key))

            If String.IsNullOrEmpty(server.Version) Then
                Throw New InvalidOperationException("BACnetバージョンが取得出来ませんでした。")
            End If
        End Sub


        ''' <summary>
        '''  Chiller のバージョンを取得します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("get_chiller_version_from_ctl")> _
        Private Sub GetChillerRemoteVersionFromCtl(ByVal args As Object())

            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)

            Dim remotePath As String = args(3).ToString()

            Dim versionKey As String = args(4).ToString

            ' Downloads the control file from args(3) into a temp file and takes its whole trimmed
            ' text as the version. The version is kept both in Version and under the parameter key
            ' from args(4); the temp file is removed even when the download fails.
            Dim controlFile As String = System.IO.Path.GetTempFileName()

            Try
                ftp.Get(remotePath, controlFile)
                Dim ControllerVersion As String = IO.File.ReadAllText(controlFile)

                server.Version = ControllerVersion.Trim
                server.SetParameter(versionKey, server.Version)
            Finally
                IO.File.Delete(controlFile)
            End Try
        End Sub

        ''' <summary>
        ''' ネットワークの状態を解析する
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("network_status")> _
        Private Sub AnalyzeNetworkStatus(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' args(1) is command output split on line feeds. The first address-like match on a
            ' "Network Mask" or "Default Gateway" line is kept; a line with no match clears the
            ' value.
            Dim lines() As String = CStr(args(1)).Split(Chr(10))

            Dim address As New Regex("(?<ADDRESS>\d{1,3}.\d{1,3}.\d{1,3}.\d{1,3})")

            For Each line As String In lines
                If line.Trim.StartsWith("Network Mask", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim m As Match = address.Match(line)
                    If m.Success Then
                        server.Netmask = m.Result("${ADDRESS}")
                    Else
                        server.Netmask = String.Empty
                    End If
                ElseIf line.Trim.StartsWith("Default Gateway", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim m As Match = address.Match(line)
                    If m.Success Then
                        server.Gateway = m.Result("${ADDRESS}")
                    Else
                        server.Gateway = String.Empty
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' 抑止時間を解析する
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("deadline_time")> _
        Private Sub AnalyzeDeadLineTime(ByVal args As Object())
            ' Reads the suppression time in one of two ways, chosen by system type; other types
            ' are left unchanged.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Select Case server.SystemType
                Case SystemTypes.SOLVIMEX_TSC_ACTUS10  'TCS/CTの場合
                    Dim timeFile As FtpFile = CType(args(1), FtpFile)

                    ' The time file's first three bytes are the hour, the minute and the monthly
                    ' report value. For example bytes 7, 30, 5 give "07:30" and "05". The
                    ' downloaded local file is deleted afterwards.
                    Dim times(2) As Byte
                    Using reader As New FileStream(timeFile.LocalFileName, FileMode.Open, FileAccess.Read)
                        reader.Read(times, 0, times.Length)
                    End Using

                    server.ProhibitedTime(1) = String.Format("{0:D2}:{1:D2}", times(0), times(1))
                    server.MonthlyReport = String.Format("{0:D2}", times(2))
                    IO.File.Delete(timeFile.LocalFileName)
                Case SystemTypes.SOLVIMEX_TSC_ACTUS13

                    Dim lines() As String = CStr(args(1)).Split(Chr(10))
                    ' Takes the second-to-last element after splitting on line feeds, and uses it
                    ' only if it parses as a date/time. The output must have at least two
                    ' elements, or the index is negative.
                    Dim test As String = lines(lines.Length - 2) ' 後ろから2行目を取得
                    Dim times As DateTime = Nothing

                    If DateTime.TryParse(test, times) Then 'マッチする場合
                        Dim suppressStartTime As DateTime = DateTime.Parse(lines(lines.Length - 2))

                        server.ProhibitedTime(1) = suppressStartTime.ToString("HH:mm")
                    End If

            End Select


        End Sub

        ''' <summary>
        ''' LONネットワーク情報を解析します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("ifcfg-eth0")> _
        Private Sub AnalyzeAddressInfomation(ByVal args As Object())
            ' Reads a KEY=value config file line by line. The text after the last "=" on the
            ' NETMASK and GATEWAY lines is kept, and the downloaded copy is deleted afterwards.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim configFile As FtpFile = CType(args(1), FtpFile)
            Dim lines As String() = New String() {}
            Using reader As New StreamReader(configFile.LocalFileName)
                lines = reader.ReadToEnd().Split(CChar(ChrW(10)))
            End Using

            For Each line As String In lines
                If line.Trim.StartsWith("NETMASK", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim parts As String() = line.Split("="c)
                    server.Netmask = parts(parts.Length - 1).Trim
                ElseIf line.Trim.StartsWith("GATEWAY", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim parts As String() = line.Split("="c)
                    server.Gateway = parts(parts.Length - 1).Trim
                End If
            Next
            IO.File.Delete(configFile.LocalFileName)
        End Sub

#Region " 抑止時間の解析します "

        ''' <summary>
        ''' 抑止時間の解析をします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("prohibited_time")> _
        Private Sub AnalyzeProhibitedTime(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim settingFile As FtpFile = CType(args(1), FtpFile)

            ' ファイルの読み込み.
            Dim content() As Byte = New [Byte]() {}
            Using reader As New StreamReader(settingFile.LocalFileName)

                ' DOCTYPE declarations are removed before DataSet.ReadXml sees the XML. The text
                ' is re-encoded with the encoding the reader detected, so the bytes match the
                ' original file.
                Dim xmlRaw As String = reader.ReadToEnd()
                Dim pattern As String = "<(!DOCTYPE)\b[^>]*>"
                Dim re As New Regex(pattern)
                content = reader.CurrentEncoding.GetBytes(Regex.Replace(xmlRaw, pattern, ""))
            End Using

            ' ファイルの解析.
            Dim ds As New DataSet()
            Using xmlStream As New MemoryStream()
                xmlStream.Write(content, 0, content.Length)
                xmlStream.Seek(0, SeekOrigin.Begin)
                ds.ReadXml(xmlStream)
            End Using

            Dim table As DataTable = ds.Tables("init-param")
            If table IsNot Nothing Then
                Dim enableBackUpDataBase As Boolean = False
                ' Slots 2 to 4 start as ":" and collect hour and minute: hours go in front and
                ' minutes after. The order of the rows therefore does not matter; "2" and "30"
                ' give "2:30" either way.
                Dim times() As String = New String() {"", "", ":", ":", ":"}
                For Each row As DataRow In table.Rows
                    ' Rows with fewer than two columns carry no name/value pair and are skipped.
                    If row.ItemArray.Length < 2 Then
                        Continue For
                    End If

                    Select Case CType(row(0), String)
                        Case "enableBackUpDataBase"
                            Boolean.TryParse(row(1).ToString, enableBackUpDataBase)
                        Case "startBackupDBHour"
                            times(2) = row(1).ToString & times(2)
                        Case "startBackupDBMinute"
                            times(2) &= row(1).ToString
                        Case "startCFRamHour"
                            times(3) = row(1).ToString & times(3)
                        Case "startCFRamMinute"
                            times(3) &= row(1).ToString
                        Case "startCopyLogFileHour"
                            times(4) = row(1).ToString & times(4)
                        Case "startCopyLogFileMinute"
                            times(4) &= row(1).ToString
                    End Select
                Next

                ' When database backup is disabled, or the flag is missing or unparsable, slot 2
                ' is cleared so no database backup time is set.
                If Not enableBackUpDataBase Then
                    times(2) = String.Empty
                End If

                ' Each slot that parses as a time is stored as HH:mm at the same index in
                ' ProhibitedTime. A slot missing its hour or minute, such as ":30", fails to parse
                ' and that index is left unchanged.
                For i As Integer = 2 To times.Length - 1
                    Dim timeValue As String = times(i)
                    Dim timeStamp As DateTime = Nothing

                    If DateTime.TryParse(timeValue, timeStamp) Then
                        Dim time As DateTime = DateTime.Parse(times(i))
                        server.ProhibitedTime(i) = time.ToString("HH:mm")
                    End If

                Next
            End If

            IO.File.Delete(settingFile.LocalFileName)


        End Sub
#End Region

#Region " 基盤 通番を解析します."


        ''' <summary>
        ''' 通番を解析します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("analyze_serial_no")> _
        Private Sub AnalyzeSerialNo(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            ' args(3) is split on "/"; part 1 is the backup root and part 2 the subfolder. Both
            ' are used to find the highest serial number already in the device's backup folder.
            Dim parts() As String = CStr(args(3)).Split("/"c)

            Dim identifier As String = CStr(args(4))

            Dim currentSerialNo As Integer = 0 'CPU上のCPUNo
            Dim recentSerialNo As Integer = 0  'バックアップ履歴上の最新のCPUNo
            Dim preMaxSerialNo As Integer = 0  'バックアップフォルダ内の最大CPUNo

            ' BEMSCORE devices need the working directory changed before listing; other types list
            ' by path alone.
            If server.SystemType = SystemTypes.SOLVIMEX_BEMSCORE Then
                ftp.SetDirectory(parts(1))
            End If

            ' バックアップフォルダ内の最大CPUNoを取得(disk内）
            Dim fileExist As Boolean = False
            ' Only the first entry whose name ends with the subfolder name is needed; it shows
            ' that the subfolder exists.
            Dim serverList As Listing = ftp.List(identifier, parts(1), False)
            For Each fileFound As ListEntry In serverList
                If fileFound.Name.EndsWith(parts(2), StringComparison.InvariantCultureIgnoreCase) Then
                    fileExist = True
                    Exit For
                End If
            Next
            If fileExist Then

                If server.SystemType = SystemTypes.SOLVIMEX_BEMSCORE Then
                    ftp.SetDirectory(String.Format("/{0}/{1}", parts(1), parts(2)))
                End If

                Dim dirList As Listing = ftp.List(identifier, String.Format("/{0}/{1}", parts(1), parts(2)), False)
                For Each entry As ListEntry In dirList
                    ' Serial numbers are taken from entry names. A name that yields no number
                    ' counts as 0, so it never raises the maximum.
                    Dim numberPart As String = Midarel.Common.Util.StringUtils.GetSerialString(entry.Name)
                    Dim number As Integer = 0
                    Integer.TryParse(numberPart, number)
                    If preMaxSerialNo < number Then
                        preMaxSerialNo = number
                    End If
                Next
            End If

            ' 稼働中のCPUNoの取得
            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim manager As New DefNoManager()
            manager.Load(systemDefault.GetTemplateFullPath())
            'Backup 履歴から最新のCPUNoを取得
            Using historyStream As New MemoryStream()
                '  defno 上の最新のデフォルトNoファイルを取得
                ftp.Get(String.Format("{0}/{1}", args(5), args(6)), historyStream)

                historyStream.Seek(0, SeekOrigin.Begin)
                Dim defNos As DefNoCollection = manager.Read(historyStream)

                If defNos.Count <> 0 Then
                    recentSerialNo = defNos(0).No
                End If
            End Using


            '  マシンのディスク内のCPUNo
            If recentSerialNo < preMaxSerialNo Then

                Throw New ScriptException(currentAction)
            End If


            ' The current serial number comes from the local DefNo file in WorkDirectory, again
            ' taking the first record.
            Dim defNoFile As String = Path.Combine(WorkDirectory, VALRIVIA.Framework.Util.AppUtils.GetAppSetting("DefNo"))

            'CPU上のCPUNo
            Using reader As New FileStream(defNoFile, FileMode.Open, FileAccess.Read)
                Dim defNos As DefNoCollection = manager.Read(reader)
                If defNos.Count <> 0 Then
                    currentSerialNo = defNos(0).No 'setting.DefNo.xml のNoを取得
                End If
            End Using

            ' server.State must be an Object array whose element 0 is the Boolean delete flag.
            Dim isDeletable As Boolean = DirectCast(CType(server.State, Object())(0), Boolean)

            ' Two failure rules: when deleting is allowed, the device and the history must hold
            ' the same number; in every case the device must not be behind the history. For
            ' example history 5 and device 4 always fails, while history 5 and device 6 fails only
            ' when deleting is allowed.
            If currentSerialNo <> recentSerialNo Then
                '  最新のバックアップと異なる場合 (1)
                If isDeletable Then

                    Throw New ScriptException(currentAction)
                End If
            End If
            If currentSerialNo < recentSerialNo Then
                '  現在のCPUNoがBackup履歴から取得したCPUNoより低い場合　(2)

                Throw New ScriptException(currentAction)
            End If
        End Sub

        ''' <summary>
        ''' 通番を追加します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("add_serial_no")> _
        Private Sub AddSerialNo(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)

            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)

            ' Runs only for models that allow choosing to overwrite. server.State supplies the
            ' delete flag (0), the setting file path (1), a slot receiving the new number (2) and
            ' the description (3).
            If systemDefault.AllowSelectingOverwrite Then
                Dim ftp As IFtpClient = CType(args(1), IFtpClient)
                Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
                Dim identifier As String = CStr(args(3))
                Dim information As String = CStr(args(4))

                Dim values As Object() = CType(server.State, Object())
                Dim isDeletable As Boolean = DirectCast(values(0), Boolean)

                Dim description As String = Convert.ToString(values(3))
                Dim manager As New DefNoManager()
                manager.Load(systemDefault.GetTemplateFullPath())

                Dim defNos As DefNoCollection = Nothing
                Using historyStream As New MemoryStream()
                    ftp.Get(String.Format("{0}/{1}", args(5), args(6)), historyStream)

                    historyStream.Seek(0, SeekOrigin.Begin)
                    defNos = manager.Read(historyStream)
                    ' An empty history gets a 0 record so the increment below has a base.
                    If defNos.Count = 0 Then
                        defNos.Add(New DefNoEntity(0, String.Empty))
                    End If
                    ' When the old entry cannot be deleted, a new record one higher is put at the
                    ' front, wrapping after 99: 41 becomes 42 and 99 becomes 0. When deletion is
                    ' allowed, the existing top record is reused.
                    If Not isDeletable Then
                        '  削除できない場合は1追加.
                        Dim entry As New DefNoEntity()
                        entry.No = defNos(0).No + 1
                        If entry.No > 99 Then entry.No = 0
                        defNos.Insert(0, entry)
                    End If

                    defNos(0).Information = description
                End Using


                ' ローカルの定義ファイルをバックアップする
                Dim sourceFilePath As String = Path.Combine(WorkDirectory, VALRIVIA.Framework.Util.AppUtils.GetAppSetting("DefNo"))
                ' The backup copy has the same name with its extension replaced by ".$$$", so
                ' "defno.xml" is kept as "defno.$$$" before the file is overwritten.
                Dim workFilePath As String = Path.Combine(WorkDirectory, VALRIVIA.Framework.Util.AppUtils.GetAppSetting("DefNo").Replace(Path.GetExtension(VALRIVIA.Framework.Util.AppUtils.GetAppSetting("DefNo")), ".$$$"))

                IO.File.Copy(sourceFilePath, workFilePath, True)

                manager.Write(sourceFilePath, defNos)

                Dim no As Integer = defNos(0).No
                ' The chosen number goes into State slot 2, where UploadSettingHistory reads it to
                ' name the remote history folder.
                values(2) = no

                Dim settingFilePath As String = Convert.ToString(values(1))
                ' If the setting file exists, its Outline is replaced with the same description
                ' written to the history record.
                If IO.File.Exists(settingFilePath) Then
                    Dim settingWriter As New SettingManager()
                    Dim settingEntity As Settings = settingWriter.Read(settingFilePath)
                    settingEntity.Outline = description
                    settingWriter.Write(settingFilePath, settingEntity)
                End If

            End If
        End Sub

#End Region

#Region " マニュファクチャーをアップロードします. "

        ''' <summary>
        ''' マニュファクチャーをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_setting")> _
        Private Sub UploadSettingFile(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim identifier As String = CStr(args(4))

            ' Loads the manufacture definition, lets the manager build the archive list for
            ' remotePath, then uploads each file to "<remotePath>/<name>". Every upload is
            ' reported by its remote name, and the progress text is cleared at the end.
            Dim manager As New ManufactureManager()
            ' 0. 作業フォルダ・ワークディレクトリの設定.
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(identifier)
            Dim archiveFiles As ArchiveFileCollection = manager.Upload(remotePath)
            For Each archiveFile As ArchiveFileEntry In archiveFiles
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(archiveFile.FullName))
                Dim uploaded As FtpFile = ftp.Put(archiveFile.FullName, String.Format("{0}/{1}", remotePath, archiveFile.Name))
                Dim nextAction As New ActionEntity()
                nextAction.Request = uploaded.RemoteFileName
                OnActionExecution(server, nextAction, Nothing)
            Next
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)
        End Sub


        ''' <summary>
        ''' 特定code分岐によるマニュファクチャーをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_setting_checkdefault")> _
        Private Sub UploadSettingFileWithCheckDefaultSetting(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim identifier As String = CStr(args(4))

            ' REQUEST 比較一致プロパティー
            Dim propertyName As String = CStr(args(5))
            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            ' Reads the property named in args(5) from the model by reflection. The upload happens
            ' only when its string form equals args(6) exactly (ordinal, case-sensitive); a
            ' missing property skips the upload.
            Dim propertyValue As Object = ReflectionUtils.GetPropertyValue(propertyName, systemDefault)
            Dim comparisonValue As String = CStr(args(6))

            If propertyValue IsNot Nothing AndAlso comparisonValue.Equals(propertyValue.ToString()) Then
                Dim manager As New ManufactureManager()
                ' 0. 作業フォルダ・ワークディレクトリの設定.
                manager.WorkDirectory = Me.WorkDirectory
                manager.Load(identifier)
                Dim archiveFiles As ArchiveFileCollection = manager.Upload(remotePath)
                For Each archiveFile As ArchiveFileEntry In archiveFiles
                    OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(archiveFile.FullName))
                    Dim uploaded As FtpFile = ftp.Put(archiveFile.FullName, String.Format("{0}/{1}", remotePath, archiveFile.Name))
                    Dim nextAction As New ActionEntity()
                    nextAction.Request = uploaded.RemoteFileName
                    OnActionExecution(server, nextAction, Nothing)
                Next
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)
            End If

        End Sub


        ''' <summary>
        ''' 特定提供元設定ファイル分岐 によるマニュファクチャーをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_setting_checksetting")> _
        Private Sub UploadSettingFileWithCheckSettingFile(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim identifier As String = CStr(args(4))

            ' The setting file path must already be stored on the server; it is read here and
            ' checked against the model before anything is uploaded.
            Dim settingFilePath As String = server.GetParameter("SettingFilePath").ToString
            '   (0)検査対象の設定ファイル
            Dim setting As Settings = New SettingManager().Read(settingFilePath)

            ' 検査する１番目のneed値
            '   (1)REQUEST 比較一致プロパティー
            Dim baseModel As SystemModelDefault = TryCast(server.GetParameter("SystemDefault"), SystemModelDefault)

            Dim valueName As String = CType(args(5), String)
            '  例　AIRTEMP_2_DEGREES　←　SystemModelDefault にメンバー必須
            Dim requiredValue As String = CType(args(6), String)
            '  例　True

            '     (3)REQUEST 比較一致プロパティー（uploadSetting.xml ex2 ）
            Dim requiredUpdate As String = CType(args(7), String)
            ' The two optional flags count as true only when the argument is "True" in any case;
            ' absent arguments are false.
            Dim requiredOnlyTunrOff As Boolean = If(args.Length > 8, Boolean.TrueString.Equals(CType(args(8), String), StringComparison.OrdinalIgnoreCase), False)
            '   2016年　"c:UncoverCase" コイル切換えタイプのため
            Dim requiredDehumidificationEnable As Boolean = If(args.Length > 9, Boolean.TrueString.Equals(CType(args(9), String), StringComparison.OrdinalIgnoreCase), False)

            ' 検証する.
            If Not SettingValidator.Validate(setting, baseModel, valueName, requiredValue, requiredUpdate, requiredOnlyTunrOff, requiredDehumidificationEnable) Then

                ' A setting file that fails validation produces a "SKIP UPLOAD" notice instead of
                ' an error, so the script continues.
                OnActionExecution(server, New ActionEntity() With {.Request = String.Format("SKIP UPLOAD : {0}", identifier)}, Nothing)

                Return
            Else
                UploadFilesCommon(server, ftp, remotePath, identifier)
            End If
        End Sub

#End Region

#Region " TSC/CTのマニュファクチャーをアップロードします. "

        ''' <summary>
        ''' TCS/CTのマニュファクチャをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_tcs_setting")> _
        Private Sub UploadTcsSettingFile(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim identifiers() As String = CStr(args(4)).Split(";"c)
            Dim packageName As String = CStr(args(5))
            Dim checkPackage As String = String.Empty

            ' Lists the remote root and maps each entry to the identifier that begins with its
            ' name, so "Name_" maps to "Name_1". If several identifiers match, the last one wins;
            ' with no match checkPackage stays empty.
            Dim entries As Listing = ftp.List("*", remotePath, True) ' Root

            ' Solvimex_20130819_090013KW34_ ⇒　Solvimex_20130819_090013KW34_1 とマップする.
            For Each item As ListEntry In entries
                For Each identifier As String In identifiers
                    If identifier.StartsWith(item.Name, StringComparison.InvariantCultureIgnoreCase) Then
                        checkPackage = identifier
                    End If
                Next
            Next

            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(packageName)
            ' The matched identifier is used as the remote folder. It is created, with any missing
            ' parents, before the files are put there.
            Dim archiveFiles As ArchiveFileCollection = manager.Upload(checkPackage)

            FtpClientHelper.MakeDirectoryRecursively(ftp, checkPackage)

            For Each archiveFile As ArchiveFileEntry In archiveFiles
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(archiveFile.FullName))
                Dim uploaded As FtpFile = ftp.Put(archiveFile.FullName, String.Format("{0}/{1}", checkPackage, archiveFile.Name))
                Dim nextAction As New ActionEntity()
                nextAction.Request = uploaded.RemoteFileName
                OnActionExecution(server, nextAction, Nothing)
            Next
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)
        End Sub

#End Region

#Region " TCS/CT作業画面　　 マニュファクチャーをアップロードします. "

        ''' <summary>
        ''' システム選択画面TCS/CTのマニュファクチャをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_tcs_ct_setting")> _
        Private Sub UploadTcsCtSettingFile(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3))
            Dim identifiers() As String = CStr(args(4)).Split(";"c) 'upload.xmlのrom なし

            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)

            ' Picks the identifier by the model's Update number. An Update of 2 needs at least
            ' three entries, and an empty entry at that index skips the upload.
            If identifiers.Length < systemDefault.Update + 1 Then
                Throw New InvalidOperationException("更新番号に対するマッピング情報が設定されていません。")
            End If

            Dim identifier As String = identifiers(systemDefault.Update)

            If Not String.IsNullOrEmpty(identifier) Then
                Dim manager As New ManufactureManager()
                manager.WorkDirectory = Me.WorkDirectory

                manager.Load(identifier)
                Dim archiveFiles As ArchiveFileCollection = manager.Upload(remotePath)

                ' The remote folder is created before uploading so the puts do not fail on a
                ' missing path.
                FtpClientHelper.MakeDirectoryRecursively(ftp, remotePath)

                For Each archiveFile As ArchiveFileEntry In archiveFiles
                    OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(archiveFile.FullName))
                    Dim uploaded As FtpFile = ftp.Put(archiveFile.FullName, String.Format("{0}/{1}", remotePath, archiveFile.Name))
                    Dim nextAction As New ActionEntity()
                    nextAction.Request = uploaded.RemoteFileName
                    OnActionExecution(server, nextAction, Nothing)
                Next
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)
            End If

        End Sub

        ''' <summary>
        ''' システム選択画面TCS/CTの追加ファイルをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_tcs_ct_additional")> _
        Private Sub UploadTcsCtAdditionalFiles(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = CStr(args(3)) '	<action type="direct" execute="upload_tcs_ct_additional" path="/tcs/tcs_ct/chgate_s" />
            Dim identifier As String = CStr(args(4)) '　　identifier="Chgate_S"

            ' "AdditionalFiles" must hold a list of local files. Only those the mapping for
            ' identifier recognises are uploaded, each into remotePath under its own name.
            Dim files As List(Of IO.FileInfo) = CType(server.GetParameter("AdditionalFiles"), List(Of IO.FileInfo))
            Dim candidates As New List(Of IO.FileInfo)()

            Dim mappings As FileMappingCollection = GetMappingCollection(identifier) '特定したディレクトリのFile全て

            Dim backup As New List(Of FtpFile)()
            For Each additionalFile As IO.FileInfo In files

                Dim mapping As FileMappingEntity = mappings.GetFileMapping(additionalFile.FullName)
                If mapping IsNot Nothing Then
                    candidates.Add(additionalFile)
                End If
            Next
            UploadAdditionalFiles(server, ftp, remotePath, candidates)
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)

        End Sub

#End Region

#Region " Bac1x128等のマニュファクチャをアップロードします. "

        ''' <summary>
        ''' Bac1x128等のマニュファクチャをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks>2016.11　静的設定 SolvimexBAC128.xmlで自動作成 args(4)の自動判定 bac128,bac220 rc128,rc220 etc</remarks>
        <Attribute.Invoke("upload_bac_setting")> _
        Private Sub UploadBacSettingFile(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = args(3).ToString
            Dim identifier As String = args(4).ToString

            ' Uploads the standard files first, then the local files listed in element 0 of
            ' server.State. That element must hold a List(Of FileInfo).
            UploadBACnetStandardFiles(server, ftp, remotePath, identifier)

            Dim files As List(Of IO.FileInfo) = CType(CType(server.State, Object())(0), List(Of IO.FileInfo))

            UploadAdditionalFiles(server, ftp, remotePath, files)

            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)

        End Sub

        ''' <summary>
        ''' BACnet標準ファイルをアップロードします.
        ''' </summary>
        ''' <param name="server"></param>
        ''' <param name="ftp"></param>
        ''' <param name="remotePath"></param>
        ''' <param name="identifier"></param>
        ''' <remarks></remarks>
        Private Sub UploadBACnetStandardFiles(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal remotePath As String, ByVal identifier As String)
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(identifier)
            ' UploadMultiFile builds the archive list here, where the other upload actions use
            ' Upload. Each file is put under remotePath and reported.
            Dim archiveFiles As ArchiveFileCollection = manager.UploadMultiFile(remotePath)

            For Each archiveFile As ArchiveFileEntry In archiveFiles
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(archiveFile.FullName))
                Dim uploaded As FtpFile = ftp.Put(archiveFile.FullName, String.Format("{0}/{1}", remotePath, archiveFile.Name))
                Dim nextAction As New ActionEntity()
                nextAction.Request = uploaded.RemoteFileName
                OnActionExecution(server, nextAction, Nothing)
            Next
        End Sub

        ''' <summary>
        ''' 追加ファイルをアップロードします.
        ''' </summary>
        ''' <param name="server"></param>
        ''' <param name="ftp"></param>
        ''' <param name="remotePath"></param>
        ''' <param name="addFileList"></param>
        ''' <remarks></remarks>
        Private Sub UploadAdditionalFiles(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal remotePath As String, ByVal addFileList As List(Of IO.FileInfo))

            ' Each local file is put under remotePath with its own file name and reported by the
            ' remote name the client returns.
            For Each localFile As IO.FileInfo In addFileList

                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(localFile.FullName))
                Dim result As FtpFile = ftp.Put(localFile.FullName, String.Format("{0}/{1}", remotePath, Path.GetFileName(localFile.FullName)))
                Dim nextAction As New ActionEntity()
                nextAction.Request = result.RemoteFileName
                OnActionExecution(server, nextAction, Nothing)
            Next
        End Sub

#End Region

#Region " 設定履歴をアップロードします. "

        ''' <summary>
        ''' 設定履歴をアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_setting_history")> _
        Private Sub UploadSettingHistory(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)

            Dim systemDefault As SystemModelDefault = _
                CType(server.GetParameter("SystemDefault"), SystemModelDefault)

            ' Writes history only for models that allow overwrite, and only when the delete flag
            ' in State slot 0 is false.
            If systemDefault.AllowSelectingOverwrite Then
                Dim status As Object() = CType(server.State, Object())
                If DirectCast(status(0), Boolean) Then
                    Return
                End If

                Dim ftp As IFtpClient = CType(args(1), IFtpClient)
                Dim workingDirectory As String = WorkDirectory
                Dim source As String = CStr(args(3)).Split("/"c)(0)
                Dim password As String = CStr(args(3)).Split("/"c)(1)
                Dim identifier As String = CStr(args(4))
                Dim outputDirectory As String = CStr(args(5))

                ' "restore" reuses the zip from the last backup action, with its folder. Any other
                ' name is a zip in WorkDirectory, with ".zip" added.
                If String.Equals(source, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                    source = System.IO.Path.GetFileName(Me._recentFileName)
                    workingDirectory = System.IO.Path.GetDirectoryName(Me._recentFileName)
                Else
                    source += ".zip"
                End If

                ' outputDirectory is a format string filled with the serial number AddSerialNo
                ' left in State slot 2, so "/history/{0}" with 7 gives "/history/7". That folder
                ' is created first.
                Dim partValue As Integer = Convert.ToInt32(status(2))
                Dim partDirectory As String = String.Format(outputDirectory, partValue)

                FtpClientHelper.MakeDirectoryRecursively(ftp, partDirectory)

                Dim manager As New ManufactureManager()
                manager.WorkDirectory = workingDirectory
                manager.ZipFileName = source
                manager.Password = password
                manager.Server = server
                manager.Load(identifier)
                Dim archiveFiles As ArchiveFileCollection = manager.Restore()

                For Each archiveFile As ArchiveFileEntry In archiveFiles

                    Dim remotePath As String = partDirectory & "/" & archiveFile.Name
                    ' Each restored entry is uploaded from its stream into the numbered folder and
                    ' reported by its archive name.
                    ftp.Put(archiveFile.Stream, remotePath)
                    Dim nextAction As New ActionEntity()
                    nextAction.Request = archiveFile.FullName
                    OnActionExecution(server, nextAction, Nothing)

                Next
            End If

        End Sub

#End Region

#Region " 設定ファイルのURLをアップロードします. "

        ''' <summary>
        ''' 設定ファイルのURLをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("upload_setting_datafile")> _
        Private Sub UploadSettingDataFile(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim remotePath As String = args(3).ToString
            Dim settingFilePath As String = server.GetParameter("SettingFilePath").ToString

            If IO.File.Exists(settingFilePath) Then
                ' Uploads the local setting file under a timestamp name that keeps its extension,
                ' for example "yyyyMMddHHmmss.xml". When the file does not exist, nothing is sent
                ' or reported.
                Dim fileName As String = DateTime.Now.ToString("yyyyMMddHHmmss", Globalization.CultureInfo.InvariantCulture) & _
                                         Path.GetExtension(settingFilePath)
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, fileName)
                Dim uploaded As FtpFile = ftp.Put(settingFilePath, String.Format("{0}/{1}", remotePath, fileName))

                Dim nextAction As New ActionEntity()
                nextAction.Request = uploaded.RemoteFileName
                OnActionExecution(server, nextAction, Nothing)
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)
            End If
        End Sub

#End Region

#Region " 設定ファイルのUPLOAD共通処理 "
        ''' <summary>
        ''' UploadFilesToServerにマップする場合を想定したもの
        ''' </summary>
        ''' <param name="server"></param>
        ''' <param name="ftp"></param>
        ''' <param name="remotePath"></param>
        ''' <param name="identifier"></param>
        ''' <remarks></remarks>
        Private Sub UploadFilesCommon(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal remotePath As String, ByVal identifier As String)
            ' Shared body of the validated upload: load the definition, build the archive list for
            ' remotePath, put each file and report it.
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.Load(identifier)
            Dim archiveFiles As ArchiveFileCollection = manager.Upload(remotePath)
            For Each archiveFile As ArchiveFileEntry In archiveFiles
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(archiveFile.FullName))
                Dim uploaded As FtpFile = ftp.Put(archiveFile.FullName, String.Format("{0}/{1}", remotePath, archiveFile.Name))
                Dim nextAction As New ActionEntity()
                nextAction.Request = uploaded.RemoteFileName
                OnActionExecution(server, nextAction, Nothing)
            Next
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)
        End Sub

#End Region

#Region " バックアップしつつ、マニュファクチャーをアップロードします. "

        ''' <summary>
        ''' バックアップしつつ、マニュファクチャをアップロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("restore_zip_manufacture")> _
        Private Sub RestoreZipManufacture(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' Same flow as BackupManufacture, but the manager's backup is called with False and
            ' the folder switch depends only on CBool(args(3)), which throws on text that is not a
            ' Boolean.
            Dim fileName As String = System.DateTime.Now.ToString(CStr(args(1)).Split("/"c)(0)) & ".zip"
            Dim password As String = CStr(args(1)).Split("/"c)(1)
            Dim identifier As String = CStr(args(2))
            '引数からファイルの一覧を作成します.
            Dim files As New List(Of FtpFile)()
            For Each arg In args
                If TypeOf arg Is FtpFile() Then
                    files.AddRange(CType(arg, FtpFile()))
                End If
            Next
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.ZipFileName = fileName
            manager.Password = password
            manager.Server = server
            manager.Load(identifier)
            ' 5. 一時フォルダの作成.
            If CBool(args(3)) Then
                Dim builder As New System.Text.StringBuilder()
                builder.AppendFormat("{0}\backup\", VALRIVIA.Framework.Util.AppUtils.GetAllUsersAppDataPath)
                builder.Append(server.Name)
                builder.Append("\")
                builder.Append(System.DateTime.Now.ToString("yyyyMMddHHmmss"))
                manager.WorkDirectory = builder.ToString
                If Not Directory.Exists(manager.WorkDirectory) Then
                    Directory.CreateDirectory(manager.WorkDirectory)
                End If
            End If
            If files.Count = 0 Then
                manager.Backup(False)
            Else
                manager.Backup(files.ToArray, False)
            End If
            ' Records the zip so later restore, extract or check actions find it.
            Me._recentFileName = Path.Combine(manager.WorkDirectory, manager.ZipFileName)
        End Sub



#End Region

#Region " ファイルの存在チェックします. "

        ''' <summary>
        ''' ファイルの存在チェックします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("check_exists")> _
        Private Sub CheckExists(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim password As String = CStr(args(3)).Split("/"c)(1)
            Dim identifier As String = CStr(args(4))
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = System.IO.Path.GetDirectoryName(Me._recentFileName)
            manager.ZipFileName = System.IO.Path.GetFileName(Me._recentFileName)
            manager.Password = password
            manager.Server = server
            manager.Load(identifier)
            ' Sends one status per checked file on a cloned server whose State is that file.
            ' Required files report as skipping, and other files as successful when their count is
            ' 0 or unchecked otherwise.
            Dim actualFiles As ActualFileCollection = manager.CheckExists
            For Each actualFile As ActualFileEntity In actualFiles
                Dim cloned As ServerEntity = server.Clone()
                cloned.State = actualFile
                If actualFile.ReportType = ReportType.Required Then
                    OnStatusChanged(NotificationStatus.SkippingFile, cloned, Nothing)
                Else
                    If actualFile.Count = 0 Then
                        OnStatusChanged(NotificationStatus.SuccessfullyFile, cloned, Nothing)
                    Else
                        OnStatusChanged(NotificationStatus.UncheckedFiles, cloned, Nothing)
                    End If
                End If
            Next
        End Sub

        <Attribute.Invoke("analyze_directory")> _
        Private Sub AnalyzeDirectory(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim remotePath As String = CStr(args(3))
            Dim identifier As String = CStr(args(4))
            Dim key As String = CStr(args(5))

            ' Lists the entries matching identifier under remotePath. A mapping path that starts
            ' with an entry name, after "/" is converted to the local separator, is downloaded
            ' with its own search pattern.
            Dim directories As Listing = ftp.List(identifier, remotePath, False)

            ' マッピング情報を元に取得対象を判定する
            Dim mappings As FileMappingCollection = GetMappingCollection(key)
            Dim bachup As New List(Of FtpFile)()

            For Each entry As ListEntry In directories
                For Each mapping As FileMappingEntity In mappings
                    If mapping.Path.StartsWith( _
                        entry.Name.Replace("/", CStr(System.IO.Path.DirectorySeparatorChar)) _
                        , StringComparison.InvariantCultureIgnoreCase _
                        ) Then
                        bachup.AddRange(ftp.Get(mapping.Path, mapping.SearchPattern, False))
                    End If
                Next
            Next

            ' Builds the argument layout DownloadDirectory expects: server, mapping key from
            ' args(6), then the downloaded files.
            Dim nextArgs As New List(Of Object)()
            nextArgs.Add(server)
            nextArgs.Add(args(6))
            nextArgs.Add(bachup.ToArray)

            DownloadDirectory(nextArgs.ToArray)
        End Sub

#Region " ダウンロードする "

        <Attribute.Invoke("download_directory")> _
        Private Sub DownloadDirectory(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim mappingKey As String = CStr(args(1))

            ' Collects every FtpFile array in args, wraps the files as archive entries and writes
            ' to WorkDirectory those the mapping for args(1) recognises. Files marked Move go into
            ' a subfolder named after their mapping.
            Dim files As New List(Of FtpFile)()
            For Each arg In args
                If TypeOf arg Is FtpFile() Then
                    files.AddRange(CType(arg, FtpFile()))
                End If
            Next

            Dim archive As New ArchiveFileCollection()
            archive.AddFtpFiles(files.ToArray)

            Dim mappings As FileMappingCollection = GetMappingCollection(mappingKey)

            For Each entry As ArchiveFileEntry In archive
                Dim mapping As FileMappingEntity = mappings.GetFileMapping(entry.FullName)
                If mapping IsNot Nothing Then
                    Dim filePath As String = System.IO.Path.Combine(Me.WorkDirectory, entry.Name)
                    If (mapping.FileOperation And FileOperation.Move) = FileOperation.Move Then
                        Dim folder As String = Path.Combine(Me.WorkDirectory, mapping.Name)
                        If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
                        filePath = Path.Combine(folder, entry.Name)
                    End If
                    ' Copies the entry's memory stream in 1 KB chunks, replacing any existing
                    ' file. The entry stream is disposed afterwards, so it cannot be read again.
                    Using writer As New FileStream(filePath, FileMode.Create, FileAccess.Write)
                        Using reader As MemoryStream = CType(entry.Stream, MemoryStream)
                            reader.Seek(0, SeekOrigin.Begin)
                            While reader.Length > reader.Position
                                Dim buffer(1023) As Byte
                                Dim readCount As Integer = reader.Read(buffer, 0, buffer.Length)
                                writer.Write(buffer, 0, readCount)
                            End While
                        End Using
                    End Using
                End If
            Next

        End Sub

#End Region

#Region " マニュファクチャーをダウンロードします. "

        ''' <summary>
        ''' マニュファクチャーをダウンロードします.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("download_manufacture")> _
        Private Sub DownloadManufacture(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim identifier As String = CStr(args(1))
            '引数からファイルの一覧を作成します.
            Dim files As New List(Of FtpFile)()
            For Each arg In args
                If TypeOf arg Is FtpFile() Then
                    files.AddRange(CType(arg, FtpFile()))
                End If
            Next
            Dim manager As New ManufactureManager()
            manager.WorkDirectory = Me.WorkDirectory
            manager.Server = server
            manager.Load(identifier)
            ' Without FtpFile arrays the manager converts from its own sources; otherwise only the
            ' given files are converted.
            If files.Count = 0 Then
                manager.Convert()
            Else
                manager.Convert(files.ToArray)
            End If
        End Sub

#End Region

#Region " 通知を行います. "

        ''' <summary>
        ''' 通知を行います.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("notify")> _
        Private Sub NotifyUploadFile(ByVal args As Object())
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)

            Dim matches() As String = Midarel.Common.Util.StringUtils.SplitData(currentAction.Request)
            Dim source As String = String.Empty
            ' The request's field 1 names a file in WorkDirectory. "?TEMPORARY" instead creates a
            ' new empty temp file, so an empty file is sent. Field 2 is the remote target, and a
            ' missing local file is skipped silently.
            If String.Equals(matches(1), "?TEMPORARY", StringComparison.InvariantCultureIgnoreCase) Then
                source = Path.GetTempFileName
            Else
                source = WorkDirectory & "\" & matches(1)
            End If

            If IO.File.Exists(source) Then
                OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, Path.GetFileName(source))
                ftp.Put(source, CStr(matches(2)))
            End If
            OnProcessStateChange(VALRIVIA.Framework.UI.Forms.Control.ProcessState.Running, String.Empty)
        End Sub

#End Region

#Region " TrendFile を通知します. "


        ''' <summary>
        ''' TrendFile を通知します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("notify_trend_file")> _
        Private Sub NotifyTrendFileOperation(ByVal args As Object())
        End Sub

#End Region

#Region " マッピング取得処理 "

        ''' <summary>
        ''' マッピングコレクションを取得します.
        ''' </summary>
        ''' <param name="identifier"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetMappingCollection(ByVal identifier As String) As FileMappingCollection
            ' The mapping file is read once per instance and cached. Like the script file, ".xml"
            ' is plain and anything else is decrypted with the same key literal first.
            If Me._organizeCollection Is Nothing Then
                Dim path As String = String.Format("{0}\{1}", VALRIVIA.Framework.Util.AppUtils.GetAppPath(), VALRIVIA.Framework.Util.AppUtils.GetAppSetting("Mapping"))
                If path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim serializer As New XmlFileSerializer(Of OrganizeCollection)()
                    Me._organizeCollection = serializer.Deserialize(path)
                Else
                    ' Read the file content.
                    Using reader As New FileStream(path, FileMode.Open, FileAccess.Read)
                        Using decrypted As New MemoryStream()
                            Dim sourceData(CInt(reader.Length - 1)) As Byte
                            reader.Read(sourceData, 0, sourceData.Length)
                            ' Decrypting and deserialize.
                            Dim provider As New RijndaelManager()
                            provider.Decrypt(decrypted, sourceData, "PLACEHOLDER_KEY")
                            Using u As New MemoryStream(decrypted.ToArray)
                                Dim serializer As New XmlFileSerializer(Of OrganizeCollection)()
                                Me._organizeCollection = CType(serializer.Deserialize(u), OrganizeCollection)
                            End Using
                        End Using
                    End Using
                End If
            End If
            Dim result As FileMappingCollection = Nothing
            ' Returns the items of the entry whose identifier matches exactly (ordinal,
            ' case-sensitive). If several match the last wins, and with no match the result is
            ' Nothing, so callers that dereference it fail.
            For Each entry As OrganizeEntity In Me._organizeCollection.Items
                If String.Equals(entry.Identifier, identifier) Then
                    result = entry.Items
                End If
            Next
            Return result
        End Function
        Private _organizeCollection As OrganizeCollection

#End Region

#End Region

#Region " IPアドレスを変更します. "

        ''' <summary>
        ''' IPアドレスを変更します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("ip_change")> _
        Private Sub ChangeIPAddress(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' Server.Name must be set and must parse as an IP address; it then becomes the
            ' connection Address.
            If server.Name Is Nothing Then
                Throw New ArgumentNullException("ServerEntity.Name(NULL)")
            End If
            Dim source As String = server.Name.ToString
            Dim value As System.Net.IPAddress = Nothing


            If Not System.Net.IPAddress.TryParse(source, value) Then
                Throw New ArgumentException("ServerEntity.Name(IP)")
            End If
            server.Address = server.Name.ToString
        End Sub

#End Region

#Region " aac_configを更新します. "

        ''' <summary>
        ''' aac_configを更新します.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("write_aac_config")> _
        Private Sub WriteAacConfig(ByVal args As Object())
            ' args(1) is split on commas and handed to the AAC config manager for WorkDirectory.
            Dim parameters() As String = args(1).ToString.Split(","c)
            Dim manager As New Manager.AacConfigManager(Me.WorkDirectory)
            manager.WriteParameter(parameters)
        End Sub

#End Region

#Region " wait_param を行います."

        ''' <summary>
        ''' スクリプト実行遅延処理.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("script_sleep")> _
        Private Sub ScriptSleep(ByVal args As Object())

            ' args(2) is a whole number of seconds. Text that is not a number gives 0, and a 0
            ' wait returns at once.
            Dim waitTime As Integer = 0
            Integer.TryParse(args(2).ToString, waitTime)
            'セットされた秒数待機
            Thread.Sleep(waitTime * 1000)
        End Sub


#End Region

#Region " Echo を確認します. "
        ''' <summary>
        ''' Pingコマンドによるエコー送信.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("echo_check")> _
        Private Sub CheckEcho(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim echoAction As ActionEntity = CType(args(1), ActionEntity)

            '初期待機回数
            Dim retransmitTime As Integer = echoAction.Retry
            Dim retryCount As Integer = retransmitTime

            Dim sleepTime As Integer = 1000   ' 1000ミリ秒待機.
            '指定がなければデフォルト値(1000msec)を適用
            sleepTime = If(Integer.TryParse(echoAction.Request, sleepTime), sleepTime, 1000)

            Dim pinger As New System.Net.NetworkInformation.Ping()

            Dim isSucceeedPing As Boolean = False
            Dim isSuccessEcho As Boolean = False

            Dim sw As New Stopwatch()
            sw.Reset()
            sw.Start()

            Do

                Try

                    ' A non-success status is thrown so it takes the same path as a failed send;
                    ' for "false" that is the wanted outcome.
                    Dim reply As System.Net.NetworkInformation.PingReply = pinger.Send(server.Address)

                    If reply.Status = System.Net.NetworkInformation.IPStatus.Success Then

                        If echoAction.Response.Equals("true", StringComparison.OrdinalIgnoreCase) Then
                            isSucceeedPing = True
                        End If
                        isSuccessEcho = True
                    Else

                        Throw New Exception()
                    End If

                Catch ex As Exception

                    If echoAction.Response.Equals("false", StringComparison.OrdinalIgnoreCase) Then '無応答の場合
                        isSucceeedPing = True
                    End If
                    isSuccessEcho = False

                End Try

                ' Remaining time is the budget minus elapsed seconds rounded to the nearest whole
                ' number. With Retry 10 and 10.6 s elapsed the rounding gives 11, the remainder is
                ' -1 and the loop stops.
                retryCount = retransmitTime - Convert.ToInt32(sw.ElapsedMilliseconds / 1000)

                OnActionExecution(server, _
                                New ActionEntity() With {.Service = echoAction.Service, _
                                    .Request = String.Format("Echo OK:{0} / PingCheck OK:{1} TimeRemain:{2}sec", isSuccessEcho, isSucceeedPing, retryCount)}, _
                                Nothing)


                'EchoNG　かつ　初期待機時間のカウントが終了していない場合はSleepCount
                If Not isSucceeedPing AndAlso retryCount >= 0 Then

                    System.Threading.Thread.Sleep(sleepTime)
                End If

            Loop While Not (isSucceeedPing = True OrElse retryCount < 0)

            '　PingNG && IgnoreExceptionFalseの場合エラー
            If Not isSucceeedPing AndAlso Not echoAction.IgnoreException Then

                Throw New ScriptException(echoAction, New Exception("Ping応答に問題があります."))
            End If

        End Sub

#End Region

#Region " エキスポート_チェック ON の部分削除 "

#Region " T&B 用部分削除 DAT,DEF3 "

        ''' <summary>
        ''' T&B用データ削除（例　DATファイルの起動時クリア）
        ''' </summary>
        ''' <param name="args">
        ''' args(3)は機器定義
        ''' </param>
        ''' <remarks></remarks>
        <Attribute.Invoke("truncate_specific_data")> _
        Private Sub TruncateSpecificData(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim definition As Command = CType(args(3), Command)
            Dim device As DeviceEntity
            Dim status As Object() = CType(server.State, Object())
            ' Runs only when State slot 1 is True. It uses the Command passed in args(3) instead
            ' of the one read by Load.
            If DirectCast(status(1), Boolean) Then
                device = definition.GetDevice(server.SystemType, server.ServerType)
                ' Each flag set in the server's TruncateGroup, except None, is handled in turn.
                ' The flag's Value attribute gives the mapping key, and its numeric value selects
                ' the device's truncate entry.
                For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                    'デバイスの定義内にtruncate要素が定義されている.
                    If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                        Dim key As String = VALRIVIA.Framework.Attribute.ValueAttribute.GetValueAttribute(CType(truncate, System.Enum)).ToString
                        Dim backup As New ArchiveFileCollection
                        ' The entry's Name lists remote paths separated by ";". Each path is
                        ' fetched, and only files whose mapping has the Delete flag are deleted on
                        ' the server and reported.
                        Dim files() As String = device.TruncateCollection.GetEntity(CInt(truncate)).Name.Split(";"c)
                        For Each f In files
                            backup.AddFtpFiles(ftp.Get(f, String.Empty, False))
                        Next
                        For Each entry As ArchiveFileEntry In backup
                            Dim filemapping As FileMappingEntity = GetMappingCollection(key).GetFileMapping(entry.FullName)
                            If filemapping IsNot Nothing Then
                                If (filemapping.FileOperation And FileOperation.Delete) = FileOperation.Delete Then
                                    ' 検索パスとファイル名を分割し、ディレクトリ パスを FTP が認識できるように変換.

                                    ftp.Delete(entry.DirectoryName.Replace(CStr(System.IO.Path.DirectorySeparatorChar), "/"), entry.Name)
                                    Dim nextAction As New ActionEntity()
                                    nextAction.Service = Scripts.Service.Data
                                    nextAction.Request = entry.Name
                                    OnActionExecution(server, nextAction, Nothing)
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End Sub

#End Region

        ''' <summary>
        ''' TCS/CT,LON,3mase2
        ''' </summary>
        ''' <param name="args">
        ''' args(1)はFTPクライアント
        ''' </param>
        ''' <remarks></remarks>
        <Attribute.Invoke("truncate_specific_files")> _
        Private Sub TruncateSpecificDataFiles(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            ' Uses the definition read by Load, so Load must have run; otherwise _command is
            ' Nothing and this line throws.
            Dim device As DeviceEntity = Me._command.GetDevice(server.SystemType, server.ServerType)
            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                'デバイスの定義内にtruncate要素が定義されている.
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then

                    Dim key As String = VALRIVIA.Framework.Attribute.ValueAttribute.GetValueAttribute(CType(truncate, System.Enum)).ToString

                    Dim backup As New ArchiveFileCollection
                    Dim files() As String = device.TruncateCollection.GetEntity(CInt(truncate)).Name.Split(";"c)

                    For Each f In files

                        '2014年　/<data_log/program_log/env_log
                        Select Case server.SystemType

                            ' BEMS and BEMSCORE devices need the working directory set to each
                            ' path before its files are fetched.
                            Case SystemTypes.SOLVIMEX_BEMS, _
                                 SystemTypes.SOLVIMEX_BEMSCORE

                                ftp.SetDirectory(f)

                        End Select


                        backup.AddFtpFiles(ftp.Get(f, String.Empty, False))

                    Next

                    For Each entry As ArchiveFileEntry In backup

                        Dim filemapping As FileMappingEntity = GetMappingCollection(key).GetFileMapping(entry.FullName)

                        If filemapping IsNot Nothing Then

                            If (filemapping.FileOperation And FileOperation.Delete) = FileOperation.Delete Then
                                ' 検索パスとファイル名を分割し、ディレクトリ パスを FTP が認識できるように変換.
                                Dim remotePath As String = entry.DirectoryName.Replace(CStr(System.IO.Path.DirectorySeparatorChar), "/")

                                '先頭を必ず　"/changeble_param/data_log"というようにする必要がある。

                                Select Case server.SystemType

                                    Case SystemTypes.SOLVIMEX_BEMS, _
                                         SystemTypes.SOLVIMEX_BEMSCORE

                                        ' On those types the delete path must be absolute, so a
                                        ' leading "/" is added and the directory changed from the
                                        ' root before deleting.
                                        If Not remotePath.StartsWith("/") Then

                                            remotePath = "/" & remotePath
                                            '/から始まらない場合
                                            ftp.SetDirectory("/")

                                            ftp.SetDirectory(remotePath)


                                        End If
                                End Select

                                ' 「/changeble_param/import_files/TC_Log.log」 ⇒ 分割された親ディレクトリ「/changeble_param/import_files/」
                                ftp.Delete(remotePath, entry.Name)

                                Dim nextAction As New ActionEntity()
                                nextAction.Service = Scripts.Service.Data
                                nextAction.Request = entry.Name
                                OnActionExecution(server, nextAction, Nothing)
                            End If
                        End If
                    Next
                End If
            Next

        End Sub

#Region " Common　Day_Z,ZOOM の部分削除 "

        ''' <summary>
        ''' Zooo『DBANK と CF_RAM』以外の削除（例　Tcs/Ctの3本) 
        ''' </summary>
        ''' <param name="args">
        ''' args(1)はFTPクライアント
        ''' </param>
        ''' <remarks></remarks>
        <Attribute.Invoke("truncate_specific_common")> _
        Private Sub TruncateSpecificDataCommon(ByVal args As Object())
            ' Same flag loop as the other truncate actions, using the definition read by Load.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim ftp As IFtpClient = CType(args(1), IFtpClient)
            Dim device As DeviceEntity = Me._command.GetDevice(server.SystemType, server.ServerType)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                'デバイスの定義内にtruncate要素が定義されている.
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim key As String = VALRIVIA.Framework.Attribute.ValueAttribute.GetValueAttribute(CType(truncate, System.Enum)).ToString
                    Dim backup As New ArchiveFileCollection
                    Dim files() As String = device.TruncateCollection.GetEntity(CInt(truncate)).Name.Split(";"c)
                    For Each f In files
                        backup.AddFtpFiles(ftp.Get(f, String.Empty, False))
                    Next

                    For Each entry As ArchiveFileEntry In backup

                        Dim filemapping As FileMappingEntity = GetMappingCollection(key).GetFileMapping(entry.FullName)
                        If filemapping IsNot Nothing Then
                            If (filemapping.FileOperation And FileOperation.Delete) = FileOperation.Delete Then
                                ' 検索パスとファイル名を分割し、ディレクトリ パスを FTP が認識できるように変換.

                                If server.SystemType = SystemTypes.SOLVIMEX_TCSACTUS13 Then
                                    ftp.Delete("/" + entry.DirectoryName.Replace(CStr(System.IO.Path.DirectorySeparatorChar), "/"), entry.Name)
                                Else
                                    ftp.Delete(entry.DirectoryName.Replace(CStr(System.IO.Path.DirectorySeparatorChar), "/"), entry.Name)

                                End If

                                Dim nextAction As New ActionEntity()
                                nextAction.Service = Scripts.Service.Data
                                nextAction.Request = entry.Name
                                OnActionExecution(server, nextAction, Nothing)
                            End If
                        End If
                    Next
                End If

            Next

        End Sub

#End Region

#Region " TCS/CT,Atus13 ZipLogのファイルにおける不要ログファイル除去の為のスキップ処理"

        ''' <summary>
        ''' Zipログファイルのダウンロード回数を抑制する為のスキップ処理（指定したグループActionEntity行＋1）から指定した最初のActionEntity行まで処理を行わないことでダウンロードは行われない.
        ''' </summary>
        ''' <param name="args">
        ''' <para>args(0)はサーバー情報ServerEntity</para>
        ''' <para>args(1)は実行するコマンドActionEntity</para>
        ''' <para>args(2)はcommandに定義したコマンド群ActionCollection</para>
        ''' <para>args(3)には開始位置となる行indexを指定([開始position(index)=int(args(3)) + 1　へ移動　条件が一致しない場合は実行](ExecuteNextScript())</para>
        ''' <para>args(4)には判定対象となる状態のindexを指定</para>
        ''' </param>
        ''' <remarks>Zipログファイル用(各サーバー内のCollection要素数を管理)ユニークな処理</remarks>
        <Attribute.Invoke("skip_collection_download")> _
        Private Sub SkipCollectionDownload(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim currentAction As ActionEntity = CType(args(1), ActionEntity)
            Dim actions As ActionCollection = CType(args(2), ActionCollection)
            Dim index As Integer = CInt(args(3))
            Dim target As Integer = CInt(args(4))
            Dim values() As Object = CType(server.State, Object())
            '各サーバー内に管理用のデータの配列=各サーバー内のCollection要素数
            If values.Length > target + 1 AndAlso DirectCast(values(target), Boolean) Then
                ' With index 4 the blanking starts at action 5 and stops before the Footer, which
                ' still runs.
                Dim offset As Integer = index + 1
                For i As Integer = offset To actions.Count - 1

                    If actions(i).Block = Scripts.Block.Footer Then
                        Exit For
                    Else
                        '指定した最初の行の次の行以降のActionEntityは発動しない
                        actions(i).Identifier = String.Empty
                        actions(i).Service = Nothing

                    End If

                Next
            End If
        End Sub

        'TCS128 バージョンファイル等読み込み (1)

        <Attribute.Invoke("read_download_file")> _
        Private Sub ReadDownloadFile(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim currentAction As ActionEntity = CType(args(1), ActionEntity)

            Dim identifier As String = args(2).ToString '　Bac128等のDefine ファイル判定用

            Dim index As Integer = CInt(args(3))



            ' server.State must hold a List(Of PulseCheckEntity) at index and, for WHM_CH, a
            ' folder name at index + 1.
            Dim values() As Object = CType(server.State, Object())
            ' 例　Bac128のWhm_Change.csv()

            Dim baseModel As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)

            Dim manager As New DefSettingManager()

            manager.Load(baseModel.GetTemplateFullPath)


            ' Select Case True runs the first branch whose test is true; identifiers other than
            ' WHM_CH and WHM_DAILY do nothing beyond loading the template.
            Select Case True

                Case identifier.Equals("WHM_CH", StringComparison.OrdinalIgnoreCase)
                    manager.ReadWhmCh(Me.WorkDirectory, CType(values(index), List(Of PulseCheckEntity)))
                    manager.CopyDefDirectory(Me.WorkDirectory, values(index + 1).ToString)

                Case identifier.Equals("WHM_DAILY", StringComparison.OrdinalIgnoreCase)
                    manager.ReadDailyWhm(Me.WorkDirectory, CType(values(index), List(Of PulseCheckEntity)))

            End Select

        End Sub


#End Region

#Region " 設定ファイルのダウンロードを行います. "

        ''' <summary>
        ''' 設定ファイルのダウンロードを行います.
        ''' </summary>
        ''' <param name="args"></param>
        ''' <remarks></remarks>
        <Attribute.Invoke("settingfile_download")> _
        Private Sub SettingFileDownload(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim mappingKey As String = CStr(args(1))
            ' Creates a folder named "<args(2)>_<yyyyMMddHHmmss>" under WorkDirectory for files
            ' whose mapping has the Move flag and for a copy of the setting file.
            Dim identifier As String = String.Format("{0}_{1:yyyyMMddHHmmss}", CStr(args(2)), System.DateTime.Now)
            Dim files As New List(Of FtpFile)()
            Dim work As String = System.IO.Path.Combine(Me.WorkDirectory, identifier)
            If Not System.IO.Directory.Exists(work) Then
                System.IO.Directory.CreateDirectory(work)
            End If
            For Each arg In args
                If TypeOf arg Is FtpFile() Then
                    files.AddRange(CType(arg, FtpFile()))
                End If
            Next
            Dim archive As New ArchiveFileCollection()
            archive.AddFtpFiles(files.ToArray)
            Dim mappings As FileMappingCollection = GetMappingCollection(mappingKey)
            Dim settingFile As ArchiveFileEntry = Nothing
            ' ExtractDownloadEntry keeps only mapped entries, so mapping is never Nothing in this
            ' loop. It also leaves at most one setting file.
            For Each entry As ArchiveFileEntry In ExtractDownloadEntry(archive, mappings)
                Dim mapping As FileMappingEntity = mappings.GetFileMapping(entry.FullName)
                Dim filePath As String = Path.Combine(Me.WorkDirectory, entry.Name)
                If (mapping.FileOperation And FileOperation.Move) = FileOperation.Move Then filePath = Path.Combine(work, entry.Name)
                Using writer As New FileStream(filePath, FileMode.Create, FileAccess.Write)
                    Using reader As MemoryStream = CType(entry.Stream, MemoryStream)
                        reader.Seek(0, SeekOrigin.Begin)
                        While reader.Length > reader.Position
                            Dim buffer(1023) As Byte
                            Dim readCount As Integer = reader.Read(buffer, 0, buffer.Length)
                            writer.Write(buffer, 0, readCount)
                        End While
                    End Using
                End Using
                If (mapping.FileOperation And FileOperation.Settings) = FileOperation.Settings Then
                    settingFile = entry
                    ' The setting file is also copied into the dated folder. The copy does not
                    ' overwrite, so an entry that was also marked Move, and is already there,
                    ' would throw.
                    System.IO.File.Copy(Path.Combine(Me.WorkDirectory, entry.Name), Path.Combine(work, entry.Name))
                End If
            Next
            ' Stores the setting file name, or an empty string when there is none, and the dated
            ' folder name, for later steps.
            server.SetParameter("SettingFileInfo", If(settingFile Is Nothing, String.Empty, settingFile.Name))
            server.SetParameter("DefFolderName", identifier)
        End Sub


#Region " ダウンロードエントリを抽出します. "

        ''' <summary>
        ''' ダウンロードエントリを抽出します.
        ''' </summary>
        ''' <param name="source"></param>
        ''' <param name="mappings"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ExtractDownloadEntry(ByVal source As ArchiveFileCollection, ByVal mappings As FileMappingCollection) As ArchiveFileCollection
            ' Keeps every mapped entry that is not a setting file. Of the setting files, only the
            ' one with the newest timestamp in its name is kept, and it is added last.
            Dim result As New ArchiveFileCollection()
            Dim settingFile As ArchiveFileEntry = Nothing
            For Each entry As ArchiveFileEntry In source
                '　設定ファイルは最新の1つのみ抽出する
                Dim mapping As FileMappingEntity = mappings.GetFileMapping(entry.FullName)
                If mapping IsNot Nothing Then
                    If (mapping.FileOperation And FileOperation.Settings) <> FileOperation.Settings Then
                        result.Add(entry)
                    Else
                        Dim currentFile As Nullable(Of DateTime) = ExtractDateTime(entry)
                        ' Setting files without a timestamp name are never kept. On equal
                        ' timestamps the later entry replaces the earlier one.
                        If currentFile.HasValue Then
                            If settingFile Is Nothing Then
                                settingFile = entry
                            Else
                                currentFile = ExtractDateTime(settingFile)
                                Dim sourceFile As Nullable(Of DateTime) = ExtractDateTime(entry)
                                settingFile = If(currentFile > sourceFile, settingFile, entry)
                            End If
                        End If
                    End If
                End If
            Next
            If settingFile IsNot Nothing Then
                result.Add(settingFile)
            End If
            Return result
        End Function

        ''' <summary>
        ''' 設定ファイルの更新日時を抽出します.
        ''' </summary>
        ''' <param name="source"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function ExtractDateTime(ByVal source As ArchiveFileEntry) As Nullable(Of DateTime)

            ' The file name without extension must be exactly a yyyyMMddHHmmss timestamp in the
            ' invariant culture. "20240101120000.xml" parses; any other name gives an empty
            ' Nullable.
            Dim result As DateTime = Nothing
            Dim value As String = System.IO.Path.GetFileNameWithoutExtension(source.Name)
            If DateTime.TryParseExact(CStr(System.IO.Path.GetFileNameWithoutExtension(source.Name)), "yyyyMMddHHmmss", CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then
                Return New Nullable(Of DateTime)(result)
            End If
            Return New Nullable(Of DateTime)()
        End Function

#End Region

#End Region

#Region " コピーファイルを作成する場合 "

        ''' <summary>
        ''' コピーファイルを作成する
        ''' </summary>
        ''' <param name="args">0 or 1 or [2]の指定による引数バージョン</param>
        ''' <remarks>Copyファイルのコピーフラグ『create_copyfile』呼び出し元が『モデル』の固定ファイル版</remarks>
        <Attribute.Invoke("create_copyfile_version")> _
        Private Sub CreateCopyFileTargetVersion(ByVal args As Object())

            Dim server As ServerEntity = CType(args(0), ServerEntity)

            ' The target in args(2) is deleted first, and then the validator returns the source
            ' name for the description in args(3). The source is copied over the target from
            ' WorkDirectory and the result reported.
            Dim targetFilePath As String = Path.Combine(WorkDirectory, args(2).ToString)

            Dim description As String = args(3).ToString

            '一度削除する()
            IO.File.Delete(targetFilePath)

            Dim copyRource As String = UploadFileValidator.ValidateCopyFile(server, description)

            '全ての不備が解消した場合
            IO.File.Copy(Path.Combine(WorkDirectory, copyRource), targetFilePath, True)
            OnActionExecution(server, New ActionEntity With _
                        {.Request = String.Format("Created! [CopyBase] {0} / [Destination] {1}", copyRource, targetFilePath)}, Nothing)
        End Sub


#End Region

#End Region

    End Class

End Namespace
