' Backs up, converts, restores and extracts a server's files according to a file-mapping set,
' using a password-protected zip in the work directory. Load picks the mapping set for an
' identifier from a mapping file, which is read as plain XML or decrypted first. Every other
' operation looks up each file in that set and checks its FileOperation flags to decide whether
' the file is converted, zipped, restored or extracted. Backup writes the chosen files into the
' zip, together with a backup.txt log and a version.txt record of the server. Restore, CheckExists
' and Extract read that log back to decide which entries to take out. Load must run and Server
' must be set before any other call, because those calls use _fileMappingCollection, _server and
' _systemDefault.
Imports System.IO
Imports VALRIVIA.Framework.Net.Ftp
Imports VALRIVIA.Framework.Security.Cryptography
Imports VALRIVIA.Framework.Serialization
Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.Manager
Imports Midarel.SFC.Entity

Namespace SFC.Manager

    Public Class ManufactureManager

        ''' <summary>
        ''' Name of the skip log. AddSkipTxt keeps it as a file in the work directory and also
        ''' writes it at the root of the zip.
        ''' </summary>
        Private Const SkipTextFileName As String = "skip.txt"

        ''' <summary>
        ''' Mapping set chosen by Load. It is Nothing until a Load call finds a matching identifier,
        ''' and every other operation dereferences it.
        ''' </summary>
        Private _fileMappingCollection As FileMappingCollection
        Private _path As String
        ''' <summary>
        ''' Cached by the first Load call, so later Load calls with other identifiers search the
        ''' same collection without reading the mapping file again.
        ''' </summary>
        Private _organizeCollection As OrganizeCollection

        ''' <summary>
        ''' Folder that Backup and Download read files from by default. The zip and the temporary
        ''' backup.txt, version.txt and skip.txt files are also placed here.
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
        ''' Combined with WorkDirectory every time a ZipStream is opened.
        ''' </summary>
        Private _zipFileName As String = "backup.zip"
        Public Property ZipFileName() As String
            Get
                Return _zipFileName
            End Get
            Set(ByVal value As String)
                _zipFileName = value
            End Set
        End Property

        ''' <summary>
        ''' Passed to ZipStream on each open of the archive, so reading and writing must use the
        ''' same value.
        ''' </summary>
        Private _password As String
        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        Private _server As ServerEntity
        Public Property Server() As ServerEntity
            Get
                Return _server
            End Get
            Set(ByVal value As ServerEntity)
                ' The server must carry a SystemModelDefault under "SystemDefault". Its template
                ' path is needed by every LogStream, VersionStream and ActualFileStream in this
                ' class.
                Dim d As SystemModelDefault = TryCast(value.GetParameter("SystemDefault"), SystemModelDefault)
                If d Is Nothing Then Throw New InvalidOperationException("システムのデフォルト設定が見つかりませんでした。SystemDefault に SystemModelDefault 型のオブジェクトを設定してください。")
                ' Both fields are assigned only after the check passes, so a rejected value leaves
                ' the earlier server and defaults in place.
                _server = value
                _systemDefault = d
            End Set
        End Property

        Private _systemDefault As SystemModelDefault

        Public Sub New()
            ' Joins the application folder and the "Mapping" setting with a backslash. For
            ' example, "C:\App" and "map.dat" give "C:\App\map.dat".
            _path = String.Format("{0}\{1}", AppUtils.GetAppPath(), AppUtils.GetAppSetting("Mapping"))
        End Sub

        Public Sub Load(ByVal identifier As String)
            If _organizeCollection Is Nothing Then
                ' The extension alone selects the format: a name ending in ".xml" in any case is
                ' parsed directly, and any other name is treated as encrypted XML.
                If _path.EndsWith(".xml", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim f As New XmlFileSerializer(Of OrganizeCollection)
                    _organizeCollection = f.Deserialize(_path)
                Else
                    Using fs As New FileStream(_path, FileMode.Open, FileAccess.Read)
                        Using ms As New MemoryStream
                            ' VB declares arrays by their upper bound, so Length - 1 gives a
                            ' buffer as long as the whole file.
                            Dim buffer(fs.Length - 1) As Byte
                            fs.Read(buffer, 0, buffer.Length)
                            Dim rijndael As New RijndaelManager
                            ' The decrypted bytes end up in ms. They are copied into a fresh
                            ' stream at position 0 so the deserializer reads from the start.
                            rijndael.Decrypt(ms, buffer, "MAPPING_KEY_PLACEHOLDER")
                            Using ms2 As New MemoryStream(ms.ToArray)
                                Dim f As New XmlFileSerializer(Of OrganizeCollection)
                                _organizeCollection = f.Deserialize(ms2)
                            End Using
                        End Using
                    End Using
                End If
            End If
            ' The loop does not stop at a match, so with duplicate identifiers the last one wins.
            ' The comparison is ordinal and case-sensitive. With no match, the earlier mapping set
            ' stays in place.
            For Each organize In _organizeCollection.Items
                If String.Equals(organize.Identifier, identifier) Then
                    _fileMappingCollection = organize.Items
                End If
            Next
        End Sub

        Public Sub Backup()
            ' Conversion is on by default.
            Backup(True)
        End Sub

        Public Sub Backup(ByVal isConvert As Boolean)
            Dim archiveFiles As New ArchiveFileCollection
            archiveFiles.AddAllFiles(_workDirectory)
            ' Conversion runs over the same entries before they are compressed.
            If isConvert = True Then Convert(archiveFiles)
            Compress(archiveFiles)
        End Sub

        Public Sub Backup(ByVal files As FtpFile())
            Backup(files, True)
        End Sub

        Public Sub Backup(ByVal files As FtpFile(), ByVal isConvert As Boolean)
            Dim archiveFiles As New ArchiveFileCollection
            archiveFiles.AddFtpFiles(files)
            If isConvert = True Then Convert(archiveFiles)
            Compress(archiveFiles)
            ' The caller's FTP streams are closed only after Compress has read them.
            For Each file As FtpFile In files
                If file.LocalStream IsNot Nothing Then file.LocalStream.Close()
            Next
        End Sub

        Private Sub Compress(ByVal collection As ArchiveFileCollection)
            Using zipStream As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)
                Dim logCollection As New LogCollection
                Dim backupLogPath As String = Path.Combine(_workDirectory, "backup.txt")
                ' The existing backup.txt is read first, so this run's entries are appended to the
                ' log left by earlier Backup or Download calls.
                Using logStream As New LogStream(backupLogPath, _systemDefault.GetTemplateFullPath)
                    logStream.Read(logCollection)
                End Using
                '******************************************************
                '生成バックアップファイル
                '******************************************************
                For Each item As ArchiveFileEntry In collection
                    ' Files with no mapping, or whose mapping lacks the Zip flag, are left out of
                    ' both the archive and the log.
                    Dim entity As FileMappingEntity = _fileMappingCollection.GetFileMapping(item.FullName)

                    If entity IsNot Nothing AndAlso (entity.FileOperation And FileOperation.Zip) = FileOperation.Zip Then
                        Dim log As New LogEntity
                        ' The log name uses "/" and drops the colon, for example "C:\data\a.csv"
                        ' becomes "C/data/a.csv". Restore later puts the colon back. The entry
                        ' name drops only the colon.
                        log.FileName = item.FullName.Replace(Path.DirectorySeparatorChar, "/").Replace(":", "")
                        log.Size = item.Length
                        log.LastWriteDate = item.LastWriteTime
                        log.IsSuccess = True
                        If (entity.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then
                            ' Only entries with IsRestore set are returned by Restore. The flag
                            ' copies the mapping's UnZip bit.
                            log.IsRestore = True
                        End If
                        logCollection.Add(log)
                        zipStream.Write(item.Stream, item.FullName.Replace(":", ""))
                    End If
                Next
                ' The whole log is rewritten to disk, then its bytes are read back and stored as
                ' backup.txt at the root of the archive.
                Using logStream As New LogStream(backupLogPath, _systemDefault.GetTemplateFullPath)
                    logStream.Write(logCollection)
                End Using
                Dim backupLogStream As New MemoryStream(System.IO.File.ReadAllBytes(backupLogPath))
                zipStream.Write(New ArchiveFileEntry("backup.txt", backupLogStream))

                '******************************************************
                '生成サーバー情報
                '******************************************************
                Dim versionPath As String = Path.Combine(_workDirectory, "version.txt")
                ' version.txt records the current server. Restore compares it against the running
                ' server before taking anything out.
                Using versionStream As New VersionStream(versionPath, _systemDefault.GetTemplateFullPath)
                    versionStream.Write(_server)
                End Using
                Dim versionLogStream As New MemoryStream(System.IO.File.ReadAllBytes(versionPath))
                zipStream.Write(New ArchiveFileEntry("version.txt", versionLogStream))
            End Using
        End Sub

        Public Sub Convert()
            Dim archiveFiles As New ArchiveFileCollection
            archiveFiles.AddAllFiles(_workDirectory)
            Convert(archiveFiles)
        End Sub

        Public Sub Convert(ByVal files As FtpFile())
            Dim archiveFiles As New ArchiveFileCollection
            archiveFiles.AddFtpFiles(files)
            Convert(archiveFiles)
        End Sub

        Private Sub Convert(ByVal entryCollection As ArchiveFileCollection)
            ' A new report manager is loaded for the server's system type on every call, so Server
            ' must be set first.
            Dim reportManager As New ReportFileManager
            reportManager.WorkDirectory = _workDirectory
            reportManager.Load(Server.SystemType)
            For Each item As ArchiveFileEntry In entryCollection
                Dim entity As FileMappingEntity = _fileMappingCollection.GetFileMapping(item.FullName)

                If entity IsNot Nothing AndAlso (entity.FileOperation And FileOperation.Convert) = FileOperation.Convert Then
                    ' FTP entries carry an open stream and are converted from it. Local entries
                    ' are converted by path.
                    If item.Stream IsNot Nothing Then
                        reportManager.Output(item.FullName, entity.ReportType, item.Stream)
                    Else
                        reportManager.Output(item.FullName, entity.ReportType)
                    End If
                End If
            Next
        End Sub

        Public Sub Download()
            Dim archiveFiles As New ArchiveFileCollection
            archiveFiles.AddAllFiles(_workDirectory)
            Download(archiveFiles)
        End Sub

        Public Sub Download(ByVal files As FtpFile())
            Dim archiveFiles As New ArchiveFileCollection
            archiveFiles.AddFtpFiles(files)
            Download(archiveFiles)
            For Each file As FtpFile In files
                If file.LocalStream IsNot Nothing Then file.LocalStream.Close()
            Next
        End Sub

        Private Sub Download(ByVal collection As ArchiveFileCollection)
            ' Conversion runs first. After that, every mapped entry is logged whatever its Zip
            ' flag. Unlike Compress, the colon is kept in the name, for example "C:/data/a.csv".
            Convert(collection)
            Dim logCollection As New LogCollection
            For Each item As ArchiveFileEntry In collection
                Dim entity As FileMappingEntity = _fileMappingCollection.GetFileMapping(item.FullName)
                If entity IsNot Nothing Then
                    Dim log As New LogEntity
                    log.FileName = item.FullName.Replace(Path.DirectorySeparatorChar, "/")
                    log.Size = item.Length
                    log.LastWriteDate = item.LastWriteTime
                    log.IsSuccess = True
                    If (entity.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then
                        log.IsRestore = True
                    End If
                    logCollection.Add(log)
                End If
            Next
            Dim logPath As String = Path.Combine(_workDirectory, "backup.txt")
            ' The existing backup.txt is not read first, so the log holds only this collection.
            Using logStream As New LogStream(logPath, _systemDefault.GetTemplateFullPath)
                logStream.Write(logCollection)
            End Using
        End Sub

        Public Function Restore() As ArchiveFileCollection
            Dim result As New ArchiveFileCollection
            Using zipStream As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)
                ' Each Read loads the named entry into BaseStream. The stream handed to
                ' VersionStream therefore holds version.txt.
                zipStream.Read("version.txt")
                Dim serviceVersion As New ServerEntity
                Using serviceStream As New VersionStream(zipStream.BaseStream, _systemDefault.GetTemplateFullPath)
                    serviceStream.Read(serviceVersion)
                End Using
                ' Only the first character of the versions is compared. For example, an archive at
                ' "2.5.1" passes against a server at "2.0", but fails against "3.0". An empty
                ' server version makes Substring throw.
                If serviceVersion.Version.StartsWith(_server.Version.Substring(0, 1)) = False Then
                    Throw New ApplicationException("version")
                End If

                zipStream.Read("backup.txt")
                Dim backupLogCollection As New LogCollection
                Using backupLogStream As New LogStream(zipStream.BaseStream, _systemDefault.GetTemplateFullPath)
                    backupLogStream.Read(backupLogCollection)
                End Using

                For Each log As LogEntity In backupLogCollection
                    ' An entry is taken out only when the log marks it for restore and the archive
                    ' holds it under the logged "/" name.
                    If log.IsRestore = True AndAlso zipStream.Exists(log.FileName) = True Then
                        Dim entity As FileMappingEntity = _fileMappingCollection.GetFileMapping(log.FileName.Replace("/", Path.DirectorySeparatorChar))

                        If entity IsNot Nothing AndAlso (entity.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then
                            zipStream.Read(log.FileName)
                            ' The bytes are copied out because the next Read reuses BaseStream.
                            Dim stream As New MemoryStream(zipStream.BaseStream.ToArray)
                            ' Returned names get their drive colon back, for example
                            ' "C/data/a.csv" becomes "C:/data/a.csv".
                            result.Add(New ArchiveFileEntry(AddVolumeSeparatorChar(log.FileName), stream))
                        End If
                    End If
                Next
            End Using
            Return result
        End Function

        ''' <summary>
        ''' For each mapping, the archive entry at Path/Name is read as a list of expected files.
        ''' Entries already named in backup.txt are removed, and the entries that remain are
        ''' returned.
        ''' </summary>
        Public Function CheckExists() As ActualFileCollection
            Dim result As New ActualFileCollection
            Using zipStream As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)
                zipStream.Read("backup.txt")
                Dim backupLogCollection As New LogCollection
                Using backupLogStream As New LogStream(zipStream.BaseStream, _systemDefault.GetTemplateFullPath)
                    backupLogStream.Read(backupLogCollection)
                End Using

                For Each entity As FileMappingEntity In _fileMappingCollection
                    ' For example, Path "data" and Name "list.txt" give "data\list.txt", which is
                    ' then turned into "data/list.txt" to match archive names.
                    Dim relatively As String = Path.Combine(entity.Path, entity.Name)
                    relatively = relatively.Replace("\"c, "/"c)

                    If zipStream.Exists(relatively) = True Then
                        zipStream.Read(relatively)
                        Dim fileCol As New ActualFileCollection
                        Using fileStream As New ActualFileStream(zipStream.BaseStream, _systemDefault.GetTemplateFullPath)
                            fileStream.Read(fileCol)
                        End Using
                        For Each actualEntry As ActualFileEntity In fileCol
                            actualEntry.ReportType = entity.ReportType
                        Next
                        Dim monthDictionary As New Dictionary(Of String, Integer)
                        Dim monthCount As Integer = 0
                        ' The upper bound is evaluated once, and index - monthCount steps back
                        ' past removed items. For example, with three entries where the first has
                        ' Year 0, index 0 removes it, and index 1 then reads fileCol(0), which was
                        ' the second entry.
                        For index As Integer = 0 To fileCol.Count - 1
                            Dim actualEntry As ActualFileEntity = fileCol(index - monthCount)
                            ' Entries with Year 0 are dropped without being matched against the
                            ' log.
                            If actualEntry.Year = 0 Then
                                fileCol.Remove(actualEntry)
                                monthCount = monthCount + 1
                                Continue For
                            End If
                            Dim relative As String = String.Empty
                            Select Case entity.ReportType
                                Case ReportType.Daily
                                    ' Daily names are a four-digit year, a two-digit month and a
                                    ' two-digit day.
                                    relative = String.Format("{0:D4}{1:D2}{2:D2}", actualEntry.Year, actualEntry.Month, actualEntry.Day)
                                Case ReportType.Monthly
                                    ' A monthly entry with Count 0 uses "M_" plus year and month.
                                    ' Each repeat of the same month adds a suffix from
                                    ' StringUtils.ToAlphabet(1), then ToAlphabet(2), and so on. A
                                    ' nonzero Count is appended as two digits, for example "_03".
                                    If actualEntry.Count = 0 Then
                                        relative = String.Format("M_{0:D4}{1:D2}", actualEntry.Year, actualEntry.Month)
                                        If monthDictionary.ContainsKey(relative) Then
                                            Dim number As Integer = monthDictionary(relative) + 1
                                            monthDictionary(relative) = number
                                            relative = String.Format("M_{0:D4}{1:D2}_{2}", actualEntry.Year, actualEntry.Month, StringUtils.ToAlphabet(number))
                                        Else
                                            monthDictionary.Add(relative, 0)
                                        End If
                                    Else
                                        relative = String.Format("M_{0:D4}{1:D2}_{2:D2}", actualEntry.Year, actualEntry.Month, actualEntry.Count)
                                    End If
                            End Select
                            ' For report types other than Daily and Monthly, relative stays empty,
                            ' so only SearchPattern is matched.
                            relative = String.Concat(relative, entity.SearchPattern)
                            ' Any log name that ends with the built suffix counts as already
                            ' backed up, and the entry is removed.
                            For Each logEntity As LogEntity In backupLogCollection
                                If logEntity.FileName.EndsWith(relative) = True Then
                                    fileCol.Remove(actualEntry)
                                    monthCount = monthCount + 1
                                    Exit For
                                End If
                            Next
                        Next
                        ' Results gather the remaining entries across all mappings.
                        result.AddRange(fileCol)
                    End If
                Next
            End Using
            Return result
        End Function

        ''' <summary>
        ''' Writes into the work directory every entry that backup.txt lists, the archive holds, and
        ''' whose mapping has UnZip.
        ''' </summary>
        Public Sub Extract()
            Using zipStream As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)
                zipStream.Read("backup.txt")
                Dim backupLogCollection As New LogCollection
                Using backupLogStream As New LogStream(zipStream.BaseStream, _systemDefault.GetTemplateFullPath)
                    backupLogStream.Read(backupLogCollection)
                End Using
                For Each logEntity As LogEntity In backupLogCollection
                    If zipStream.Exists(logEntity.FileName) Then
                        Dim entity As FileMappingEntity = _fileMappingCollection.GetFileMapping(logEntity.FileName.Replace("/", Path.DirectorySeparatorChar))

                        If entity IsNot Nothing AndAlso (entity.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then
                            ' By default only the last "/" segment is kept, so "C:/data/a.csv" is
                            ' written as "a.csv" directly in the work directory.
                            Dim fullName As String = logEntity.FileName.Substring(logEntity.FileName.LastIndexOf("/"c) + 1)
                            Dim path2 As String = Path.Combine(_workDirectory, fullName)
                            ' With Filter, the file goes under a subfolder named by entity.Name.
                            ' If SerialNumber is also set, the last segment of Name becomes the
                            ' file name and the rest becomes the folder. For example, "out\x.csv"
                            ' gives folder "out" and file "x.csv".
                            If (entity.FileOperation And FileOperation.Filter) = FileOperation.Filter Then
                                Dim filterPath As String = entity.Name
                                If (entity.FileOperation And FileOperation.SerialNumber) = FileOperation.SerialNumber Then
                                    Dim filterNameArray() As String = entity.Name.Split(Path.DirectorySeparatorChar)
                                    fullName = filterNameArray(filterNameArray.Length - 1)
                                    filterPath = String.Join(Path.DirectorySeparatorChar, filterNameArray, 0, filterNameArray.Length - 1)
                                End If
                                Dim filterFullPath As String = Path.Combine(_workDirectory, filterPath)
                                ' The target folder is created when missing, so Extract can write
                                ' into a fresh work directory.
                                If Directory.Exists(filterFullPath) = False Then Directory.CreateDirectory(filterFullPath)
                                path2 = Path.Combine(filterFullPath, fullName)
                            End If
                            zipStream.Extract(logEntity.FileName, path2)
                        End If
                    End If
                Next
            End Using
        End Sub

        ''' <summary>
        ''' アップロードする準備を行います。
        ''' </summary>
        ''' <param name="path">アップロードする公開フォルダのパス</param>
        Public Function Upload(ByVal path As String) As ArchiveFileCollection
            ' Takes the top-level files of the work directory and keeps those whose name, placed
            ' under the given public folder, matches a mapping.
            Dim collection As New ArchiveFileCollection
            Dim zipInfo As New DirectoryInfo(_workDirectory)
            For Each fileInfo As FileInfo In zipInfo.GetFiles("*.*")
                collection.Add(New ArchiveFileEntry(fileInfo.FullName))
            Next

            Dim sortedList As New SortedList(Of Integer, ArchiveFileEntry)
            For Each item As ArchiveFileEntry In collection
                ' For example, path "pub/out" and name "a.csv" give "pub\out\a.csv" for the
                ' lookup.
                Dim fullName As String = String.Format("{0}\{1}", path.Replace("/", System.IO.Path.DirectorySeparatorChar), item.Name)
                Dim entity As FileMappingEntity = _fileMappingCollection.GetFileMapping(fullName)
                If entity IsNot Nothing AndAlso System.IO.File.Exists(item.FullName) = True Then
                    ' Keys are mapping positions, so files come back in mapping-file order. Two
                    ' files matching the same mapping give a duplicate key, and SortedList.Add
                    ' throws ArgumentException.
                    Dim index As Integer = _fileMappingCollection.IndexOf(entity)
                    sortedList.Add(index, item)
                End If
            Next

            Dim list As New ArchiveFileCollection
            list.AddRange(sortedList.Values)

            Return list
        End Function

        Public Function UploadMultiFile(ByVal path As String) As ArchiveFileCollection
            Dim collection As New ArchiveFileCollection
            Dim zipInfo As New DirectoryInfo(_workDirectory)
            For Each fileInfo As FileInfo In zipInfo.GetFiles("*.*")
                collection.Add(New ArchiveFileEntry(fileInfo.FullName))
            Next

            Dim sortedList As New SortedList(Of Integer, ArchiveFileEntry)
            For Each item As ArchiveFileEntry In collection
                Dim fullName As String = System.IO.Path.Combine(path.Replace("/", System.IO.Path.DirectorySeparatorChar), item.Name)
                Dim entity As FileMappingEntity = _fileMappingCollection.GetFileMapping(fullName)
                If entity IsNot Nothing AndAlso System.IO.File.Exists(item.FullName) = True Then
                    ' Each mapping gets its own band of keys. Its position is multiplied by the
                    ' file count, and the first free offset in that band is used. For example,
                    ' with 4 files and mapping index 2, the keys are 8 to 11. At most Count files
                    ' fall in one band, so bands never overlap.
                    Dim index As Integer = _fileMappingCollection.IndexOf(entity) * collection.Count
                    For i As Integer = 0 To collection.Count - 1
                        If sortedList.ContainsKey(index + i) Then Continue For
                        sortedList.Add(index + i, item)
                        Exit For
                    Next
                End If
            Next

            Dim list As New ArchiveFileCollection
            list.AddRange(sortedList.Values)

            Return list
        End Function

        Public Sub AddSkipTxt(ByVal skipList As LogCollection)
            ' An empty list leaves both skip.txt and the archive untouched.
            If skipList.Count = 0 Then Return
            Using zipStream As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)
                Dim logCollection As New LogCollection
                Dim tempFilePath As String = Path.Combine(_workDirectory, SkipTextFileName)
                Using logStream As New LogStream(tempFilePath, _systemDefault.GetTemplateFullPath)
                    ' The existing skip.txt in the work directory is read first, so new entries
                    ' are appended. The whole file is then written into the archive.
                    logStream.Read(logCollection)
                End Using

                logCollection.AddRange(skipList)
                Using logStream As New LogStream(tempFilePath, _systemDefault.GetTemplateFullPath)
                    logStream.Write(logCollection)
                End Using

                Dim stream As New MemoryStream(System.IO.File.ReadAllBytes(tempFilePath))
                zipStream.Write(New ArchiveFileEntry(SkipTextFileName, stream))
            End Using
        End Sub

        Public Sub AddEmptyDirectory(ByVal rootCollection As List(Of String))

            If rootCollection.Count = 0 Then Return

            ' Staging folder under the system temp path. It is deleted first so that no earlier
            ' tree is added to the archive.
            Dim addPath As String = Path.Combine(Path.GetTempPath, Path.Combine(Global.Midarel.My.Application.Info.CompanyName, "AddPath"))
            If Directory.Exists(addPath) Then
                Directory.Delete(addPath, True)
            End If


            Using zipStream As New ZipStream(Path.Combine(_workDirectory, _zipFileName), _password)
                For Each root In rootCollection
                    ' The leading "/" and any colons are stripped, for example "/C:/logs/old"
                    ' becomes "C/logs/old". Blank names and names the archive already holds are
                    ' skipped.
                    Dim dirPath As String = root.TrimStart("/"c).Replace(":", "")
                    If String.IsNullOrEmpty(dirPath.Trim) = True OrElse zipStream.Exists(dirPath) Then Continue For

                    Dim empty As String = Path.Combine(addPath, dirPath.Replace("/", Path.DirectorySeparatorChar))

                    Directory.CreateDirectory(empty)

                    Dim directoryName As String = empty
                    ' Walks up from the deepest folder until it reaches the one just under
                    ' addPath. For "C\logs\old", the third step reaches "C". The staging root is
                    ' then added, and that tree is deleted so the next root is staged alone.
                    For Each dir As String In empty.Split(Path.DirectorySeparatorChar)
                        Dim current As New DirectoryInfo(directoryName)
                        If addPath.Equals(current.Parent.FullName) Then
                            zipStream.AddFolder(current.Parent.FullName)
                            current.Delete(True)
                            Exit For
                        Else
                            directoryName = current.Parent.FullName
                        End If
                    Next
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Only the C and D drive letters get their colon back. Names with other letters are
        ''' returned unchanged.
        ''' </summary>
        Private Function AddVolumeSeparatorChar(ByVal path As String) As String
            Dim result As String = path
            If result.StartsWith("C/") Then
                result = "C:/" + result.Substring(2)
            ElseIf result.StartsWith("D/") Then
                result = "D:/" + result.Substring(2)
            End If
            Return result
        End Function
    End Class
End Namespace
