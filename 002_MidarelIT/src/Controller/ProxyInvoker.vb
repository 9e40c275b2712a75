' Runs named script operations against one device, described by a ServerEntity, over FTP and local
' password-protected zip archives; each method tagged with an Invoke name reads a positional
' argument array whose first element is the server entity. The methods fall into families: version
' readers, version and archive checks, backup and restore, truncation, size estimation, upgrade
' comparison and action skipping. They pass results to each other through server parameters such
' as traffic, size, Version_Response, Unnecessary, SameVersion and UpgradeKeys. Load must run
' before any truncate or specific-size operation, because those read the command definition it
' stores in _command. Each backup records the zip it wrote in _recentFileName, and later restore,
' extract, history and trend steps reuse that path.
Imports System.IO
Imports System.Net.NetworkInformation
Imports VALRIVIA.Framework
Imports VALRIVIA.Framework.Attribute
Imports VALRIVIA.Framework.Net
Imports VALRIVIA.Framework.Net.Ftp
Imports VALRIVIA.Framework.Net.Scripts
Imports VALRIVIA.Framework.Security.Cryptography
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.UI.Forms
Imports VALRIVIA.Framework.Util
Imports Midarel.Attribute
Imports Midarel.Common
Imports Midarel.Controller
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.SFC.Connects
Imports Midarel.SFC.Entity
Imports Midarel.IT.Manager
Imports Midarel.Manager
Imports Midarel.Net.Scripts

Namespace Controller
    ''' <summary>
    ''' 代理実行窓口(デバッグ用).
    ''' </summary>
    Public Class ProxyInvoker
        Inherits AbstractInvoker

        ''' <summary>
        ''' Default local directory for zip archives; the restore, confirm and size methods start
        ''' from it and replace it only when the zip keyword resolves elsewhere.
        ''' </summary>
        Private _workDirectory As String

        Public Property WorkDirectory() As String
            Get
                Return _workDirectory
            End Get
            Set(ByVal value As String)
                _workDirectory = value
            End Set
        End Property

        ''' <summary>
        ''' Full local path of the zip written by the most recent BackupManufacture call. The
        ''' ?RECENT option, the restore keyword, ExtractFiles, BackupSettingHistory and
        ''' BackupTrendData all derive a directory or file name from it, so those steps only find a
        ''' file after a backup has run in this instance.
        ''' </summary>
        Private _recentFileName As String

        ''' <summary>
        ''' Location of the command script, fixed once in the constructor and read only by Load.
        ''' </summary>
        Private _path As String

        Public Sub New()
            ' The script path is the application directory joined with the Script application
            ' setting; a relative setting therefore resolves under the application folder.
            _path = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("Script"))
        End Sub

        ''' <summary>
        ''' Fills _command from the script file; the truncate and specific-size operations call
        ''' _command.GetDevice and depend on this having run first.
        ''' </summary>
        Public Overrides Sub Load()
            ' A path ending in .xml, in any letter case, is read as plain XML; any other extension
            ' is treated as an encrypted script that must be decrypted before XML deserialization.
            If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                Dim serializer As New XmlFileSerializer(Of Midarel.Entity.Command)
                _command = serializer.Deserialize(_path)
                Return
            End If
            Using stream As New FileStream(_path, FileMode.Open, FileAccess.Read, FileShare.Read)
                Using bufferStream As New MemoryStream
                    ' The upper bound Length - 1 gives an array of exactly Length bytes, so the
                    ' whole file is read in one call; CInt raises OverflowException for a file
                    ' longer than Integer.MaxValue bytes.
                    Dim buffer As Byte() = New Byte(CInt(stream.Length() - 1)) {}
                    stream.Read(buffer, 0, buffer.Length)
                    Dim manager As New RijndaelManager()
                    ' RijndaelManager writes the plaintext into bufferStream using the key literal
                    ' shown, so bufferStream holds the XML document afterwards.
                    manager.Decrypt(bufferStream, buffer, "SCRIPT_KEY_PLACEHOLDER")
                    ' ToArray copies every decrypted byte regardless of bufferStream's current
                    ' position, and the new MemoryStream starts at position zero, so the
                    ' serializer reads the document from its first byte.
                    Using encStream As New MemoryStream(bufferStream.ToArray())
                        Dim serializer As New XmlFileSerializer(Of Midarel.Entity.Command)
                        _command = serializer.Deserialize(encStream)
                    End Using
                End Using
            End Using
        End Sub

#Region "スクリプト実行メソッド"

        <Invoke("rom_version")> _
        Private Sub AnalyzeRomVersion(ByVal args As Object())
            ' Expects args(0) to be the server and args(1) to be the response text;
            ' SetRomInformation parses that text into the server's ROM fields.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim content As String = CType(args(1), String)
            server.SetRomInformation(content)
        End Sub

        <Invoke("tcs_version")> _
        Private Sub AnalyzeTcsVersion(ByVal args As Object())
            ' Expects args(3) to be a remote directory and args(4) a semicolon-separated list of
            ' version=fileName pairs; a directory entry whose name matches a right-hand side sets
            ' Version to the left-hand side.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim directory As String = CType(args(3), String)
            Dim keys As String() = CType(args(4), String).Split(";")
            ' Lists with the wildcard filter so that every entry in the directory is compared
            ' against every pair.
            Dim list As Listing = client.List("*", directory, True)
            For Each entry As ListEntry In list
                For Each key As String In keys
                    ' Each pair must contain an equals sign, or array(1) raises
                    ' IndexOutOfRangeException. With keys 2.0=app2.exe;1.0=app1.exe and only
                    ' app1.exe present, Version becomes 1.0; if several names match, the last
                    ' match in listing and key order wins.
                    Dim array As String() = key.Split("=")
                    If String.Equals(entry.Name, array(1), StringComparison.InvariantCultureIgnoreCase) Then
                        server.Version = array(0)
                    End If
                Next key
            Next entry
        End Sub

        <Invoke("tcs_ct_version")> _
        Private Sub AnalyzeTcsCtVersion(ByVal args As Object())
            ' Reads versions that earlier steps stored as server parameters: args(3) names the
            ' main parameter, and the optional args(4), args(5) and args(6) name the UI, web and
            ' EM parameters. Each release date sits under the same name followed by _Release, the
            ' key pattern that get_file_timestamp writes.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim directory As String = args(3).ToString()
            ' The main and UI parameters and their _Release companions are converted with ToString
            ' without a null check, so they must already exist on the server, or
            ' NullReferenceException is raised.
            server.Version = server.GetParameter(String.Format("{0}", directory)).ToString()
            ' The Release property is passed ByRef, so it is copied back after the call; text that
            ' fails to parse sets it to DateTime.MinValue.
            DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", directory)).ToString(), server.Release)
            If args.Length >= 5 Then
                Dim uiDirectory As String = args(4).ToString()
                server.UIVersion = server.GetParameter(String.Format("{0}", uiDirectory)).ToString()
                DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", uiDirectory)).ToString(), server.UIRelease)
                ' Each further argument is read only when all earlier ones exist, so the web
                ' version needs at least six arguments and the EM version needs seven.
                If args.Length >= 6 Then
                    Dim webVersionName As String = args(5).ToString()
                    Dim webVerson As Object = server.GetParameter(String.Format("{0}", webVersionName))
                    ' A missing web or EM parameter leaves the existing property untouched; when
                    ' the version is present, its _Release parameter must also be present for the
                    ' ToString call.
                    If webVerson IsNot Nothing Then
                        server.WebVersion = webVerson.ToString()
                        DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", webVersionName)).ToString(), server.WebRelease)
                    End If
                    If args.Length >= 7 Then
                        Dim emVersionName As String = args(6).ToString()
                        Dim emVerson As Object = server.GetParameter(String.Format("{0}", emVersionName))
                        If emVerson IsNot Nothing Then
                            server.EMVersion = emVerson.ToString()
                            DateTime.TryParse(server.GetParameter(String.Format("{0}_Release", emVersionName)).ToString(), server.EMRelease)
                        End If
                    End If
                End If
            End If
        End Sub

        <Invoke("bac_version")> _
        Private Sub AnalyzeBacVersion(ByVal args As Object())
            ' Builds Version from the server type name in lower case. If a parameter keyed by that
            ' same name exists, its lower-cased value is appended: a type named Foo with parameter
            ' Foo = 1.2A gives foo1.2a.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            server.Version = server.ServerType.ToString().ToLowerInvariant()
            ' Release is stamped with the current local time, because no device date is read here.
            server.Release = DateTime.Now

            If server.GetParameter(server.ServerType.ToString()) IsNot Nothing Then
                server.Version = String.Format("{0}{1}", server.Version, server.GetParameter(server.ServerType.ToString()).ToString().ToLowerInvariant())
            End If
        End Sub

        <Invoke("get_file_timestamp")> _
        Private Sub GetFileTimeStamp(ByVal args As Object())
            ' Expects args(3) to be a semicolon-separated list of candidate remote paths, and
            ' args(4) to be the parameter prefix under which the file's date is stored.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim keys As String() = args(3).ToString().Split(";")
            Dim entry As Listing = Nothing
            ' Tries the candidates in order and keeps the first listing that succeeds. A
            ' ProtocolException whose message starts with 550 moves on to the next candidate; any
            ' other protocol error is wrapped in a ScriptException for the action in args(2).
            For Each key As String In keys
                Try
                    entry = client.List(key, True)
                    Exit For
                Catch exp As ProtocolException
                    If Not exp.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                        Throw New ScriptException(CType(args(2), ActionEntity), exp)
                    End If
                End Try
            Next key
            ' When every candidate fails with 550, entry stays Nothing and no parameter is
            ' written. A successful listing is expected to hold at least one entry, because
            ' entry(0) is read.
            If entry IsNot Nothing Then
                Dim timeStamp As Date = Date.Now
                Select Case server.SystemType
                    Case SystemTypes.TouchScreen128
                        ' TouchScreen128 listings show either a time or a year in the last column,
                        ' so a colon in the timestamp selects the month-day-time pattern and its
                        ' absence selects the month-day-year pattern.
                        Dim format As String = If(entry(0).TimeStamp.Contains(":"), "MMM d HH:mm", "MMM d yyyy")
                        DateTime.TryParseExact(entry(0).TimeStamp, format, System.Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None, timeStamp)
                    Case Else
                        ' Other system types are parsed as month-day-two-digit-year followed by a
                        ' twelve-hour time with an AM/PM marker. Because TryParseExact resets its
                        ' output on failure, an unparsable timestamp is stored as
                        ' DateTime.MinValue.
                        DateTime.TryParseExact(entry(0).TimeStamp, "MM-dd-yy hh:mmtt", System.Globalization.DateTimeFormatInfo.InvariantInfo, System.Globalization.DateTimeStyles.None, timeStamp)
                End Select
                ' The key is args(4) followed by _Release, which tcs_ct_version later reads back
                ' with TryParse.
                server.SetParameter(String.Format("{0}_Release", args(4).ToString()), timeStamp)
            End If
        End Sub

#Region "dir=abcdefg/zip"
        ''' <summary>
        ''' 読み込み後のROMバージョン確認、異なる場合エラーとする。
        ''' </summary>
        ''' <param name="args">セットするROMバージョン</param>
        ''' <remarks>Commandファイルにすでに記述があったため、名前重複回避のためConfirm追加</remarks>
        <Invoke("confirm_rom_version")> _
        Private Sub ConfirmRomVersion(ByVal args As Object())
            ' Loads the ROM information from args(1) into the server, then requires the resulting
            ' Version to appear in the PatchManager list; otherwise it throws an
            ' ApplicationException with no message.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim content As String = CType(args(1), String)
            server.SetRomInformation(content)
            Dim manager As New SFC.Manager.PatchManager()
            manager.Load()
            If Not manager.Contains(server.Version) Then
                Throw New ApplicationException()
            End If
        End Sub

        <Invoke("confirm_restore_version")>
        Private Sub ConfirmRestoreVersion(args As Object())
            ' Checks a restore zip from two directions. The zip's version.txt must match the
            ' server's current Version, and the first-lines version header of the remote file
            ' named in args(4) must match the same file inside the zip. Either mismatch throws
            ' with both values in the message.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            '' retore対象のversion情報を取得
            Dim prevVersion As String = String.Empty
            ' Without args(4), both header versions stay empty and the second comparison passes
            ' trivially.
            If args.Length > 4 Then
                Using stream As New IO.MemoryStream
                    client.Get(String.Format("{0}", args(4)), stream)
                    stream.Seek(0, IO.SeekOrigin.Begin)
                    Using reader As New IO.StreamReader(stream)
                        Dim prevTempVersionInfos As New List(Of String)
                        ' The guard Count <= 3 lets lines be added while the count is 0 through 3,
                        ' so at most the first four lines are examined.
                        While Not reader.EndOfStream AndAlso prevTempVersionInfos.Count <= 3
                            prevTempVersionInfos.Add(reader.ReadLine())
                        End While
                        For Each content In prevTempVersionInfos
                            If content.StartsWith(" * ") Then
                                ' The last of those lines that starts with space-asterisk-space
                                ' supplies the version: the marker is removed and the first
                                ' space-separated token kept, so the line ' * 1.2.3 build' yields
                                ' 1.2.3.
                                prevVersion = content.Replace(" * ", "").Split(" ")(0)
                            End If
                        Next
                    End Using
                End Using
            End If

            Dim dir As String = server.RestoreDirectory
            ' args(3) has the form name/password, so backup/abc opens backup.zip in
            ' RestoreDirectory with password abc; text without a slash raises
            ' IndexOutOfRangeException on the password split.
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            Using zip As New ZipStream(IO.Path.Combine(dir, fileName & ".zip"), password)
                ''現在のバージョン情報を取得する
                Dim version As String = String.Empty
                ' A positive result from Read means the entry was found, and BaseStream is then
                ' handed to VersionStream. If version.txt is absent, version stays empty, and any
                ' non-empty server Version fails the ordinal comparison below.
                If zip.Read("version.txt") > 0 Then
                    Dim sysDefault As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Using stream As New VersionStream(zip.BaseStream, sysDefault.GetTemplateFullPath())
                        Dim tempServer As New ServerEntity
                        stream.Read(tempServer)
                        version = tempServer.Version
                    End Using
                End If
                '前回バージョンの確認
                If Not String.Equals(server.Version, version) Then
                    Throw New ApplicationException(String.Format("rom version {0}/{1}", server.Version, version))
                End If

                '' ROMバージョンの取得 - restore対象
                Dim prevZipVersion As String = String.Empty
                ' Substring(1) drops the first character of the remote path, normally its leading
                ' slash, to form the entry name inside the zip; the header is then parsed with the
                ' same four-line, space-asterisk-space rule as above.
                If args.Length > 4 AndAlso zip.Read(String.Format("{0}", args(4)).Substring(1)) > 0 Then
                    Using reader As New IO.StreamReader(zip.BaseStream)
                        Dim prevZipInfos As New List(Of String)
                        While Not reader.EndOfStream AndAlso prevZipInfos.Count <= 3
                            prevZipInfos.Add(reader.ReadLine())
                        End While
                        For Each content In prevZipInfos
                            If content.StartsWith(" * ") Then
                                prevZipVersion = content.Replace(" * ", "").Split(" ")(0)
                            End If
                        Next
                    End Using
                End If
                '比較
                If Not String.Equals(prevVersion, prevZipVersion) Then
                    Throw New ApplicationException(String.Format("rom version {0}/{1}", prevVersion, prevZipVersion))
                End If

            End Using
        End Sub

        <Invoke("confirm_restore_version_exe")> _
         Private Sub ConfirmRestoreVersionExe(ByVal args As Object())
            ' Reads version.txt from the restore zip named by args(3) (name/password) into a fresh
            ' ServerEntity and passes it to VersionValidator with False as the third argument,
            ' where the major variant passes True. A zip without version.txt is validated as an
            ' empty entity.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim dir As String = server.RestoreDirectory
            Dim fileName As String = CType(args(3), String).Split("/"c)(0)
            Dim password As String = CType(args(3), String).Split("/"c)(1)
            Using zip As New ZipStream(IO.Path.Combine(dir, fileName & ".zip"), password)
                Dim zipEntry As New ServerEntity
                If zip.Read("version.txt") > 0 Then
                    Dim sysDefault As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Using stream As New VersionStream(zip.BaseStream, sysDefault.GetTemplateFullPath())
                        stream.Read(zipEntry)
                    End Using
                End If
                VersionValidator.Validate(server, zipEntry, False)
            End Using
        End Sub

        <Invoke("confirm_restore_version_major")> _
        Private Sub ConfirmRestoreVersionMajorOnly(ByVal args As Object())
            ' Same archive reading as confirm_restore_version_exe, but passes True to
            ' VersionValidator and can narrow what is compared.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim dir As String = server.RestoreDirectory
            Dim fileName As String = CType(args(3), String).Split("/"c)(0)
            Dim password As String = CType(args(3), String).Split("/"c)(1)
            Using zip As New ZipStream(IO.Path.Combine(dir, fileName & ".zip"), password)
                Dim zipEntry As New ServerEntity
                If zip.Read("version.txt") > 0 Then
                    Dim sysDefault As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Using stream As New VersionStream(zip.BaseStream, sysDefault.GetTemplateFullPath())
                        stream.Read(zipEntry)
                    End Using
                End If
                ' With the ?MainOnly option in args(4), the UI, web and EM versions read from the
                ' zip are blanked, so only the main version reaches the validator with a value.
                If args.Length > 4 AndAlso args(4).ToString.Equals("?MainOnly", StringComparison.OrdinalIgnoreCase) Then
                    zipEntry.UIVersion = String.Empty
                    zipEntry.WebVersion = String.Empty
                    zipEntry.EMVersion = String.Empty
                End If
                VersionValidator.Validate(server, zipEntry, True)
            End Using
        End Sub

        <Invoke("confirm_main_version")> _
        Private Sub ConfirmMainVersion(ByVal args As Object())
            ' Resolves the zip through TryGetZipFileName, starting from _workDirectory, so the
            ' keywords restore, shipping, system, difference, choice and update are accepted in
            ' the name part of args(3).
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            ' A zip that cannot be found is an error here, with the system type, server type and
            ' resolved file name in the message, whereas the restore-fix variants return silently
            ' in the same case.
            If Not TryGetZipFileName(server, fileName, directory) Then
                Throw New ApplicationException(String.Format("対象ファイルが存在しない。System:{0} / Server:{1} / FileName:{2}", server.SystemType, server.ServerType, fileName))
            End If
            ' fileName already includes its extension after TryGetZipFileName, so no .zip suffix
            ' is appended here, unlike the RestoreDirectory-based checks.
            Using zip As New ZipStream(IO.Path.Combine(directory, fileName), password)
                Dim zipEntry As New ServerEntity
                If zip.Read("version.txt") > 0 Then
                    Dim sysDefault As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Using stream As New VersionStream(zip.BaseStream, sysDefault.GetTemplateFullPath())
                        stream.Read(zipEntry)
                    End Using
                End If
                VersionValidator.Validate(server, zipEntry, True)
            End Using
        End Sub

        <Invoke("confirm_zip_version")> _
        Private Sub ConfirmTargetZipVersion(ByVal args As Object())
            ' Checks the versions recorded inside the resolved zip, not the device's own versions,
            ' against the SoftwareVersion from the server's SystemDefault parameter, with an empty
            ' third argument to ValidateRomAndWeb.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/"c)(0)
            Dim password As String = CType(args(3), String).Split("/"c)(1)
            If Not TryGetZipFileName(server, fileName, directory) Then
                Throw New ApplicationException(String.Format("対象ファイルが存在しない。System:{0} / Server:{1} / FileName:{2}", server.SystemType, server.ServerType, fileName))
            End If
            Using zip As New ZipStream(IO.Path.Combine(directory, fileName), password)
                ' SystemDefault is fetched before the version.txt check because the validator call
                ' below needs it even when the zip carries no version file.
                Dim sysDefault As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                Dim zipEntry As New ServerEntity
                If zip.Read("version.txt") > 0 Then
                    Using stream As New VersionStream(zip.BaseStream, sysDefault.GetTemplateFullPath())
                        stream.Read(zipEntry)
                    End Using
                End If
                UploadVersionValidator.ValidateRomAndWeb(zipEntry, sysDefault.SoftwareVersion, String.Empty)
            End Using
        End Sub

        <Invoke("confirm_target_server_version")> _
        Private Sub ConfirmTargetServerVersion(ByVal args As Object())
            ' Validates the versions already held on the server entity against the SystemDefault
            ' SoftwareVersion; no FTP traffic or archive is involved.
            Dim target As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim [default] As SystemModelDefault = CType(target.GetParameter("SystemDefault"), SystemModelDefault)
            UploadVersionValidator.Validate(target, [default].SoftwareVersion, True)
        End Sub

        <Invoke("confirm_target_server_version_multi")> _
        Private Sub ConfirmTargetServerVersionMulti(ByVal args As Object())
            ' Same source of versions as confirm_target_server_version, but routed through
            ' ValidateMultiVersion.
            Dim target As ServerEntity = CType(args(0), ServerEntity)
            Dim [default] As SystemModelDefault = CType(target.GetParameter("SystemDefault"), SystemModelDefault)
            UploadVersionValidator.ValidateMultiVersion(target, [default].SoftwareVersion, True)
        End Sub

        <Invoke("confirm_target_server_each_version")> _
        Private Sub ConfirmTargetServerEachVersion(ByVal args As Object())
            ' Validates the server's ROM and web versions against the SystemDefault
            ' SoftwareVersion, with an empty third argument.
            Dim target As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim [default] As SystemModelDefault = CType(target.GetParameter("SystemDefault"), SystemModelDefault)
            UploadVersionValidator.ValidateRomAndWeb(target, [default].SoftwareVersion, String.Empty)
        End Sub

#End Region

        <Invoke("backup_manufacture")> _
        Private Sub BackupManufacture(ByVal args As Object())
            ' Expects args(1) as dateFormat/password, args(2) as the file-mapping identifier and
            ' args(3) as a directory option. Every later argument that is an FtpFile array is
            ' treated as already-downloaded files to pack; backup_manufacture_skipdir builds its
            ' argument list in exactly this shape.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' The part before the slash is a DateTime format applied to the current time, so
            ' yyyyMMddHHmmss produces a fourteen-digit name followed by .zip.
            Dim fileName As String = Date.Now.ToString(CType(args(1), String).Split("/"c)(0)) & ".zip"
            Dim password As String = CType(args(1), String).Split("/"c)(1)
            Dim identifier As String = CType(args(2), String)
            Dim files As New List(Of FtpFile)
            Dim mappings As FileMappingCollection = GetMappingCollection(identifier)

            Dim total As Decimal = 0
            ' Cancellation is checked once before scanning and again for every file, so a cancel
            ' request stops the backup between files with an ActionCancelException.
            ConfirmCancel(server, Nothing)
            For Each arg In args
                If TypeOf arg Is FtpFile() Then
                    For Each file As FtpFile In CType(arg, FtpFile())
                        ConfirmCancel(server, Nothing)
                        ' Every file is packed, but only files whose mapping includes the Download
                        ' flag add to the traffic total and are reported as actions.
                        files.Add(file)
                        Dim mapping As FileMappingEntity = mappings.GetFileMapping(file.RemoteFileName)
                        If mapping IsNot Nothing AndAlso ((mapping.FileOperation And FileOperation.Download) = FileOperation.Download) Then
                            total += file.Count
                            MyBase.OnActionExecution(server, New ActionEntity With {.Request = file.RemoteFileName}, Nothing)
                        End If
                    Next file
                End If
            Next arg
            ' The summed byte count is stored as traffic before SendTraffic is raised, so
            ' listeners read the value for this backup.
            Server.SetParameter("traffic", total)
            OnStatusChanged(StatusChangeType.SendTraffic, Server)

            Dim manager As New ManufactureManager With {.WorkDirectory = _workDirectory, .ZipFileName = fileName, .Password = password, .Server = server}
            manager.Load(identifier)
            Dim zipDirectory As String = CType(args(3), String)
            ' ?AVOIDANCE redirects the zip into a backup folder under the all-users application
            ' data path, then the server name, then a yyyyMMddHHmmss timestamp folder, which is
            ' created if missing; the zip name is kept.
            If String.Equals(zipDirectory, "?AVOIDANCE", StringComparison.InvariantCultureIgnoreCase) Then
                Dim targetDir As New Text.StringBuilder()
                targetDir.AppendFormat("{0}\backup\", VALRIVIA.Framework.Util.AppUtils.GetAllUsersAppDataPath())
                targetDir.Append(server.Name)
                targetDir.Append("\")
                targetDir.Append(DateTime.Now.ToString("yyyyMMddHHmmss"))
                manager.WorkDirectory = targetDir.ToString()
                If Not Directory.Exists(manager.WorkDirectory) Then
                    Directory.CreateDirectory(manager.WorkDirectory)
                End If
            ElseIf String.Equals(zipDirectory, "?RECENT", StringComparison.InvariantCultureIgnoreCase) Then
                manager.WorkDirectory = IO.Path.GetDirectoryName(_recentFileName)
                manager.ZipFileName = IO.Path.GetFileName(_recentFileName)
            End If
            ' With no FtpFile arrays among the arguments, the parameterless Backup overload runs;
            ' otherwise the collected files are passed in.
            If files.Count = 0 Then
                manager.Backup()
            Else
                manager.Backup(files.ToArray())
            End If
            ' Recorded only after Backup returns, so a failed backup leaves the previous path in
            ' place for later restore and extract steps.
            _recentFileName = IO.Path.Combine(manager.WorkDirectory, manager.ZipFileName)
        End Sub

        <Invoke("restore_manufacture")> _
        Private Sub RestoreManufacture(ByVal args As Object())
            ' Expects args(3) as name/password and args(4) as the mapping identifier; the name
            ' part may be a keyword that redirects to another zip.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            ' zipファイルの場所を解決する
            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            Dim identifier As String = CType(args(4), String)


            ' restore means the last backup zip. shipping means the zip that VersionManager lists
            ' for the server's system type and Version, relative to the application path. choice
            ' means backup.zip and update means versionup.zip in RestoreDirectory. Any other name
            ' gets .zip appended in _workDirectory.
            If String.Equals(fileName, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = IO.Path.GetFileName(_recentFileName)
                directory = IO.Path.GetDirectoryName(_recentFileName)
            ElseIf String.Equals(fileName, "shipping", StringComparison.InvariantCultureIgnoreCase) Then
                Dim versionManager As New VersionManager
                versionManager.Load()
                Dim version As VersionEntity = versionManager.GetVersion(server.SystemType, server.Version)
                ' When no shipping entry exists, fileName stays the literal keyword without an
                ' extension and directory stays _workDirectory; no existence check is made before
                ' Restore.
                If version IsNot Nothing Then
                    Dim versionPath As String = IO.Path.Combine(AppUtils.GetAppPath(), version.Path)
                    fileName = IO.Path.GetFileName(versionPath)
                    directory = IO.Path.GetDirectoryName(versionPath)
                End If
            ElseIf String.Equals(fileName, "choice", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = "backup.zip"
                directory = server.RestoreDirectory
            ElseIf String.Equals(fileName, "update", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = "versionup.zip"
                directory = server.RestoreDirectory
            Else
                fileName = String.Concat(fileName, ".zip")
            End If

            Dim manager As New ManufactureManager With {.WorkDirectory = directory, .ZipFileName = fileName, .Password = password, .Server = server}
            manager.Load(identifier)
            ' Restore returns the archive entries to upload; each is sent to the device in turn
            ' and its byte count summed into traffic.
            Dim archives As ArchiveFileCollection = manager.Restore()
            Dim traffic As Decimal = 0
            Dim makeDirectoryHistory As String = String.Empty
            For Each archive As ArchiveFileEntry In archives
                OnProcessStateChange(Control.ProcessState.Executing, archive.Name)
                ' The last created directory is remembered, so MakeDirectoryRecursively runs only
                ' when the directory changes between consecutive entries rather than once per
                ' file.
                If Not String.Equals(makeDirectoryHistory, archive.DirectoryName) Then
                    ' Local separators become forward slashes under a leading slash, so the entry
                    ' directory a\b is created remotely as /a/b.
                    Dim makeDirectoryName As String = "/" & archive.DirectoryName.Replace(System.IO.Path.DirectorySeparatorChar, "/")
                    FtpClientHelper.MakeDirectoryRecursively(client, makeDirectoryName)
                    makeDirectoryHistory = archive.DirectoryName
                End If
                Dim file As FtpFile = Nothing
                Select Case server.SystemType
                    ' For ROM, TCS and TouchScreen, zero-length entries are not uploaded; a
                    ' placeholder FtpFile stands in so that file.Count can still be added.
                    ' TouchScreen128 falls to Case Else here, while the fix and child variants
                    ' include it in this group.
                    Case SystemTypes.ROM, SystemTypes.TCS, SystemTypes.TouchScreen
                        file = If(archive.Length > 0, client.Put(archive.Stream, archive.FullName), _
                                  New FtpFile(Nothing, Nothing))
                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI, SystemTypes.BACnet, SystemTypes.Chiller, SystemTypes.TEW
                        ' These system types receive an absolute remote path, formed by prefixing
                        ' the entry's full name with a slash.
                        file = client.Put(archive.Stream, "/" & archive.FullName)
                    Case Else
                        file = client.Put(archive.Stream, archive.FullName)
                End Select
                traffic = traffic + file.Count
                MyBase.OnActionExecution(server, New ActionEntity With {.Request = archive.FullName}, Nothing)
            Next archive
            Server.SetParameter("traffic", traffic)
            OnStatusChanged(StatusChangeType.SendTraffic, Server)
            ' Clearing the name with an empty string ends the per-file progress display after the
            ' last upload.
            OnProcessStateChange(Control.ProcessState.Executing, String.Empty)
        End Sub

        <Invoke("restore_specific_data")>
        Private Sub RestoreSpecificData(ByVal args As Object())
            ' Runs one RestoreManufacture per flagged truncate group, passing args(0) through
            ' args(3) unchanged and the group's Value attribute as the identifier in the fifth
            ' slot.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                ' The None member is excluded explicitly because (x And 0) = 0 is always true.
                ' Combined enum members also match when all their bits are set.
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim identifier As String = ValueAttribute.GetValueAttribute(truncate).ToString()
                    RestoreManufacture(New Object() {args(0), args(1), args(2), args(3), identifier})
                End If
            Next
        End Sub

        <Invoke("truncate_specific_data")>
        Private Sub TruncateSpecificData(ByVal args As Object())
            ' Deletes device data for each truncate group flagged on the server. The command
            ' definition for the server's system and server type supplies, per group, a
            ' semicolon-separated list of remote targets. Requires Load to have filled _command.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim deviceEntity As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim identifier As String = ValueAttribute.GetValueAttribute(truncate).ToString()
                    ' A flagged group with no truncate definition for this device is skipped
                    ' without error.
                    Dim truncateEntity As TruncateEntity = deviceEntity.TruncateCollection.GetEntity(truncate)
                    If truncateEntity Is Nothing Then
                        Continue For
                    End If
                    Dim deleteEntries As New List(Of ListEntry)
                    For Each target As String In truncateEntity.Name.Split(";"c)
                        Dim includeFiles As Boolean = False
                        ' A trailing asterisk allows directory entries under the target to be
                        ' deleted; without it, only non-directory entries are collected. Replace
                        ' removes every asterisk, not only the last one.
                        If target.EndsWith("*") Then
                            target = target.Replace("*", String.Empty)
                            includeFiles = True
                        End If
                        Dim filter As String = String.Empty
                        ' TCS and TouchScreen list with a wildcard filter, the two TSC128 types
                        ' change into the target before listing, and every other type lists with
                        ' an empty filter.
                        Select Case server.SystemType
                            Case SystemTypes.TCS, SystemTypes.TouchScreen
                                filter = "*"
                            Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                                client.SetDirectory(target)
                        End Select
                        Dim listing As Listing = client.List(filter, target, True)
                        For Each entry As ListEntry In listing
                            ' Skips empty names and names made only of dots, such as the . and ..
                            ' entries, so the parent and current directory are never deleted.
                            If Not String.IsNullOrEmpty(entry.Name) AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                                If Not (entry.Type = EntryType.Directory AndAlso Not includeFiles) Then
                                    deleteEntries.Add(entry)
                                End If
                            End If
                        Next entry
                    Next target
                    Dim total As Decimal = 0
                    For Each entry As ListEntry In deleteEntries
                        ' The mapping for the group's identifier is looked up with path/name as
                        ' key, and only entries whose mapping includes the Delete flag are
                        ' removed; unmapped entries are left in place. GetMappingCollection
                        ' reloads the mapping file on every entry.
                        Dim mapping As FileMappingEntity = GetMappingCollection(identifier).GetFileMapping(String.Format("{0}/{1}", (entry.Path), (entry.Name)))
                        If mapping Is Nothing OrElse ((mapping.FileOperation And FileOperation.Delete) <> FileOperation.Delete) Then
                            Continue For
                        End If

                        Dim contents As String = entry.Path.Replace(System.IO.Path.DirectorySeparatorChar, "/")
                        Select Case server.SystemType
                            Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                                ' For TSC128 types, a path without a leading slash is made
                                ' absolute and the client moves to the root and then into it
                                ' before deleting; paths that already start with a slash are used
                                ' as they are.
                                If Not contents.StartsWith("/") Then
                                    contents = "/" & contents
                                    client.SetDirectory("/")
                                    client.SetDirectory(contents)
                                End If
                        End Select

                        Select Case entry.Type
                            Case EntryType.File
                                Dim deleteFile As FtpFile = client.Delete(contents, entry.Name)
                                total = total + deleteFile.Count
                            Case EntryType.Directory
                                Select Case server.SystemType
                                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                                        client.SetDirectory(contents & entry.Name)
                                End Select
                                ' A directory is emptied by the recursive Delete overload, its
                                ' byte counts are summed, the TSC128 client is moved back to the
                                ' parent, and only then is RemoveDir sent for the now-empty
                                ' directory.
                                Dim deleteFiles As FtpFile() = client.Delete(contents & entry.Name, "", True, True)
                                For Each deleteFile As FtpFile In deleteFiles
                                    total = total + deleteFile.Count
                                Next deleteFile
                                Select Case server.SystemType
                                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                                        client.SetDirectory(contents)
                                End Select
                                client.Invoke(FtpCommand.RemoveDir, contents & entry.Name)
                        End Select
                        Dim action As New ActionEntity
                        action.Service = VALRIVIA.Framework.Net.Scripts.Service.Delete
                        action.Request = entry.Name
                        MyBase.OnActionExecution(server, action, Nothing)
                    Next entry
                    ' traffic is overwritten and SendTraffic raised once per truncate group, so
                    ' each status event carries only that group's total.
                    Server.SetParameter("traffic", total)
                    OnStatusChanged(StatusChangeType.SendTraffic, Server)
                End If
            Next
        End Sub

        <Invoke("extract_files")> _
        Private Sub ExtractFiles(ByVal args As Object())
            ' Extracts the most recent backup zip with the password from the part after the slash
            ' in args(3) and the mapping identifier in args(4); it depends on a backup having set
            ' _recentFileName first.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim password As String = CType(args(3), String).Split("/"c)(1)
            Dim identifier As String = CType(args(4), String)

            Dim manager As New ManufactureManager With {.WorkDirectory = IO.Path.GetDirectoryName(_recentFileName), .ZipFileName = IO.Path.GetFileName(_recentFileName), .Password = password, .Server = server}
            manager.Load(identifier)
            manager.Extract()
        End Sub

        <Invoke("backup_manufacture_skipdir")>
        Private Sub BackupManufactureDirectorySkip(ByVal args As Object())
            ' Fixed to True, so the SKIP option in the request alone decides whether failing
            ' directories are skipped.
            Dim useExceptionSkip As Boolean = True
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim currentOwner As ActionEntity = CType(args(2), ActionEntity)
            ' The owning action's Request is split into fields: field 1 holds the
            ' semicolon-separated targets, fields 3 to 5 become BackupManufacture's
            ' dateFormat/password, identifier and directory option, and field 6 may be SKIP.
            Dim contents As String() = Midarel.Common.Util.StringUtils.SplitData(currentOwner.Request)
            Dim list As New List(Of Object) From {server, contents(3), contents(4), contents(5)}
            Dim targets As String() = contents(1).Split(";"c)

            ' リモートフォルダとパスパターンのリストを作成します.
            Dim remotes As New List(Of String)
            Dim patterns As New List(Of String)
            For Each target As String In targets
                Dim targetDir As String = target.Substring(target.IndexOf("/"c), target.LastIndexOf("/"c) - target.IndexOf("/"c) + 1)
                remotes.Add(targetDir)
                If target.IndexOf("*"c) > -1 AndAlso target.IndexOf("*"c) <> target.Length - 1 Then
                    patterns.Add(target.Substring(target.IndexOf("*"c)))
                Else
                    patterns.Add(String.Empty)
                End If
            Next target

            'レスポンスコード550のターゲットを飛ばす.
            Dim log As New LogCollection()
            Dim noFileDirectories As New List(Of String)
            For index As Integer = 0 To remotes.Count - 1
                ' For the TSC128 types the client first changes into the directory, and any reply
                ' other than 250 skips it silently, with no skip log entry and no empty-directory
                ' record.
                If server.SystemType = SystemTypes.TSC128_AFC _
                    OrElse server.SystemType = SystemTypes.TSC128_FACP _
                    OrElse server.SystemType = SystemTypes.TSC128_RTI Then
                    Dim response = client.Invoke(FtpCommand.ChangeDir, remotes(index), False)
                    If response.Response.Code <> 250 Then
                        Continue For
                    End If
                End If

                Try
                    ' The downloaded array is appended to the argument list that BackupManufacture
                    ' scans for FtpFile arrays; a directory that yields no files is remembered so
                    ' it can be recorded in the zip as empty.
                    Dim files As FtpFile() = client.Get(remotes(index), patterns(index), False)
                    list.Add(files)
                    If files.Length = 0 Then
                        noFileDirectories.Add(remotes(index))
                    End If
                Catch exp As ProtocolException
                    ' With SKIP in field 6, a protocol failure is logged for the skip file,
                    ' reported, and the directory is dropped; without it, the exception propagates
                    ' and the backup stops.
                    If useExceptionSkip AndAlso String.Equals("SKIP", contents(6), StringComparison.OrdinalIgnoreCase) Then
                        log.Add(New LogEntity() With {.FileName = remotes(index)})
                        OnActionExecution(server, New ActionEntity With {.Request = String.Format("SKIP DIRECTORY : {0} [{1}]", remotes(index), exp.Message)}, Nothing)
                        Continue For
                    Else
                        Throw
                    End If
                End Try

                ' Reports each completed directory on a clone of the owning action whose request
                ' shows the directory and pattern.
                Dim action As ActionEntity = currentOwner.Clone
                action.Request = String.Format("{0} {1}", remotes(index), patterns(index))
                OnActionExecution(server, action, Nothing)
            Next index

            ' BackupManufacture writes the zip and sets _recentFileName, which the manager created
            ' below relies on to reopen the same archive.
            BackupManufacture(list.ToArray)
            ' サーバ毎の圧縮には, バックアップ対象にしたディレクトリ情報をスキップログに記録
            Dim manager As New ManufactureManager With {.WorkDirectory = IO.Path.GetDirectoryName(_recentFileName), .ZipFileName = IO.Path.GetFileName(_recentFileName), .Password = contents(3).Split("/"c)(1), .Server = server}
            manager.AddSkipTxt(log)
            manager.AddEmptyDirectory(noFileDirectories)
        End Sub

        <Invoke("restore_manufacture_fix")> _
        Private Sub RestoreManufactureFix(ByVal args As Object())
            ' Like restore_manufacture, but the zip is resolved by TryGetZipFileName, so the
            ' system and difference keywords are accepted, and a missing zip ends the step
            ' silently.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)


            ' zipファイルの場所を解決する
            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            Dim identifier As String = CType(args(4), String)
            If Not TryGetZipFileName(server, fileName, directory) Then
                Return
            End If

            Dim manager As New ManufactureManager With {.WorkDirectory = directory, .ZipFileName = fileName, .Password = password, .Server = server}
            manager.Load(identifier)
            ' args(5) holds one option: ?MainOnly limits the manager's version check to the main
            ' version, and ?UseSystemDefault makes it check versions against the system default;
            ' only one can be given at a time.
            If args.Length > 5 AndAlso args(5).ToString.Equals("?MainOnly", StringComparison.OrdinalIgnoreCase) Then
                manager.ValidateMainVersionOnly = True
            End If
            If args.Length > 5 AndAlso args(5).ToString.Equals("?UseSystemDefault", StringComparison.OrdinalIgnoreCase) Then
                manager.UseSystemDefaultCheckVersion = True
            End If
            Dim archives As ArchiveFileCollection = manager.Restore()
            Dim traffic As Decimal = 0
            Dim makeDirectoryHistory As String = String.Empty
            For Each archive As ArchiveFileEntry In archives
                OnProcessStateChange(Control.ProcessState.Executing, archive.Name)
                If Not String.Equals(makeDirectoryHistory, archive.DirectoryName) Then
                    ' Unlike restore_manufacture, no leading slash is prefixed, so the directory
                    ' is created relative to the client's current location.
                    Dim makeDirectoryName As String = archive.DirectoryName.Replace(System.IO.Path.DirectorySeparatorChar, "/")
                    FtpClientHelper.MakeDirectoryRecursively(client, makeDirectoryName)
                    makeDirectoryHistory = archive.DirectoryName
                End If
                Dim file As FtpFile = Nothing
                Select Case server.SystemType
                    Case SystemTypes.ROM, SystemTypes.TCS, SystemTypes.TouchScreen, SystemTypes.TouchScreen128
                        file = If(archive.Length > 0, client.Put(archive.Stream, archive.FullName), _
                                  New FtpFile(Nothing, Nothing))
                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI, SystemTypes.BACnet, SystemTypes.Chiller, SystemTypes.TEW
                        file = client.Put(archive.Stream, "/" & archive.FullName)
                    Case Else
                        file = client.Put(archive.Stream, archive.FullName)
                End Select
                traffic = traffic + file.Count
                MyBase.OnActionExecution(server, New ActionEntity With {.Request = archive.FullName}, Nothing)
            Next archive
            Server.SetParameter("traffic", traffic)
            OnStatusChanged(StatusChangeType.SendTraffic, Server)
            OnProcessStateChange(Control.ProcessState.Executing, String.Empty)
        End Sub

        <Invoke("restore_manufacture_child")>
        Private Sub RestoreManufactureWithChildren(ByVal args As Object())
            ' Expects args(5) to exist; CHILD, in any case, calls RestoreWithChildren, and any
            ' other value performs a normal Restore. The upload loop matches
            ' restore_manufacture_fix.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)


            ' zipファイルの場所を解決する
            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            Dim identifier As String = CType(args(4), String)
            Dim restoreType As String = CType(args(5), String)
            If Not TryGetZipFileName(server, fileName, directory) Then
                Return
            End If

            Dim manager As New ManufactureManager With {.WorkDirectory = directory, .ZipFileName = fileName, .Password = password, .Server = server}
            manager.Load(identifier)
            Dim archives As ArchiveFileCollection
            If restoreType.Equals("CHILD", StringComparison.OrdinalIgnoreCase) Then
                archives = manager.RestoreWithChildren()
            Else
                archives = manager.Restore()
            End If
            Dim traffic As Decimal = 0
            Dim makeDirectoryHistory As String = String.Empty
            For Each archive As ArchiveFileEntry In archives
                OnProcessStateChange(Control.ProcessState.Executing, archive.Name)
                If Not String.Equals(makeDirectoryHistory, archive.DirectoryName) Then
                    Dim makeDirectoryName As String = archive.DirectoryName.Replace(System.IO.Path.DirectorySeparatorChar, "/")
                    FtpClientHelper.MakeDirectoryRecursively(client, makeDirectoryName)
                    makeDirectoryHistory = archive.DirectoryName
                End If
                Dim file As FtpFile = Nothing
                Select Case server.SystemType
                    Case SystemTypes.ROM, SystemTypes.TCS, SystemTypes.TouchScreen, SystemTypes.TouchScreen128
                        file = If(archive.Length > 0, client.Put(archive.Stream, archive.FullName), _
                                  New FtpFile(Nothing, Nothing))
                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI, SystemTypes.BACnet, SystemTypes.Chiller, SystemTypes.TEW
                        file = client.Put(archive.Stream, "/" & archive.FullName)
                    Case Else
                        file = client.Put(archive.Stream, archive.FullName)
                End Select
                traffic = traffic + file.Count
                MyBase.OnActionExecution(server, New ActionEntity With {.Request = archive.FullName}, Nothing)
            Next archive
            Server.SetParameter("traffic", traffic)
            OnStatusChanged(StatusChangeType.SendTraffic, Server)
            OnProcessStateChange(Control.ProcessState.Executing, String.Empty)
        End Sub

        <Invoke("restore_specific_data_fix")>
        Private Sub RestoreSpecificDataFix(ByVal args As Object())
            ' Runs restore_manufacture_fix once per flagged truncate group; args(4) is moved to
            ' the sixth slot so that it acts as the ?MainOnly or ?UseSystemDefault option, and
            ' args(4) must therefore exist.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim identifier As String = ValueAttribute.GetValueAttribute(truncate).ToString()
                    RestoreManufactureFix(New Object() {args(0), args(1), args(2), args(3), identifier, args(4)})
                End If
            Next
        End Sub

        <Invoke("restore_notexist_data")>
        Private Sub RestoreNotExistData(ByVal args As Object())
            ' Uploads only archive entries that are absent on the device: each entry is looked up
            ' remotely by name before anything is sent. No traffic parameter is stored by this
            ' step.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            Dim identifier As String = CType(args(4), String)
            If Not TryGetZipFileName(server, fileName, directory) Then
                Return
            End If

            Dim manager As New ManufactureManager With {.WorkDirectory = directory, .ZipFileName = fileName, .Password = password, .Server = server}
            manager.Load(identifier)
            If args.Length > 5 AndAlso args(5).ToString.Equals("?MainOnly", StringComparison.OrdinalIgnoreCase) Then
                manager.ValidateMainVersionOnly = True
            End If

            Dim archives As ArchiveFileCollection = manager.CheckExistRestore()
            Dim makeDirectoryHistory As String = String.Empty
            For Each archive As ArchiveFileEntry In archives
                ' The remote lookup directory is given a trailing backslash when missing, so the
                ' entry directory a becomes a\ before listing.
                Dim fileRelativePath As String = If(archive.DirectoryName.EndsWith("\"), archive.DirectoryName, String.Format("{0}\", archive.DirectoryName))
                ' Any listing hit for the file name counts as present and skips the upload,
                ' regardless of size or date.
                If client.List(archive.Name, fileRelativePath, False).Count > 0 Then
                    Continue For
                End If

                OnProcessStateChange(Control.ProcessState.Executing, archive.Name)
                If Not String.Equals(makeDirectoryHistory, archive.DirectoryName) Then
                    Dim makeDirectoryName As String = "/" & archive.DirectoryName.Replace(System.IO.Path.DirectorySeparatorChar, "/")
                    FtpClientHelper.MakeDirectoryRecursively(client, makeDirectoryName)
                    makeDirectoryHistory = archive.DirectoryName
                End If
                Select Case server.SystemType
                    Case SystemTypes.ROM, SystemTypes.TCS, SystemTypes.TouchScreen, SystemTypes.TouchScreen128
                        If archive.Length > 0 Then
                            client.Put(archive.Stream, archive.FullName)
                        Else
                            Dim file As FtpFile = New FtpFile(Nothing, Nothing)
                        End If
                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI, SystemTypes.BACnet, SystemTypes.Chiller, SystemTypes.TEW
                        client.Put(archive.Stream, "/" & archive.FullName)
                    Case Else
                        client.Put(archive.Stream, archive.FullName)
                End Select
                MyBase.OnActionExecution(server, New ActionEntity With {.Request = archive.FullName}, Nothing)
            Next archive
            OnProcessStateChange(Control.ProcessState.Executing, String.Empty)
        End Sub

        <Invoke("truncate_specific_data_skipdir")>
        Private Sub TruncateSpecificDataDirectorySkip(ByVal args As Object())
            ' Fixed to True, so the comparison below holds exactly when option2 is SKIP.
            Dim useExceptionSkip As Boolean = True
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            ' args(4) is optional; when absent, option2 is empty and listing failures propagate.
            Dim option2 As String = If(args.Length > 4, args(4).ToString(), String.Empty)
            Dim deviceEntity As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim identifier As String = ValueAttribute.GetValueAttribute(truncate).ToString()
                    Dim truncateEntity As TruncateEntity = deviceEntity.TruncateCollection.GetEntity(truncate)
                    If truncateEntity Is Nothing Then
                        Continue For
                    End If
                    Dim deleteEntries As New List(Of ListEntry)
                    For Each target As String In truncateEntity.Name.Split(";"c)
                        Dim includeFiles As Boolean = False
                        If target.EndsWith("*") Then
                            target = target.Replace("*", String.Empty)
                            includeFiles = True
                        End If
                        Dim filter As String = String.Empty
                        Select Case server.SystemType
                            Case SystemTypes.TCS, SystemTypes.TouchScreen
                                ' Here the wildcard filter applies only to CTServer servers of the
                                ' TCS and TouchScreen systems; other servers of those systems list
                                ' with an empty filter.
                                Select Case server.ServerType
                                    Case ServerTypes.CTServer
                                        filter = "*"
                                End Select
                            Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                                client.SetDirectory(target)
                        End Select
                        Dim listing As Listing = Nothing
                        Try
                            listing = client.List(filter, target, True)
                        Catch exp As ProtocolException
                            ' Because useExceptionSkip is True, this equality test is True only
                            ' for SKIP; the target is then reported and skipped, and otherwise the
                            ' protocol exception is rethrown.
                            If useExceptionSkip = String.Equals("SKIP", option2, StringComparison.OrdinalIgnoreCase) Then
                                MyBase.OnActionExecution(server, New ActionEntity With {.Request = String.Format("SKIP DIRECTORY : {0} [{1}]", target, exp.Message)}, Nothing)
                                Continue For
                            Else
                                Throw
                            End If
                        End Try
                        For Each entry As ListEntry In listing
                            If Not String.IsNullOrEmpty(entry.Name) AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                                If Not (entry.Type = EntryType.Directory AndAlso Not includeFiles) Then
                                    deleteEntries.Add(entry)
                                End If
                            End If
                        Next entry
                    Next target
                    Dim total As Decimal = 0
                    For Each entry As ListEntry In deleteEntries
                        Dim mapping As FileMappingEntity = GetMappingCollection(identifier).GetFileMapping(String.Format("{0}/{1}", entry.Path, entry.Name))
                        If mapping Is Nothing OrElse ((mapping.FileOperation And FileOperation.Delete) <> FileOperation.Delete) Then
                            Continue For
                        End If

                        Dim contents As String = entry.Path.Replace(System.IO.Path.DirectorySeparatorChar, "/")
                        Select Case server.SystemType
                            Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                                If Not contents.StartsWith("/") Then
                                    contents = String.Concat("/", contents)
                                    client.SetDirectory("/")
                                    client.SetDirectory(contents)
                                End If
                        End Select

                        Select Case entry.Type
                            Case EntryType.File
                                Dim deleteFile As FtpFile = client.Delete(contents, entry.Name)
                                total = total + deleteFile.Count
                            Case EntryType.Directory
                                ' Directories are removed by RemoveAllSubDirectory, which deletes
                                ' and reports each nested item itself before removing the
                                ' directory.
                                total = total + RemoveAllSubDirectory(server, client, String.Format("{0}{1}", contents, entry.Name))
                        End Select
                        Dim action As New ActionEntity With {.Service = VALRIVIA.Framework.Net.Scripts.Service.Delete, .Request = entry.Name}
                        MyBase.OnActionExecution(server, action, Nothing)
                    Next entry
                    server.SetParameter("traffic", total)
                    OnStatusChanged(StatusChangeType.SendTraffic, server)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Empties and removes one remote directory depth-first and returns the sum of FtpFile
        ''' counts for the files deleted; recursion depth equals the directory nesting depth.
        ''' </summary>
        Private Function RemoveAllSubDirectory(ByVal server As ServerEntity, ByVal ftp As IFtpClient, ByVal targetPath As String) As Decimal
            ' A trailing slash is ensured so that child paths can be built by simple
            ' concatenation, turning /a/b into /a/b/ before listing.
            Dim targetPathWithSeparator As String = If(targetPath.EndsWith("/", StringComparison.OrdinalIgnoreCase), targetPath, String.Format("{0}/", targetPath))
            Dim total As Decimal = 0
            Dim filter As String = String.Empty
            Select Case server.SystemType
                Case SystemTypes.TCS, SystemTypes.TouchScreen
                    Select Case server.ServerType
                        Case ServerTypes.CTServer
                            filter = "*"
                    End Select
                Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                    ftp.SetDirectory(targetPathWithSeparator)
            End Select

            Dim listing As Listing = ftp.List(filter, targetPathWithSeparator, True)
            For Each entry As ListEntry In listing
                If Not String.IsNullOrEmpty(entry.Name) AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                    Select Case entry.Type
                        Case EntryType.File
                            Dim deleteFile As FtpFile = ftp.Delete(targetPathWithSeparator, entry.Name)
                            total = total + deleteFile.Count
                            Dim action As New ActionEntity
                            action.Service = VALRIVIA.Framework.Net.Scripts.Service.Delete
                            action.Request = entry.Name
                            MyBase.OnActionExecution(server, action, Nothing)
                        ' Subdirectories are emptied and removed by the recursive call before
                        ' being reported, so each directory is reported after its contents.
                        Case EntryType.Directory
                            total = total + RemoveAllSubDirectory(server, ftp, String.Format("{0}{1}", targetPathWithSeparator, entry.Name))
                            Dim action As New ActionEntity
                            action.Service = VALRIVIA.Framework.Net.Scripts.Service.Delete
                            action.Request = entry.Name
                            MyBase.OnActionExecution(server, action, Nothing)
                    End Select
                End If
            Next
            Select Case server.SystemType
                Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                    ' TSC128 clients move to the parent before RemoveDir: for /a/b the text up to
                    ' the last slash gives /a, and a slash is appended.
                    ftp.SetDirectory(targetPath.Substring(0, targetPath.LastIndexOf("/"c)) & "/")
            End Select
            ftp.Invoke(FtpCommand.RemoveDir, targetPathWithSeparator)
            Return total
        End Function

        <Invoke("backup_history")> _
        Private Sub BackupSettingHistory(ByVal args As Object())
            ' Expects args(3) as a slash-separated path such as /history/unit, so source(1) is
            ' history and source(2) is unit, args(4) a listing filter, args(5) a name/password
            ' pair and args(6) the mapping identifier.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim source As String() = CType(args(3), String).Split("/"c)
            Dim filter As String = CType(args(4), String)
            Dim password As String = CType(args(5), String).Split("/"c)(1)
            Dim identifier As String = CType(args(6), String)
            If server.SystemType = SystemTypes.TSC128_RTI Then
                client.SetDirectory("/")
                client.SetDirectory(source(1))
            End If
            Dim exist As Boolean = False
            ' Lists the parent directory without descending and checks whether any entry name ends
            ' with source(2); when none does, the step does nothing.
            For Each entry As ListEntry In client.List(filter, source(1), False)
                If entry.Name.EndsWith(source(2), StringComparison.InvariantCultureIgnoreCase) Then
                    exist = True
                    Exit For
                End If
            Next
            If exist Then
                Dim files As New List(Of FtpFile)
                If server.SystemType = SystemTypes.TSC128_RTI Then
                    client.SetDirectory(String.Format("/{0}/{1}", source(1), source(2)))
                End If
                Dim listing As Listing = client.List(filter, String.Format("/{0}/{1}", source(1), source(2)), True)
                ConfirmCancel(server, currentAction)
                Dim total As Decimal = 0
                ' Only directory entries are downloaded, so files lying directly in
                ' /source(1)/source(2) are not collected; each file in a subdirectory is counted
                ' toward traffic and reported.
                For Each entry As ListEntry In listing
                    ConfirmCancel(server, currentAction)
                    If entry.Type = EntryType.Directory AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                        Dim directoryPath As String = String.Format("{0}/{1}", entry.Path, entry.Name)
                        If server.SystemType = SystemTypes.TSC128_RTI Then
                            client.SetDirectory(directoryPath)
                        End If
                        For Each file As FtpFile In client.Get(directoryPath, String.Empty, False)
                            total = total + file.Count
                            files.Add(file)
                            MyBase.OnActionExecution(server, New ActionEntity With {.Request = file.RemoteFileName}, Nothing)
                        Next file
                    End If
                Next entry
                server.SetParameter("traffic", total)
                OnStatusChanged(StatusChangeType.SendTraffic, server)
                ' 終了後バックアップ
                Dim manager As New ManufactureManager With {.WorkDirectory = IO.Path.GetDirectoryName(_recentFileName), .ZipFileName = _recentFileName, .Password = password, .Server = server}
                manager.Load(identifier)
                manager.Backup(files.ToArray())
            End If
        End Sub

        <Invoke("backup_trend_data")>
        Private Sub BackupTrendData(args As Object())
            ' Expects args(3) as a remote directory, used for the TSC128 change of directory and
            ' as the first Get argument, and args(4) as the listing filter. Files are downloaded
            ' into the directory of the last backup zip, and their entries are merged into that
            ' directory's trend.txt.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim listFilter As String = Convert.ToString(args(3))
            Dim sourceDirectory As String = Convert.ToString(args(4))
            Dim downloadDirectory As String = Convert.ToString(args(5))
            ' The variable holds the local folder of the last zip; it serves as the download
            ' destination and as the base path stripped from logged names.
            Dim password As String = IO.Path.GetDirectoryName(_recentFileName)
            If server.SystemType = SystemTypes.TSC128_RTI Then
                client.SetDirectory("/")
                client.SetDirectory(listFilter)
            End If
            ' The first Get downloads the top level; only files from subdirectories fetched in the
            ' loop below add to the traffic total.
            Dim files As New List(Of FtpFile)(client.Get(listFilter, sourceDirectory, password, True, False))
            Dim listing As Listing = client.List(sourceDirectory, listFilter, True)
            ConfirmCancel(server, currentAction)
            Dim total As Decimal = 0
            For Each entry As ListEntry In listing
                ConfirmCancel(server, currentAction)
                If entry.Type = EntryType.Directory AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                    Dim directoryPath As String = String.Format("{0}/{1}", entry.Path, entry.Name)
                    If server.SystemType = SystemTypes.TSC128_RTI Then
                        client.SetDirectory(directoryPath)
                    End If
                    For Each file As FtpFile In client.Get(directoryPath, String.Empty, password, True, False)
                        total = total + file.Count
                        files.Add(file)
                        MyBase.OnActionExecution(server, New ActionEntity With {.Request = file.RemoteFileName}, Nothing)
                    Next file
                End If
            Next entry
            server.SetParameter("traffic", total)
            OnStatusChanged(StatusChangeType.SendTraffic, server)
            Dim defaultValue As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim traceFile As String = Path.Combine(password, "trend.txt")
            Dim logger As New LogCollection()
            ' The existing trend.txt is read completely and its stream closed before a second
            ' stream is opened to write, so previous entries are kept and new ones appended after
            ' them.
            Using stream As New LogStream(traceFile, defaultValue.GetTemplateFullPath())
                stream.Read(logger)
            End Using
            Using stream As New LogStream(traceFile, defaultValue.GetTemplateFullPath())
                For Each file As FtpFile In files
                    Dim log As New LogEntity
                    ' The log name is the local path minus the folder prefix, with slashes: a
                    ' local file at C:\w\a\b.csv with folder C:\w is logged as a/b.csv.
                    log.FileName = file.LocalFileName.Replace(password & "\", "").Replace(System.IO.Path.DirectorySeparatorChar, "/")
                    log.Size = file.Length
                    log.LastWriteDate = New FileInfo(file.LocalFileName).LastWriteTime
                    log.IsSuccess = True
                    ' Entries are marked successful and restorable, so restore_trend_data will
                    ' upload them.
                    log.IsRestore = True
                    logger.Add(log)
                Next
                stream.Write(logger)
            End Using
        End Sub

        ''' <summary>
        ''' Runs only when the Trend flag is set and RestoreDirectory\trend.txt exists. Each
        ''' logged file is uploaded to "/" plus its logged path.
        ''' </summary>
        <Invoke("restore_trend_data")>
        Private Sub RestoreTrendData(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            If (server.TruncateGroup And TruncateGroup.Trend) <> TruncateGroup.Trend Then
                Return
            End If

            Dim directory As String = server.RestoreDirectory
            Dim traceFile As String = Path.Combine(directory, "trend.txt")
            If Not System.IO.File.Exists(traceFile) Then
                Return
            End If
            Dim defaultValue As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim logger As New LogCollection()
            Using stream As New LogStream(traceFile, defaultValue.GetTemplateFullPath())
                stream.Read(logger)
            End Using

            Dim total As Decimal = 0
            Dim makeDirectoryHistory As String = String.Empty
            For Each log As LogEntity In logger
                ' Logged names use forward slashes and are mapped back under RestoreDirectory, so
                ' a/b.csv is read from RestoreDirectory\a\b.csv; files missing locally are
                ' skipped.
                Dim targetFile As String = System.IO.Path.Combine(directory, log.FileName.Replace("/", System.IO.Path.DirectorySeparatorChar))
                If Not System.IO.File.Exists(targetFile) Then
                    Continue For
                End If

                OnProcessStateChange(Control.ProcessState.Executing, IO.Path.GetFileName(targetFile))
                If Not String.Equals(makeDirectoryHistory, Path.GetDirectoryName(targetFile)) Then
                    ' The remote directory is the local directory with the RestoreDirectory text
                    ' removed and separators turned into slashes, so RestoreDirectory\a becomes
                    ' /a.
                    Dim makeDirectoryName As String = Path.GetDirectoryName(targetFile).Replace(directory, String.Empty).Replace(System.IO.Path.DirectorySeparatorChar, "/")
                    FtpClientHelper.MakeDirectoryRecursively(client, makeDirectoryName)
                    makeDirectoryHistory = Path.GetDirectoryName(targetFile)
                End If
                Dim file As FtpFile = Nothing
                file = client.Put(targetFile, "/" & log.FileName)
                total = total + file.Count
                MyBase.OnActionExecution(server, New ActionEntity With {.Request = log.FileName}, Nothing)
            Next log
            Server.SetParameter("traffic", total)
            OnStatusChanged(StatusChangeType.SendTraffic, Server)
            OnProcessStateChange(Control.ProcessState.Executing, String.Empty)
        End Sub

        <Invoke("backup_size")> _
        Private Sub GetBackupSize(ByVal args As Object())
            ' Estimates the backup size: for each semicolon-separated directory in args(3), it
            ' sums the sizes of listed files whose mapping for args(4) includes Download. Unmapped
            ' files are not counted.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim source As String = CType(args(3), String)
            Dim identifier As String = CType(args(4), String)
            Dim size As Decimal = 0
            Dim mapping As FileMappingCollection = GetMappingCollection(identifier)
            For Each sourceDirectory As String In source.Split(";")
                ConfirmCancel(server, Nothing)
                Dim filter As String = String.Empty
                Select Case server.SystemType
                    Case SystemTypes.TCS, SystemTypes.TouchScreen
                        filter = "*"
                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                        client.SetDirectory(sourceDirectory)
                End Select
                Dim listing As Listing = client.List(filter, sourceDirectory, True)
                For Each entry As ListEntry In listing
                    If entry.Type = EntryType.File Then
                        ' The mapping key joins the source directory and entry name, not
                        ' entry.Path, so a file in a nested listing is looked up as if it lay
                        ' directly under sourceDirectory.
                        Dim relativeFilePath As String = String.Format("{0}/{1}", (sourceDirectory), (entry.Name))
                        Dim fileMapping As FileMappingEntity = mapping.GetFileMapping(relativeFilePath)
                        If fileMapping Is Nothing OrElse ((fileMapping.FileOperation And FileOperation.Download) <> FileOperation.Download) Then
                            Continue For
                        End If
                        size += entry.Size
                    End If
                Next entry
            Next sourceDirectory
            ' The total is stored under size before ReceiveTraffic is raised, matching the
            ' traffic-then-status order used by the transfer steps.
            Server.SetParameter("size", size)
            OnStatusChanged(StatusChangeType.ReceiveTraffic, Server)
        End Sub

        <Invoke("specific_data_size")>
        Private Sub GetSpecificDataSize(ByVal args As Object())
            ' Sums GetRemoteDirectorySize over every target of every flagged truncate group, using
            ' the command definition loaded by Load, and stores the total as size once at the end.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim action As ActionEntity = CType(args(2), ActionEntity)

            Dim size As Decimal = 0
            Dim deviceEntity As DeviceEntity = _command.GetDevice(server.SystemType, server.ServerType)
            Dim deleteEntries As New List(Of ListEntry)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim identifier As String = ValueAttribute.GetValueAttribute(truncate).ToString()
                    Dim truncateEntity As TruncateEntity = deviceEntity.TruncateCollection.GetEntity(truncate)
                    If truncateEntity Is Nothing Then
                        Continue For
                    End If
                    For Each target As String In truncateEntity.Name.Split(";"c)
                        size = size + GetRemoteDirectorySize(server, client, target, action)
                    Next target
                End If
            Next
            Server.SetParameter("size", size)
            OnStatusChanged(StatusChangeType.ReceiveTraffic, Server)
        End Sub

        <Invoke("restore_size")> _
        Private Sub GetRestoreSize(ByVal args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' Estimates a restore by summing the Size of log entries marked IsRestore in the
            ' resolved zip. Keyword handling matches restore_manufacture except that update is not
            ' a keyword here and becomes update.zip in _workDirectory.
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            ' zipファイルの場所を解決する
            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            Dim identifier As String = CType(args(4), String)
            Dim size As Decimal = 0
            If String.Equals(fileName, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = IO.Path.GetFileName(_recentFileName)
                directory = IO.Path.GetDirectoryName(_recentFileName)
            ElseIf String.Equals(fileName, "shipping", StringComparison.InvariantCultureIgnoreCase) Then
                Dim versionManager As New VersionManager
                versionManager.Load()
                Dim version As VersionEntity = versionManager.GetVersion(server.SystemType, server.Version)
                If version IsNot Nothing Then
                    Dim versionPath As String = IO.Path.Combine(AppUtils.GetAppPath(), version.Path)
                    fileName = IO.Path.GetFileName(versionPath)
                    directory = IO.Path.GetDirectoryName(versionPath)
                End If
            ElseIf String.Equals(fileName, "choice", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = "backup.zip"
                directory = server.RestoreDirectory
            Else
                fileName = String.Concat(fileName, ".zip")
            End If

            Dim manager As New ManufactureManager With {.WorkDirectory = directory, .ZipFileName = fileName, .Password = password, .Server = server}
            manager.Load(identifier)
            Dim log As LogCollection = manager.GetLog()
            For Each entry As LogEntity In log
                If entry.IsRestore Then
                    size = size + entry.Size
                End If
            Next entry
            Server.SetParameter("size", size)
            OnStatusChanged(StatusChangeType.ReceiveTraffic, Server)
        End Sub

        <Invoke("restore_specific_size")>
        Private Sub GetRestoreSpecificSize(ByVal args As Object())
            ' Calls restore_size once per flagged truncate group; each call stores size and raises
            ' ReceiveTraffic separately, so the parameter ends holding the last group's figure.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim identifier As String = ValueAttribute.GetValueAttribute(truncate).ToString()
                    ' zipファイルの場所を解決する
                    GetRestoreSize(New Object() {args(0), args(1), args(2), args(3), identifier})
                End If
            Next
        End Sub

        <Invoke("history_size")>
        Private Sub GetSettingHistorySize(ByVal args As Object())
            ' Mirrors backup_history's path handling: args(3) is /parent/name and args(4) the
            ' filter. If a matching entry exists, it sums the sizes of everything listed inside
            ' each subdirectory; otherwise size is left unchanged.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim source As String() = CType(args(3), String).Split("/"c)
            Dim filter As String = CType(args(4), String)
            Dim password As String = CType(args(5), String)
            If server.SystemType = SystemTypes.TSC128_RTI Then
                client.SetDirectory("/")
                client.SetDirectory(source(1))
            End If
            Dim exist As Boolean = False
            For Each entry As ListEntry In client.List(filter, source(1), False)
                If entry.Name.EndsWith(source(2), StringComparison.InvariantCultureIgnoreCase) Then
                    exist = True
                    Exit For
                End If
            Next
            If exist Then
                Dim total As Decimal = 0
                If server.SystemType = SystemTypes.TSC128_RTI Then
                    client.SetDirectory(String.Format("/{0}/{1}", source(1), source(2)))
                End If
                Dim listing As Listing = client.List(filter, String.Format("/{0}/{1}", source(1), source(2)), True)
                For Each entry As ListEntry In listing
                    If entry.Type = EntryType.Directory AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                        Dim directoryPath As String = String.Format("{0}/{1}", entry.Path, entry.Name)
                        If server.SystemType = SystemTypes.TSC128_RTI Then
                            client.SetDirectory(directoryPath)
                        End If
                        ' An empty filter lists every entry in the subdirectory, and each listed
                        ' entry's Size is added without a mapping check.
                        For Each file As ListEntry In client.List(String.Empty, directoryPath, True)
                            total = total + file.Size
                        Next file
                    End If
                Next entry
                server.SetParameter("size", total)
                OnStatusChanged(StatusChangeType.ReceiveTraffic, server)
            End If
        End Sub

        <Invoke("trend_size")>
        Private Sub GetTrendSize(args As Object())
            ' Expects args(3) as the remote directory, args(4) as the listing filter and args(5)
            ' as the mapping identifier. Only files whose mapping includes BackupTraceData count
            ' toward the size.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim listFilter As String = Convert.ToString(args(3))
            Dim rootFilter As String = Convert.ToString(args(4))
            Dim source As String = Convert.ToString(args(5))
            Dim mapping As FileMappingCollection = GetMappingCollection(source)
            If server.SystemType = SystemTypes.TSC128_RTI Then
                client.SetDirectory("/")
                client.SetDirectory(listFilter)
            End If
            Dim total As Decimal = 0
            For Each entry As ListEntry In client.List(rootFilter, listFilter, True)
                Dim action As New ActionEntity
                ' Each listed entry is reported as path/name followed by its size, and
                ' cancellation is checked after each report.
                action.Request = String.Format("{0}/{1} {2}", entry.Path, entry.Name, entry.Size)
                MyBase.OnActionExecution(server, action, Nothing)
                ConfirmCancel(server, Nothing)
                If entry.Type = EntryType.File Then
                    Dim fileMapping As FileMappingEntity = mapping.GetFileMapping(String.Format("{0}/{1}", (listFilter), (entry.Name)))
                    If fileMapping IsNot Nothing AndAlso ((fileMapping.FileOperation And FileOperation.BackupTraceData) = FileOperation.BackupTraceData) Then
                        total = total + entry.Size
                    End If
                ElseIf entry.Type = EntryType.Directory AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                    Dim remotePath As String = String.Format("{0}/{1}", (entry.Path), (entry.Name))
                    If server.SystemType = SystemTypes.TSC128_RTI Then
                        client.SetDirectory(remotePath)
                    End If
                    Dim listing As Listing = client.List(String.Empty, remotePath, True)
                    For Each file As ListEntry In listing
                        action = New ActionEntity
                        action.Request = String.Format("{0}/{1} {2}", file.Path, file.Name, file.Size)
                        MyBase.OnActionExecution(server, action, Nothing)
                        ConfirmCancel(server, Nothing)
                        ' Files in subdirectories are looked up by the subdirectory path joined
                        ' with the file name, while top-level files use the args(3) directory
                        ' joined with the name.
                        Dim fileMapping As FileMappingEntity = mapping.GetFileMapping(String.Format("{0}/{1}", (remotePath), (file.Name)))
                        If fileMapping IsNot Nothing AndAlso ((fileMapping.FileOperation And FileOperation.BackupTraceData) = FileOperation.BackupTraceData) Then
                            total = total + file.Size
                        End If
                    Next file
                End If
            Next entry
            server.SetParameter("size", total)
            OnStatusChanged(StatusChangeType.ReceiveTraffic, server)
        End Sub

        ''' <summary>
        ''' Returns the total size of files under a remote path, recursing into subdirectories; used
        ''' by specific_data_size for each truncate target.
        ''' </summary>
        Private Function GetRemoteDirectorySize(server As ServerEntity, ftp As IFtpClient, path As String, action As ActionEntity) As Decimal
            Dim size As Decimal = 0
            If path.Length > 1 AndAlso path.EndsWith("*") Then
                path = path.Substring(0, path.Length - 1)
            End If
            If path.Length > 1 AndAlso path.EndsWith("/") Then
                path = path.Substring(0, path.Length - 1)
            End If
            Dim filter As String = String.Empty
            Select Case server.SystemType
                Case SystemTypes.TCS, SystemTypes.TouchScreen
                    Select Case server.ServerType
                        Case ServerTypes.CTServer
                            filter = "*"
                    End Select
                Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_RTI
                    ftp.SetDirectory(path)
            End Select

            Try
                Dim listing As Listing = ftp.List(filter, path, True)
                For Each entry As ListEntry In listing
                    If entry.Type = EntryType.File Then
                        size = size + entry.Size
                    ElseIf entry.Type = EntryType.Directory AndAlso Not String.IsNullOrEmpty(entry.Name.Replace(".", String.Empty)) Then
                        size = size + GetRemoteDirectorySize(server, ftp, String.Format("{0}/{1}", (entry.Path), (entry.Name)), action)
                    End If
                Next entry
            Catch exp As ProtocolException
                ' A 550 failure returns whatever was summed before the error; any other protocol
                ' error is wrapped in a ScriptException for the given action.
                If Not exp.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Throw New ScriptException(action, exp)
                End If
            End Try
            Return size
        End Function

        ''Command='backup_size_skipdir', TargetIdentifier='@source/default/*;@unit_setting/default
        <Invoke("backup_size_skipdir")>
        Private Sub GetBackupSizeDirectorySkip(ByVal args As Object())
            ' Fixed to True, so args(5) equal to SKIP alone decides whether a failing directory is
            ' skipped.
            Dim useExceptionSkip As Boolean = True
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim source As String = Convert.ToString(args(3))
            Dim identifier As String = Convert.ToString(args(4))
            Dim option2 As String = If(args.Length > 5, args(5).ToString, String.Empty)
            Dim size As Decimal = 0
            Dim mapping As FileMappingCollection = GetMappingCollection(identifier)
            For Each sourceDirectory As String In source.Split(";"c)
                ConfirmCancel(server, Nothing)
                Dim filter As String = String.Empty
                ' The wildcard filter applies to TCS and BACReader servers except CTDatabase; the
                ' three TSC128 types, including FACP, change directory before listing.
                Select Case server.SystemType
                    Case SystemTypes.TCS, SystemTypes.BACReader
                        Select Case server.ServerType
                            Case ServerTypes.CTDatabase
                            Case Else
                                filter = "*"
                        End Select
                    Case SystemTypes.TSC128_AFC, SystemTypes.TSC128_FACP, SystemTypes.TSC128_RTI
                        client.SetDirectory(sourceDirectory)
                End Select
                Dim listing As Listing = Nothing
                Try
                    listing = client.List(filter, sourceDirectory, True)
                Catch exp As ProtocolException
                    If useExceptionSkip AndAlso String.Equals("SKIP", option2, StringComparison.OrdinalIgnoreCase) Then
                        OnActionExecution(server, New ActionEntity With {.Request = String.Format("SKIP DIRECTORY : {0} [{1}]", sourceDirectory, exp.Message)}, Nothing)
                        Continue For
                    Else
                        Throw
                    End If
                End Try

                For Each entry As ListEntry In listing
                    If entry.Type = EntryType.File Then
                        Dim relativeFilePath As String = String.Format("{0}/{1}", sourceDirectory, entry.Name)
                        Dim fileMapping As FileMappingEntity = mapping.GetFileMapping(relativeFilePath)
                        ' Unlike backup_size, a file with no mapping entry is still counted; only
                        ' a mapping that lacks the Download flag excludes it.
                        If fileMapping IsNot Nothing AndAlso ((fileMapping.FileOperation And FileOperation.Download) <> FileOperation.Download) Then
                            Continue For
                        End If
                        size += entry.Size
                    End If
                Next entry
            Next sourceDirectory
            Server.SetParameter("size", size)
            OnStatusChanged(StatusChangeType.ReceiveTraffic, Server)
        End Sub

        <Invoke("restore_size_fix")> _
        Private Sub GetRestoreSizeFix(ByVal args As Object())
            ' Like restore_size, but the zip is resolved with TryGetZipFileName, and a missing zip
            ' returns without storing size.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            Dim directory As String = _workDirectory
            Dim fileName As String = CType(args(3), String).Split("/")(0)
            Dim password As String = CType(args(3), String).Split("/")(1)
            Dim identifier As String = CType(args(4), String)
            Dim size As Decimal = 0
            If Not TryGetZipFileName(server, fileName, directory) Then
                Return
            End If

            Dim manager As New ManufactureManager With {.WorkDirectory = directory, .ZipFileName = fileName, .Password = password, .Server = server}
            manager.Load(identifier)
            Dim log As LogCollection = manager.GetLog()
            For Each entry As LogEntity In log
                If entry.IsRestore Then
                    size = size + entry.Size
                End If
            Next entry
            Server.SetParameter("size", size)
            OnStatusChanged(StatusChangeType.ReceiveTraffic, Server)
        End Sub

        ''Command='restore_specific_size_fix', Parameter='rom_info
        <Invoke("restore_specific_size_fix")> _
        Private Sub GetRestoreSpecificSizeFix(ByVal args As Object())
            ' Calls restore_size_fix once per flagged truncate group, with the group's Value
            ' attribute as the identifier; each call stores its own size.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)

            For Each truncate As TruncateGroup In System.Enum.GetValues(GetType(TruncateGroup))
                If (server.TruncateGroup And truncate) = truncate AndAlso truncate <> TruncateGroup.None Then
                    Dim identifier As String = ValueAttribute.GetValueAttribute(truncate).ToString()
                    GetRestoreSizeFix(New Object() {args(0), args(1), args(2), args(3), identifier})
                End If
            Next
        End Sub

        <Invoke("confirm_upgrade_version")> _
        Private Sub ConfirmUpgradeVersion(ByVal args As Object())
            ' Expects the name/password pair in args(2), not args(3). When the zip in
            ' RestoreDirectory carries version.txt, its versions are validated against the server
            ' with the two-argument overload; without the file, nothing is checked.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim directory As String = server.RestoreDirectory
            Dim fileName As String = CType(args(2), String).Split("/")(0)
            Dim password As String = CType(args(2), String).Split("/")(1)
            Using file As New ZipStream(Path.Combine(directory, fileName & ".zip"), password)
                If file.Read("version.txt") > 0 Then
                    Dim sysDefault As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
                    Dim zipEntry As New ServerEntity
                    Dim serializer As New VersionStream(file.BaseStream, sysDefault.GetTemplateFullPath())
                    serializer.Read(zipEntry)
                    VersionValidator.Validate(server, zipEntry)
                End If
            End Using
        End Sub

        <Invoke("confirm_upgrade_version_main")>
        Private Sub ConfirmUpgradeVersionMainOnly(ByVal args As Object())
            ' Same as confirm_upgrade_version, except that the zip's UI, web and EM versions are
            ' blanked before validation, leaving only the main version.
            Dim target As ServerEntity = CType(args(0), ServerEntity)
            Dim directory As String = target.RestoreDirectory
            Dim fileName As String = CType(args(2), String).Split("/")(0)
            Dim password As String = CType(args(2), String).Split("/")(1)
            Using file As New ZipStream(Path.Combine(directory, fileName & ".zip"), password)
                If file.Read("version.txt") > 0 Then
                    Dim sysDefault As SystemModelDefault = CType(target.GetParameter("SystemDefault"), SystemModelDefault)
                    Dim zipEntry As New ServerEntity
                    Dim serializer As New VersionStream(file.BaseStream, sysDefault.GetTemplateFullPath())
                    serializer.Read(zipEntry)
                    zipEntry.UIVersion = String.Empty
                    zipEntry.WebVersion = String.Empty
                    zipEntry.EMVersion = String.Empty
                    VersionValidator.Validate(target, zipEntry)
                End If
            End Using
        End Sub

        ''Command='get_rom_version', TargetIdentifier='<UPGRADE>'
        <Invoke("get_rom_version")> _
        Private Sub GetRomVersion(ByVal args As Object())
            ' Reads <VERSION> lines from the response text in args(1), rewrites each as ROM:value,
            ' lets UpgradeManager turn that text into key and value pairs, and stores every
            ' non-empty value as a server parameter.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim content As String = CType(args(1), String)
            Using stream As New System.IO.MemoryStream
                Dim writer As New System.IO.StreamWriter(stream)
                ' Splitting on both CR and LF yields empty strings between the two characters of
                ' each line break; those never start with <VERSION> and are ignored.
                Dim contents As String() = content.Split(ControlChars.CrLf.ToCharArray())
                For Each line As String In contents
                    If line.StartsWith("<VERSION>", StringComparison.InvariantCultureIgnoreCase) Then
                        ' The value is the second space-separated token, so <VERSION> 1.23 beta
                        ' yields ROM:1.23.
                        writer.WriteLine(String.Format("ROM:{0}", line.Split(" "c)(1)))
                        ' The writer is only flushed, never disposed, so its bytes reach the
                        ' MemoryStream while the stream stays open for the Seek and the read
                        ' below.
                        writer.Flush()
                    End If
                Next
                stream.Seek(0, IO.SeekOrigin.Begin)
                Dim manager As New UpgradeManager
                Dim versions As IDictionary = manager.GetVersion(stream)
                For Each key As String In versions.Keys
                    If Not String.IsNullOrEmpty(versions(key)) Then
                        server.SetParameter(key, versions(key))
                    End If
                Next
            End Using
        End Sub

        ''Command='get_web_version', TargetIdentifier='<UPGRADE>'
        <Invoke("get_web_version")> _
        Private Sub GetWebVersion(ByVal args As Object())
            ' Picks the first downloaded file with status Update among the FtpFile arrays in
            ' args(2) onward, takes the space-asterisk-space version lines from its first four
            ' lines as WEB:value, and stores what UpgradeManager parses. At least one file must
            ' have status Update, or file stays Nothing.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim files As New List(Of FtpFile)
            For index As Integer = 2 To args.Length - 1
                files.AddRange(CType(args(index), FtpFile()))
            Next index
            Dim file As FtpFile = Nothing
            For Each entry As FtpFile In files
                If entry.Status = FtpFileStatus.Update Then
                    file = entry
                    Exit For
                End If
            Next entry

            Dim contents As New List(Of String)
            Using reader As New IO.StreamReader(file.LocalStream)
                While Not reader.EndOfStream AndAlso contents.Count <= 3
                    contents.Add(reader.ReadLine())
                End While
            End Using
            Using stream As New System.IO.MemoryStream
                Dim writer As New System.IO.StreamWriter(stream)
                For Each content As String In contents
                    If content.StartsWith(" * ", StringComparison.InvariantCultureIgnoreCase) Then
                        ' The marker is removed and the first token kept, so ' * 3.0.1 release'
                        ' becomes WEB:3.0.1.
                        writer.WriteLine(String.Format("WEB:{0}", content.Replace(" * ", "").Split(" "c)(0)))
                        writer.Flush()
                    End If
                Next
                stream.Seek(0, IO.SeekOrigin.Begin)
                Dim manager As New UpgradeManager
                Dim versions As IDictionary = manager.GetVersion(stream)
                For Each key As String In versions.Keys
                    If Not String.IsNullOrEmpty(versions(key)) Then
                        server.SetParameter(key, versions(key))
                    End If
                Next
            End Using
        End Sub

        <Invoke("get_tsc_ct_version_exe")>
        Private Sub GetTscCtVersionFromExe(args As Object())
            ' Expects args(3) as semicolon-separated candidate remote files and args(4) as the
            ' parameter key. The first candidate that downloads is read for its file version
            ' resource, and its ProductVersion is stored under the key.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim keys As String() = args(3).ToString().Split(";")
            Dim key As String = args(4).ToString()
            Dim tempFile As String = Path.GetTempFileName()
            Try
                For Each sendKey As String In keys
                    Try
                        ' A 550 failure tries the next candidate; other protocol errors leave the
                        ' loop and reach the outer handler, which wraps them in a ScriptException
                        ' for the action in args(2).
                        client.Get(sendKey, tempFile)
                        Exit For
                    Catch exp As ProtocolException
                        If Not exp.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                            Throw
                        End If
                    End Try
                Next sendKey
                Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(tempFile)
                server.SetParameter(key, versionInfo.ProductVersion)
            Catch exp As ProtocolException
                If Not exp.Message.StartsWith("550", StringComparison.InvariantCultureIgnoreCase) Then
                    Throw New ScriptException(CType(args(2), ActionEntity), exp)
                End If
            Finally
                ' The temporary file from GetTempFileName is deleted in every case, including
                ' failures.
                System.IO.File.Delete(tempFile)
            End Try
        End Sub

        <Invoke("get_tsc128_version_response")>
        Private Sub GetTsc128VersionResponse(args As Object())
            ' Stores the raw response text from args(1) under Version_Response; set_tsc128_version
            ' must run after this step, because it reads that parameter.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim response As String = args(1).ToString()
            server.SetParameter("Version_Response", response)
        End Sub

        <Invoke("set_tsc128_version")>
        Private Sub SetTsc128Version(args As Object())
            ' args(2) is both the version name handed to VersionAnalyzeManager and the key under
            ' which the extracted version is stored; calling it before Version_Response exists
            ' raises NullReferenceException.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim manager As New VersionAnalyzeManager
            Dim response As String = server.GetParameter("Version_Response").ToString()
            server.SetParameter(args(2).ToString(), manager.GetVersionTsc128FromResponse(args(2).ToString(), response))
        End Sub

        <Invoke("verify_server_logfile")>
        Private Sub VerifyServerLogFile(args As Object())
            ' Lists args(3) with the log filter in args(4) and the pid filter in args(5), and
            ' throws a ScriptException for the action in args(2) when both listings are non-empty.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim action As ActionEntity = CType(args(2), ActionEntity)
            Dim sourceDirectory As String = CType(args(3), String)
            Dim logFilter As String = CType(args(4), String)
            Dim pidFilter As String = CType(args(5), String)
            Dim logCount As Integer = client.List(logFilter, sourceDirectory, True).Count
            Dim pidCount As Integer = client.List(pidFilter, sourceDirectory, True).Count
            If logCount > 0 AndAlso pidCount > 0 Then
                Throw New ScriptException(action)
            End If
        End Sub

        <Invoke("get_bac_version_log")>
        Private Sub GetBacVersionFromLog(args As Object())
            ' args(1) is a file-name suffix; the first downloaded file among the FtpFile arrays in
            ' args(2) onward whose remote name ends with it is parsed for versions, and no match
            ' leaves the server unchanged.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim files As New List(Of FtpFile)
            For index As Integer = 2 To args.Length - 1
                files.AddRange(CType(args(index), FtpFile()))
            Next index
            Dim target As FtpFile = Nothing
            For Each file As FtpFile In files
                If file.RemoteFileName.EndsWith(args(1).ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                    target = file
                    Exit For
                End If
            Next file
            If target IsNot Nothing Then
                ExtractVersionFromLog(target, server)
            End If
        End Sub

        <Invoke("get_bac_latest_version_log")>
        Private Sub GetBacLatestVersionFromLog(args As Object())
            ' Lists args(3) with the filter in args(4), downloads the newest log into memory, and
            ' parses it with the optional args(5) as the key for Software start lines; an empty
            ' listing returns without changes.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim sourceDirectory As String = CType(args(3), String)
            Dim logFilter As String = CType(args(4), String)
            Dim listing As Listing = client.List(logFilter, sourceDirectory, True)
            Dim reversedEntries As New List(Of ListEntry)
            For Each item As ListEntry In listing
                reversedEntries.Add(item)
            Next item
            If reversedEntries.Count = 0 Then
                Return
            End If
            ' The ascending sort puts the latest timestamp last, so the entry at Count - 1 is the
            ' newest; ties are ordered by name.
            reversedEntries.Sort(AddressOf CompareEntryTimeStamp)
            Dim entry As ListEntry = reversedEntries(reversedEntries.Count - 1)
            ' A name that is already absolute is used as is; otherwise the entry path is prefixed.
            Dim sourcePath As String = If(entry.Name.StartsWith("/"), entry.Name, (entry.Path) & entry.Name)
            Dim targetFile As FtpFile = client.Get(sourcePath, New MemoryStream)
            Dim specificKey As String = If(args.Length > 5, CType(args(5), String), "")
            ExtractVersionFromLog(targetFile, server, specificKey)
        End Sub

        ''' <summary>
        ''' Orders listing entries by parsed timestamp, then by name, ignoring case, so entries
        ''' stamped in the same minute still get a fixed order.
        ''' </summary>
        Private Shared Function CompareEntryTimeStamp(ByVal x As ListEntry, ByVal y As ListEntry) As Integer
            Dim compare As Integer = DateTime.Compare(ConvertTimeStamp(x.TimeStamp), ConvertTimeStamp(y.TimeStamp))
            If compare = 0 Then
                compare = String.Compare(x.Name, y.Name, StringComparison.OrdinalIgnoreCase)
            End If
            Return compare
        End Function

        ''' <summary>
        ''' Parses a listing timestamp whose last space-separated token is either a clock time or a
        ''' year. With a time, the earlier text is parsed as a month and day and the hours and
        ''' minutes are added; with a year, that year is combined with the parsed month and day. A
        ''' timestamp without a space raises ArgumentOutOfRangeException.
        ''' </summary>
        Private Shared Function ConvertTimeStamp(ByVal timeStamp As String) As DateTime
            Dim index As Integer = timeStamp.LastIndexOf(" "c)
            Dim datePart As String = timeStamp.Substring(0, index).Trim()
            Dim timePart As String = timeStamp.Substring(index + 1)
            Dim baseTime As DateTime = DateTime.Parse(datePart, System.Globalization.CultureInfo.InvariantCulture)
            If timePart.Contains(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat.TimeSeparator) Then
                Dim rawTime As DateTime = DateTime.Parse(timePart, System.Globalization.CultureInfo.InvariantCulture)
                Return baseTime.AddHours(rawTime.Hour).AddMinutes(rawTime.Minute)
            Else
                Dim rawYear As Integer = Integer.Parse(timePart, System.Globalization.CultureInfo.InvariantCulture)
                Return New Date(rawYear, baseTime.Month, baseTime.Day)
            End If
        End Function

        ''' <summary>
        ''' Extracts component versions from a comma-separated device log and stores them as server
        ''' parameters. Lines containing any of the three markers are collected first, then
        ''' rewritten as key:version text for UpgradeManager to parse.
        ''' </summary>
        Private Sub ExtractVersionFromLog(ByVal file As FtpFile, ByVal server As ServerEntity, Optional specificKey As String = "")
            Dim tempLog As New List(Of String)
            Dim targetKey1 As String = "Application start"
            Dim targetKey2 As String = "BACnet library initialize"
            Dim targetKey3 As String = "Software start"
            ' Rewinds the downloaded stream so reading starts at its first byte; disposing the
            ' reader afterwards also closes LocalStream.
            file.LocalStream.Seek(0, SeekOrigin.Begin)
            Using reader As New StreamReader(file.LocalStream)
                While Not reader.EndOfStream
                    Dim line As String = reader.ReadLine()
                    If line.IndexOf(targetKey1, StringComparison.InvariantCultureIgnoreCase) > -1 _
                        OrElse line.IndexOf(targetKey2, StringComparison.InvariantCultureIgnoreCase) > -1 _
                        OrElse line.IndexOf(targetKey3, StringComparison.InvariantCultureIgnoreCase) > -1 Then
                        tempLog.Add(line)
                    End If
                End While
            End Using

            Dim manager As New UpgradeManager()
            Using stream As New MemoryStream
                Dim writer As New StreamWriter(stream)
                For Each text As String In tempLog
                    ' Matching lines need at least four comma-separated fields (three for the
                    ' array(1) form), or indexing raises IndexOutOfRangeException.
                    Dim array As String() = text.Split(","c)
                    If array(2).StartsWith(targetKey1, StringComparison.InvariantCultureIgnoreCase) Then
                        ' The version follows Warm Start Ver and is cut at the first hyphen, so
                        ' Warm Start Ver1.2.3-rc yields 1.2.3 under the AAC key.
                        Dim versionString As String = array(3).Replace("Warm Start Ver", String.Empty)
                        Dim minusIndex As Integer = versionString.IndexOf("-", StringComparison.InvariantCultureIgnoreCase)
                        If minusIndex > -1 Then
                            versionString = versionString.Substring(0, minusIndex)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", manager.GetBACnetAacKey, versionString))
                        writer.Flush()
                    ElseIf array(2).StartsWith(targetKey2, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Every Ver is removed and the text cut at the first space, so Ver2.0
                        ' build yields 2.0 under the library key.
                        Dim versionString As String = array(3).Replace("Ver", String.Empty)
                        Dim spaceIndex As Integer = versionString.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If spaceIndex > -1 Then
                            versionString = versionString.Substring(0, spaceIndex)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", manager.GetBACnetLibKey, versionString))
                        writer.Flush()
                    ElseIf array(2).StartsWith(targetKey3, StringComparison.InvariantCultureIgnoreCase) Then
                        ' VER followed by a space is removed in any case and the text cut at the
                        ' next space; the result is stored under the caller's specificKey, which
                        ' is empty when none was given.
                        Dim versionString As String = System.Text.RegularExpressions.Regex.Replace(array(3), "VER ", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        Dim spaceIndex As Integer = versionString.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If spaceIndex > -1 Then
                            versionString = versionString.Substring(0, spaceIndex)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", specificKey, versionString))
                        writer.Flush()
                    ElseIf array(1).StartsWith(targetKey3, StringComparison.InvariantCultureIgnoreCase) Then
                        Dim versionString As String = System.Text.RegularExpressions.Regex.Replace(array(2), "VER ", String.Empty, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                        Dim spaceIndex As Integer = versionString.IndexOf(" ", StringComparison.InvariantCultureIgnoreCase)
                        If spaceIndex > -1 Then
                            versionString = versionString.Substring(0, spaceIndex)
                        End If
                        writer.WriteLine(String.Format("{0}:{1}", specificKey, versionString))
                        writer.Flush()
                    End If
                Next
                stream.Seek(0, IO.SeekOrigin.Begin)
                Dim versions As IDictionary = Nothing
                ' Only BACnet, Chiller and TEW produce a dictionary; for any other system type
                ' versions stays Nothing and the loop below raises NullReferenceException.
                Select Case server.SystemType
                    Case SystemTypes.BACnet
                        versions = manager.GetBacVersion(server.ServerType, stream)
                    Case SystemTypes.Chiller, SystemTypes.TEW
                        versions = manager.GetChillerVersion(stream)
                End Select
                For Each key As String In versions.Keys
                    If Not String.IsNullOrEmpty(versions(key).ToString()) Then
                        server.SetParameter(key, versions(key))
                    End If
                Next
            End Using

        End Sub

        <Invoke("get_bac_version_pid")>
        Private Sub GetBacVersionFromPid(args As Object())
            ' Finds the downloaded file whose remote name ends with args(1), reads its first four
            ' lines, and turns lines starting with that name into name:version text for
            ' UpgradeManager. A missing file leaves target as Nothing.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim files As New List(Of FtpFile)
            For index As Integer = 2 To args.Length - 1
                files.AddRange(CType(args(index), FtpFile()))
            Next index
            Dim target As FtpFile = Nothing
            For Each file As FtpFile In files
                If file.RemoteFileName.EndsWith(args(1).ToString(), StringComparison.InvariantCultureIgnoreCase) Then
                    target = file
                    Exit For
                End If
            Next file

            Dim contents As New List(Of String)
            Using reader As New IO.StreamReader(target.LocalStream)
                While Not reader.EndOfStream AndAlso contents.Count <= 3
                    contents.Add(reader.ReadLine())
                End While
            End Using

            Dim manager As New UpgradeManager()
            Dim originalVersionKey As String = args(1).ToString()
            Dim modifiedVersionKey As String = originalVersionKey
            ' Names that begin with the AAC or MMS gateway key are shortened to that key, so
            ' variant file names feed the same parameter.
            If modifiedVersionKey.StartsWith(manager.GetBACnetAacKey, StringComparison.OrdinalIgnoreCase) Then
                modifiedVersionKey = manager.GetBACnetAacKey
            ElseIf modifiedVersionKey.StartsWith(manager.GetMmsGwKey, StringComparison.OrdinalIgnoreCase) Then
                modifiedVersionKey = manager.GetMmsGwKey
            End If
            Using stream As New MemoryStream
                Dim writer As New StreamWriter(stream)
                For Each content As String In contents
                    If content.StartsWith(originalVersionKey, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Removes the name followed by .Ver from the line, so for a name Foo the
                        ' line Foo.Ver3.4 becomes Foo:3.4.
                        writer.WriteLine(String.Format("{0}:{1}", modifiedVersionKey, _
                                                       content.Replace(String.Format("{0}.Ver", originalVersionKey), String.Empty)))
                        writer.Flush()
                    End If
                Next
                stream.Seek(0, SeekOrigin.Begin)
                Dim versions As IDictionary = manager.GetBacVersion(server.ServerType, stream)
                For Each key As String In versions.Keys
                    If Not String.IsNullOrEmpty(versions(key).ToString()) Then
                        server.SetParameter(key, versions(key))
                    End If
                Next
            End Using

        End Sub

        <Invoke("compare_upgrade_version")>
        Private Sub CompareUpgradeVersion(ByVal args As Object())
            ' Compares the versions in upgrade.txt of the zip named by args(2) (name/password) in
            ' RestoreDirectory with the server's current version parameters. It stores
            ' Unnecessary, SameVersion, UpgradeKeys and Upgrades, which check_upgrade_version and
            ' skip_collection read later.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim directory As String = server.RestoreDirectory
            Dim fileName As String = CType(args(2), String).Split("/")(0)
            Dim password As String = CType(args(2), String).Split("/")(1)
            Dim archiveVersions As Dictionary(Of String, String) = Nothing
            Using file As New ZipStream(Path.Combine(directory, String.Concat(fileName, ".zip")), password)
                ' The parser is chosen by system type; a zip without upgrade.txt leaves
                ' archiveVersions as Nothing, and the step returns without storing any parameter.
                If file.Read("upgrade.txt") > 0 Then
                    Select Case server.SystemType
                        Case SystemTypes.TouchScreen, SystemTypes.TouchScreen128
                            archiveVersions = New UpgradeManager().GetTscCtVersion(file.BaseStream)
                        Case SystemTypes.BACnet
                            archiveVersions = New UpgradeManager().GetBacVersion(server.ServerType, file.BaseStream)
                        Case SystemTypes.Chiller, SystemTypes.TEW
                            archiveVersions = New UpgradeManager().GetChillerVersion(file.BaseStream)
                        Case Else
                            archiveVersions = New UpgradeManager().GetVersion(file.BaseStream)
                    End Select
                End If
            End Using
            If archiveVersions Is Nothing Then
                Return
            End If
            Dim versions As New Dictionary(Of String, String)
            For Each key In archiveVersions.Keys
                ' Current versions come from parameters set by the earlier get-version steps; a
                ' missing parameter compares as an empty string.
                versions.Add(key, If(server.GetParameter(key), "").ToString())
            Next
            Dim compare As New Dictionary(Of String, Integer)
            Dim upgradeManager As New UpgradeManager
            ' ?MAJOR in args(3) runs a major-version check on the two dictionaries before any
            ' comparison is registered.
            If args.Length > 3 AndAlso args(3).ToString.Equals("?MAJOR", StringComparison.OrdinalIgnoreCase) Then
                upgradeManager.ValidateMajorVersion(versions, archiveVersions)
            End If

            ' The keys registered below are those UpgradeManager reads for the system and server
            ' type. A key whose archived version is empty is left out of the comparison.
            Dim register As Action(Of String) = Sub(key As String)
                                                    If Not String.IsNullOrEmpty(archiveVersions(key)) Then
                                                        compare.Add(key, upgradeManager.CompareTargetVersion(key, versions, archiveVersions))
                                                    End If
                                                End Sub
            Select Case server.SystemType
                Case SystemTypes.TouchScreen
                    register(upgradeManager.GetAmtcServiceKey)
                    register(upgradeManager.GetAmtcUiKey)
                    register(upgradeManager.GetAmtcWebBaseKey)
                    register(upgradeManager.GetAmtcEnergyMonitorKey)
                Case SystemTypes.TouchScreen128
                    register(upgradeManager.GetAmtcServiceKey)
                    register(upgradeManager.GetAmtcUiKey)
                Case SystemTypes.Chiller, SystemTypes.TEW
                    register(upgradeManager.GetChillerSIRM)
                    register(upgradeManager.GetChillerMACS)
                    register(upgradeManager.GetChillerSystemManager)
                Case SystemTypes.BACnet
                    If server.ServerType = ServerTypes.BacnetWebview Then
                        register(upgradeManager.GetBACnetAacKey)
                        register(upgradeManager.GetBACnetLibKey)
                        register(upgradeManager.GetBACnetConfigBuilder)
                        register(upgradeManager.GetBACnetMACS)
                        register(upgradeManager.GetBACnetSystemManager)
                    ElseIf server.ServerType = ServerTypes.TE5000 Then
                        register(upgradeManager.GetBACnetAacKey)
                        register(upgradeManager.GetBACnetLibKey)
                        register(upgradeManager.GetBACnetMACS)
                        register(upgradeManager.GetBACnetSystemManager)
                    Else
                        register(upgradeManager.GetBACnetAacKey)
                        register(upgradeManager.GetMmsGwKey)
                        register(upgradeManager.GetBACnetLibKey)
                    End If
                Case Else
                    register(upgradeManager.GetRomKey())
                    register(upgradeManager.GetWebKey())
            End Select
            '' ROM, WWファイルの一つでもバージョンアップのための差分が無ければ、バージョンアップは無いものとする
            '' 必要差分はROM/WW/UIのどれもすべて存在しない場合にはバージョンアップの必要は無い
            Dim sameVersion As Boolean = False
            ' Iterates over a copy of the keys, because removing from a Dictionary while
            ' enumerating its Keys raises InvalidOperationException. Negative results stay, zero
            ' sets sameVersion and stays, positive results are removed. For A:-1, B:0, C:1, only C
            ' is dropped, SameVersion is True and UpgradeKeys is A and B.
            For Each key As String In New List(Of String)(compare.Keys)
                Dim value As Integer = compare(key)
                If value < 0 Then
                    Continue For
                ElseIf value = 0 Then
                    sameVersion = True
                Else
                    compare.Remove(key)
                End If
            Next
            ' Unnecessary is True only when every registered comparison was positive or none was
            ' registered.
            server.SetParameter("Unnecessary", compare.Count = 0)
            server.SetParameter("SameVersion", sameVersion)
            server.SetParameter("UpgradeKeys", New List(Of String)(compare.Keys))
            Dim targets As New Dictionary(Of String, String())
            For Each key As String In New List(Of String)(compare.Keys)
                ' Each remaining key maps to a pair of current version and archive version, in
                ' that order.
                targets.Add(key, New String() {versions(key), archiveVersions(key)})
            Next
            server.SetParameter("Upgrades", targets)
        End Sub

        <Invoke("check_upgrade_version")>
        Private Sub CheckUpgradeVersion(ByVal args As Object())
            ' Reads the flags left by compare_upgrade_version, with a missing flag counting as
            ' False. Unnecessary cancels outright; SameVersion first raises a cancellable
            ' ActionExecuting event and cancels only if a handler sets Cancel.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim action As ActionEntity = CType(args(1), ActionEntity)
            If CType(If(server.GetParameter("Unnecessary"), False), Boolean) Then
                Throw New ActionCancelException(action)
            End If
            If CType(If(server.GetParameter("SameVersion"), False), Boolean) Then
                Dim e As New ActionCancelEventArgs(server, action, False)
                OnActionExecuting(e)
                If e.Cancel Then
                    ' The process state is reset to Start before throwing, matching ConfirmCancel.
                    OnProcessStateChange(Control.ProcessState.Start)
                    Throw New ActionCancelException(action)
                End If
            End If
        End Sub

        <Invoke("skip_collection")> _
        Private Sub SkipCollection(ByVal args As Object())
            ' Keeps the following block when the key in args(4) is in the UpgradeKeys list;
            ' otherwise blanks the identifier and service of every later action up to the next
            ' Restore block. If compare_upgrade_version never stored UpgradeKeys, the list is
            ' Nothing and the block is always blanked.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim currentAction As ActionEntity = CType(args(1), ActionEntity)
            Dim actions As ActionCollection = CType(args(2), ActionCollection)
            Dim currentIndex As Integer = CType(args(3), Integer)
            Dim key As String = CType(args(4), String)
            Dim upgradeKeys As List(Of String) = CType(server.GetParameter("UpgradeKeys"), List(Of String))
            If upgradeKeys IsNot Nothing AndAlso upgradeKeys.Contains(key) Then
                Return
            End If
            ' 次のブロック先頭のコマンドを判別するため, 2つめから処理する
            For index As Integer = currentIndex + 1 To actions.Count - 1
                If actions(index).Block = Block.Restore Then
                    Exit For
                Else
                    ' 次のコマンドまで
                    With actions(index)
                        ''次のcommandまですべてのaction information項目を消去する
                        .Identifier = String.Empty
                        .Service = VALRIVIA.Framework.Net.Scripts.Service.Nothing
                    End With
                End If
            Next index
        End Sub

        ''Command='skip_collection_checkdefault', TargetIdentifier='$PreviewOptions.*;$summarypage_textbox', Parameter='1.82'
        <Invoke("skip_collection_checkdefault")> _
        Private Sub SkipCollectionWithCheckDefaultSetting(ByVal args As Object())
            ' Keeps the following block only when the SystemDefault property named by the
            ' reflection path in args(4) has a string form equal to args(5), compared ordinally;
            ' otherwise it blanks actions exactly as skip_collection does.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim currentAction As ActionEntity = CType(args(1), ActionEntity)
            Dim actions As ActionCollection = CType(args(2), ActionCollection)
            Dim currentIndex As Integer = CType(args(3), Integer)
            Dim keyReflection As String = CType(args(4), String)

            Dim systemDefault As SystemModelDefault = CType(server.GetParameter("SystemDefault"), SystemModelDefault)
            Dim defaultValue As Object = ReflectionUtils.GetPropertyValue(keyReflection, systemDefault)
            Dim option1 As String = CType(args(5), String)

            ' A property that resolves to Nothing never matches, so the block is blanked.
            If defaultValue IsNot Nothing AndAlso option1.Equals(defaultValue.ToString()) Then
                Return
            End If
            ' 次のブロック先頭のコマンドを判別するため, 2つめから処理する
            For index As Integer = currentIndex + 1 To actions.Count - 1
                If actions(index).Block = Block.Restore Then
                    Exit For
                Else
                    ' 次のコマンドまで
                    With actions(index)
                        ''次のcommandまですべてのaction information項目を消去する
                        .Identifier = String.Empty
                        .Service = VALRIVIA.Framework.Net.Scripts.Service.Nothing
                    End With
                End If
            Next index
        End Sub

#End Region

        <Invoke("delete_server_old_log")> _
        Private Sub DeleteServerOldLog(ByVal args As Object())
            ' Lists args(3) with the filter in args(4) and with the filter in args(5); only when
            ' both find entries are all args(4) matches deleted.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim currentAction As ActionEntity = CType(args(2), ActionEntity)
            Dim sourceDirectory As String = CType(args(3), String)

            ' 該当ディレクトリ内にALLログ(OLD_ALLログ)とBACnetログ(OLD_BACnetログ)が存在する場合, PIDファイルを削除する.
            Dim listingAll As Listing = client.List(CType(args(4), String), sourceDirectory, True)
            Dim listingBAC As Listing = client.List(CType(args(5), String), sourceDirectory, True)
            If listingAll.Count > 0 AndAlso listingBAC.Count > 0 Then
                For Each entry As ListEntry In listingAll
                    Dim directory As String = entry.Path
                    Dim nameSplitted As String() = entry.Name.Split("/")
                    ' For an absolute entry name, only its last path segment is passed as the file
                    ' name, with entry.Path as the directory.
                    Dim fileName As String = If(entry.Name.StartsWith("/"), nameSplitted(nameSplitted.Length - 1), entry.Name)
                    ' --- delete pid file.
                    client.Delete(directory, fileName)
                Next
            End If
        End Sub

        <Invoke("get_web_information")>
        Private Sub GetWebInformation(args As Object())
            ' args(1) holds semicolon-separated file names. The first downloaded file with status
            ' Update whose file name matches one of them, ignoring case, supplies the
            ' space-asterisk-space lines that WebVersionManager applies to the server.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim files As New List(Of FtpFile)
            For index As Integer = 2 To args.Length - 1
                files.AddRange(CType(args(index), FtpFile()))
            Next index
            Dim names As New List(Of String)(args(1).ToString().Split(";"c))
            ' Matching uses only the last segment of the remote name, so a file in any directory
            ' qualifies.
            Dim file As FtpFile = files.FindAll(Function(x) x.Status = FtpFileStatus.Update).Find(Function(x As FtpFile) names.Exists(Function(y As String) IO.Path.GetFileName(x.RemoteFileName).Equals(y, StringComparison.OrdinalIgnoreCase)))
            If file IsNot Nothing Then
                Dim contents As New List(Of String)
                Using reader As New IO.StreamReader(file.LocalStream)
                    While Not reader.EndOfStream AndAlso contents.Count <= 3
                        contents.Add(reader.ReadLine())
                    End While
                End Using

                Using stream As New System.IO.MemoryStream
                    Dim writer As New System.IO.StreamWriter(stream)
                    For Each content As String In contents
                        If content.StartsWith(" * ", StringComparison.InvariantCultureIgnoreCase) Then
                            ' Only the marker is removed here; the whole remaining line, not just
                            ' its first token, goes to WebVersionManager.
                            writer.WriteLine(content.Replace(" * ", ""))
                            writer.Flush()
                        End If
                    Next
                    stream.Seek(0, IO.SeekOrigin.Begin)
                    Dim manager As New WebVersionManager()
                    manager.SetWebInformation(server, stream)
                End Using
            End If
        End Sub

        <Invoke("set_parameter_web_version")>
        Private Sub SetParameterWebVersion(args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' Copies the server's WebVersion into the parameter under UpgradeManager's web key,
            ' where compare_upgrade_version looks for it.
            server.SetParameter(New UpgradeManager().GetWebKey(), server.WebVersion)
        End Sub

        <Invoke("set_bac_version")>
        Private Sub SetBacVersion(args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim key As String = CType(args(1), String)
            ' Version is taken from the parameter named by args(1); a missing or empty value
            ' raises InvalidOperationException.
            server.Version = CType(server.GetParameter(key), String)
            If String.IsNullOrEmpty(server.Version) Then
                Throw New InvalidOperationException("BACnetバージョンが取得出来ませんでした。")
            End If
        End Sub

        <Invoke("get_chiller_version_from_ctl")>
        Private Sub GetChillerRemoteVersionFromCtl(args As Object())
            ' Downloads the remote file in args(3) to a temporary file; its trimmed text becomes
            ' Version and is also stored under the key in args(4).
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim client As IFtpClient = CType(args(1), IFtpClient)
            Dim source As String = args(3).ToString()
            Dim key As String = args(4).ToString()
            Dim tempFile As String = Path.GetTempFileName()
            Try
                client.Get(source, tempFile)
                server.Version = System.IO.File.ReadAllText(tempFile).Trim()
                server.SetParameter(key, server.Version)
            Finally
                ' The temporary file is deleted whether or not the download and read succeed.
                System.IO.File.Delete(tempFile)
            End Try
        End Sub

        <Invoke("notify_cancelable")>
        Private Sub NotifyCancelableOperation(args As Object())
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            ' args(2) must be True or False in any letter case; other text makes Boolean.Parse
            ' throw FormatException.
            Dim option1 As Boolean = Boolean.Parse(args(2).ToString())
            If option1 Then
                OnStatusChanged(StatusChangeType.BeginCancel, server)
            Else
                OnStatusChanged(StatusChangeType.EndCancel, server)
            End If
        End Sub

        ''' <summary>
        ''' Gives listeners a chance to cancel between units of work: the event starts with Cancel
        ''' False, and a handler that sets it causes the state to reset to Start and an
        ''' ActionCancelException to be thrown.
        ''' </summary>
        Private Sub ConfirmCancel(ByVal server As ServerEntity, ByVal action As ActionEntity)
            Dim e As New ActionCancelEventArgs(server, action, False)
            OnActionExecuting(e)
            If e.Cancel Then
                OnProcessStateChange(Control.ProcessState.Start)
                Throw New ActionCancelException(action)
            End If
        End Sub

        ''' <summary>
        ''' Creates and loads a new FileMappingManager on every call, so a caller inside a loop
        ''' reloads the mappings each time.
        ''' </summary>
        Private Function GetMappingCollection(ByVal identifier As String) As FileMappingCollection
            Dim manager As New FileMappingManager
            manager.Load()
            Return manager.GetFileMapping(identifier)
        End Function

        ''' <summary>
        ''' Resolves a name keyword to a zip file name and directory through its ByRef parameters,
        ''' reports the result, and returns whether that file exists. The system keyword is refused
        ''' early when the server lacks the SystemData truncate flag.
        ''' </summary>
        Private Function TryGetZipFileName(ByVal server As ServerEntity, ByRef fileName As String, ByRef directory As String) As Boolean
            '' For Individual Truncate
            If String.Equals(fileName, "system") AndAlso (server.TruncateGroup And TruncateGroup.SystemData) <> TruncateGroup.SystemData Then
                Return False
            End If

            ' restore is compared ignoring case, while system and difference must be lower case
            ' exactly as written.
            If String.Equals(fileName, "restore", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = System.IO.Path.GetFileName(_recentFileName)
                directory = System.IO.Path.GetDirectoryName(_recentFileName)
            ElseIf String.Equals(fileName, "shipping", StringComparison.InvariantCultureIgnoreCase) _
                OrElse String.Equals(fileName, "system") _
                OrElse String.Equals(fileName, "difference") Then
                Dim manager As New VersionManager
                manager.Load()
                ' system appends _system and difference appends _difference to the version key;
                ' shipping appends nothing.
                Dim versionKeyPostfix As String = If(String.Equals(fileName, "system"), _
                                                     "_system", _
                                                     If(String.Equals(fileName, "difference"), "_difference", ""))
                Dim version As VersionEntity = Nothing
                Select Case server.SystemType
                    Case SystemTypes.Common
                        Select Case server.ServerType
                            Case ServerTypes.CommonController
                                Dim versionKey As String() = {server.Version, server.UIVersion, server.WebVersion, server.EMVersion, server.Language}
                                ' Empty parts are dropped before joining: Version 1.0, empty
                                ' UIVersion, WebVersion 2.1, no EMVersion and Language en give
                                ' 1.0_2.1_en, or 1.0_2.1_en_system for the system keyword.
                                Dim versionNumber As String = String.Join("_", Array.FindAll(versionKey, Function(v) Not String.IsNullOrEmpty(v)))
                                version = manager.GetVersion(server.SystemType, String.Concat(versionNumber, versionKeyPostfix))
                            Case Else
                                version = manager.GetVersion(server.SystemType, server.Version)
                        End Select
                    Case SystemTypes.TSC128_RTI
                        ' TSC128_RTI always uses Version_WebVersion without a postfix, and the
                        ' Case Else types use Version alone, so system and difference resolve to
                        ' the same entry as shipping for them.
                        Dim versionKey As String = String.Format("{0}_{1}", server.Version, server.WebVersion)
                        version = manager.GetVersion(server.SystemType, versionKey)
                    Case SystemTypes.BACResource
                        Dim versionKey As String() = {server.Version, server.Language}
                        Dim versionNumber As String = String.Join("_", Array.FindAll(versionKey, Function(v) Not String.IsNullOrEmpty(v)))
                        version = manager.GetVersion(server.SystemType, String.Concat(versionNumber, versionKeyPostfix))
                    Case Else
                        version = manager.GetVersion(server.SystemType, server.Version)
                End Select

                ' Without a matching entry, fileName stays the bare keyword and directory stays
                ' unchanged, so the existence check looks for a file literally named after the
                ' keyword.
                If version IsNot Nothing Then
                    Dim versionPath As String = IO.Path.Combine(AppUtils.GetAppPath(), version.Path)
                    fileName = IO.Path.GetFileName(versionPath)
                    directory = IO.Path.GetDirectoryName(versionPath)
                End If
            ElseIf String.Equals(fileName, "choice", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = "backup.zip"
                directory = server.RestoreDirectory
            ElseIf String.Equals(fileName, "update", StringComparison.InvariantCultureIgnoreCase) Then
                fileName = "versionup.zip"
                directory = server.RestoreDirectory
            Else
                ' Any other name gets .zip appended and stays in the caller's directory, normally
                ' _workDirectory.
                fileName = String.Concat(fileName, ".zip")
            End If
            ' The resolved file, truncate group and directory are reported before the existence
            ' check, so a missing file can be traced from the log.
            OnActionExecution(server, New ActionEntity() With {.Request = String.Format("[Use ZipFile] {0} / [Truncate] {1} / [Path] {2}", fileName, CType(server.TruncateGroup, TruncateGroup), directory)}, Nothing)
            Return IO.File.Exists(IO.Path.Combine(directory, fileName))
        End Function

        <Invoke("script_sleep")>
        Private Sub ScriptSleep(args As Object())
            ' args(2) is a whole number of seconds; non-numeric text leaves zero, which makes the
            ' sleep return at once.
            Dim second As Integer = 0
            Integer.TryParse(args(2).ToString(), second)
            System.Threading.Thread.Sleep(second * 1000)
        End Sub

        <Invoke("echo_check")>
        Private Sub CheckEcho(args As Object())
            ' Pings the server address until its reachability matches the action's Response: true
            ' waits for a reply, false waits for no reply. Retry is the time budget in seconds and
            ' Request the pause in milliseconds.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            Dim actionEntity As ActionEntity = CType(args(1), ActionEntity)
            Dim actionRetry As Integer = actionEntity.Retry
            Dim remain As Integer = actionRetry
            Dim interval As Integer = 1000
            ' TryParse sets interval to zero on failure, but the conditional then picks 1000, so a
            ' non-numeric Request gives a one-second pause.
            interval = If(Integer.TryParse(actionEntity.Request, interval), interval, 1000)
            Dim ping As New Ping()
            Dim pingCheck As Boolean = False
            Dim echoCheck As Boolean = False
            Dim watch As New Stopwatch()
            watch.Reset()
            watch.Start()
            Do
                Try
                    If ping.Send(server.Address).Status = IPStatus.Success Then
                        If actionEntity.Response.Equals("true", StringComparison.OrdinalIgnoreCase) Then
                            pingCheck = True
                        End If
                        echoCheck = True
                    Else
                        ' A non-success status is turned into an exception so that failed replies
                        ' and errors raised by Send share the Catch branch.
                        Throw New Exception
                    End If
                Catch exp As Exception
                    If actionEntity.Response.Equals("false", StringComparison.OrdinalIgnoreCase) Then
                        pingCheck = True
                    End If
                    echoCheck = False
                End Try
                ' Elapsed time is rounded to whole seconds; with Retry 10, pinging continues until
                ' rounded elapsed time exceeds ten seconds and remain turns negative.
                remain = actionRetry - Convert.ToInt32(watch.ElapsedMilliseconds / 1000)
                OnActionExecution(server, New ActionEntity With {.Service = actionEntity.Service, .Request = String.Format("Echo OK:{0} / PingCheck OK:{1} TimeRemain:{2}sec", echoCheck, pingCheck, remain)}, Nothing)
                If Not pingCheck AndAlso remain >= 0 Then
                    Threading.Thread.Sleep(interval)
                End If
            Loop While (Not pingCheck AndAlso remain >= 0)
            ' A Response other than true or false can never satisfy the check, so the loop runs
            ' out its time budget; the failure is raised unless IgnoreException is set.
            If Not pingCheck AndAlso Not actionEntity.IgnoreException Then
                Throw New ScriptException(actionEntity, New Exception("Ping応答に問題があります."))
            End If
        End Sub

        <Invoke("ip_change")>
        Private Sub ChangeIPAddress(args As Object())
            ' Copies the server Name into Address after confirming that it parses as an IP
            ' address, throwing ArgumentNullException or ArgumentException otherwise.
            Dim server As ServerEntity = CType(args(0), ServerEntity)
            If server.Name Is Nothing Then
                Throw New ArgumentNullException("ServerEntity.Name(NULL)")
            End If
            Dim address As String = server.Name.ToString()
            Dim address4 As System.Net.IPAddress = Nothing
            If Not System.Net.IPAddress.TryParse(address, address4) Then
                Throw New ArgumentException("ServerEntity.Name(IP)")
            End If
            server.Address = server.Name.ToString()
        End Sub

        ''' <summary>
        ''' Command definition filled by Load; it stays Nothing until Load runs, and the truncate
        ''' and specific-size operations call GetDevice on it.
        ''' </summary>
        Private _command As Midarel.Entity.Command

    End Class
End Namespace
