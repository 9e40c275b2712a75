' Packs files from the work directory, or files fetched over FTP, into a password-protected zip in
' the work directory, and reads that zip back for restore, extract and existence checks. Each
' file's fate is decided by the FileOperation flags of its mapping in the collection that Load
' builds, so Load must run before any operation that looks up a mapping. Every log, version and
' actual-file stream takes its template path from the SystemModelDefault captured when Server is
' assigned, so Server must also be set first. Backups write a backup.txt log, plus version.txt
' when the server has a version, and the reading methods drive their loops from that log.
Imports VALRIVIA.Framework.Net.Ftp
Imports VALRIVIA.Framework.Util
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.Manager
Imports Midarel.SFC.Entity
Imports VALRIVIA.Framework.Collections

Namespace Manager

    ''' <summary>
    ''' Holds per-instance state: the mapping collection stays Nothing until Load runs, and the
    ''' server and its default settings stay Nothing until Server is assigned.
    ''' </summary>
    Public Class ManufactureManager

        ''' <summary>
        ''' Used both as a file name inside the work directory and as the entry name inside the zip.
        ''' </summary>
        Private Const SkipTextFileName As String = "skip.txt"

        Private _fileMappingCollection As FileMappingCollection
        Private _workDirectory As String
        ''' <summary>
        ''' The archive always lives in the work directory under this name, for both writing and
        ''' reading.
        ''' </summary>
        Private _zipFileName As String = "backup.zip"
        Private _password As String
        Private _server As ServerEntity
        ''' <summary>
        ''' Assigned only by the Server setter, together with _server, so the two always describe
        ''' the same server.
        ''' </summary>
        Private _systemDefault As SystemModelDefault

        Public Property WorkDirectory() As String
            Get
                Return _workDirectory
            End Get
            Set(ByVal value As String)
                _workDirectory = value
            End Set
        End Property

        Public Property ZipFileName() As String
            Get
                Return _zipFileName
            End Get
            Set(ByVal value As String)
                _zipFileName = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return _password
            End Get
            Set(ByVal value As String)
                _password = value
            End Set
        End Property

        Public Property Server() As ServerEntity
            Get
                Return _server
            End Get
            Set(ByVal value As ServerEntity)
                ' Both checks run before either field is written, so a rejected value leaves the
                ' previous server and default settings in place.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                Dim systemDefault As SystemModelDefault = TryCast(value.GetParameter("SystemDefault"), SystemModelDefault)
                If systemDefault Is Nothing Then
                    Throw New InvalidOperationException("システムのデフォルト設定が見つかりませんでした。SystemDefault に SystemModelDefault 型のオブジェクトを設定してください。")
                End If

                _server = value
                _systemDefault = systemDefault
            End Set
        End Property

        ''' <summary>
        ''' When True, CheckZipVersion blanks the UI, Web and EM versions read from the archive
        ''' before validating.
        ''' </summary>
        Public Property ValidateMainVersionOnly As Boolean = False
        ''' <summary>
        ''' When True, CheckZipVersion validates the archived versions against the system default
        ''' software version instead of the current server.
        ''' </summary>
        Public Property UseSystemDefaultCheckVersion As Boolean = False

        ''' <summary>
        ''' A new FileMappingManager is built and loaded on each call, and the collection for the
        ''' identifier replaces any earlier one.
        ''' </summary>
        Public Sub Load(ByVal identifier As String)
            Dim fileMappingManager As New FileMappingManager
            fileMappingManager.Load()

            _fileMappingCollection = fileMappingManager.GetFileMapping(identifier)
        End Sub

#Region "Backup"

        ''' <summary>
        ''' Converts before compressing by default.
        ''' </summary>
        Public Sub Backup()
            Backup(True)
        End Sub

        ''' <summary>
        ''' The collection is built from the work directory. Conversion, when requested, runs before
        ''' compression, and both read the same entries.
        ''' </summary>
        Public Sub Backup(ByVal isConvert As Boolean)
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddAllFiles(_workDirectory, 0)

            If isConvert Then
                Convert(archiveFileCollection)
            End If

            Compress(archiveFileCollection)
        End Sub

        Public Sub Backup(ByVal files() As FtpFile)
            Backup(files, True)
        End Sub

        ''' <summary>
        ''' The FTP local streams are closed only after Compress has read them, and only those that
        ''' are not Nothing.
        ''' </summary>
        Public Sub Backup(ByVal files() As FtpFile, ByVal isConvert As Boolean)
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddFtpFiles(files)

            If isConvert Then
                Convert(archiveFileCollection)
            End If

            Compress(archiveFileCollection)

            For Each file As FtpFile In files
                If file.LocalStream IsNot Nothing Then
                    file.LocalStream.Close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads any existing backup.txt first, so new entries are appended to the earlier log.
        ''' Only entries whose mapping has the Zip flag are logged and compressed. The merged log is
        ''' then written back to disk and added to the zip, followed by version.txt when the server
        ''' has a version.
        ''' </summary>
        Private Sub Compress(ByVal collection As ArchiveFileCollection)
            Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)

                Dim logCollection As New LogCollection
                Dim logFilePath As String = IO.Path.Combine(_workDirectory, "backup.txt")

                Using logStream As New LogStream(logFilePath, _systemDefault.GetTemplateFullPath)
                    logStream.Read(logCollection)
                End Using

                For Each entry As ArchiveFileEntry In collection

                    Dim fileMapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)

                    If fileMapping IsNot Nothing AndAlso (fileMapping.FileOperation And FileOperation.Zip) = FileOperation.Zip Then

                        ' log entry
                        Dim logEntity As New LogEntity
                        ' The log name uses '/' separators and drops the volume colon. For
                        ' example, "C:\data\a.csv" becomes "C/data/a.csv", and
                        ' AddVolumeSeparatorChar later turns it back into "C:/data/a.csv".
                        logEntity.FileName = entry.FullName.Replace(IO.Path.DirectorySeparatorChar, "/").Replace(":", "")
                        logEntity.Size = entry.Length
                        logEntity.LastWriteDate = entry.LastWriteTime
                        logEntity.IsSuccess = True
                        ' IsRestore marks the files that Restore and RestoreWithChildren will
                        ' later consider, and only files whose mapping also carries UnZip get it.
                        If (fileMapping.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then
                            logEntity.IsRestore = True
                        End If
                        logCollection.Add(logEntity)

                        ' compress
                        zip.Write(entry.Stream, entry.FullName.Replace(":", ""))
                    End If
                Next

                ' write log
                Using logStream As New LogStream(logFilePath, _systemDefault.GetTemplateFullPath)
                    ' A separate LogStream is opened for writing after the reading one has been
                    ' disposed.
                    logStream.Write(logCollection)
                End Using

                ' zip
                Dim logMemoryStream As New IO.MemoryStream(IO.File.ReadAllBytes(logFilePath))
                zip.Write(New ArchiveFileEntry("backup.txt", logMemoryStream))

                ' Uses the same non-empty version condition as CheckZipVersion, so archives
                ' written without a version are not version-checked when a server without a
                ' version reads them.
                If Not String.IsNullOrEmpty(_server.Version) Then
                    Dim versionFilePath As String = IO.Path.Combine(_workDirectory, "version.txt")

                    Using versionStream As New VersionStream(versionFilePath, _systemDefault.GetTemplateFullPath)
                        versionStream.Write(_server)
                    End Using

                    Dim versionMemoryStream As New IO.MemoryStream(IO.File.ReadAllBytes(versionFilePath))
                    zip.Write(New ArchiveFileEntry("version.txt", versionMemoryStream))
                End If
            End Using
        End Sub

#End Region

#Region "Convert"

        ''' <summary>
        ''' Converts every file under the work directory without archiving it.
        ''' </summary>
        Public Sub Convert()
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddAllFiles(_workDirectory, 0)

            Convert(archiveFileCollection)
        End Sub

        Public Sub Convert(ByVal files() As FtpFile)
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddFtpFiles(files)

            Convert(archiveFileCollection)
        End Sub

        ''' <summary>
        ''' The ReportFileManager is loaded for the current server's system type, so Server must be
        ''' set. Only mappings with the Convert flag are processed. An entry that carries a stream
        ''' passes it on; otherwise the manager receives only the file name and report type.
        ''' </summary>
        Private Sub Convert(ByVal entryCollection As ArchiveFileCollection)

            Dim manager As New ReportFileManager
            manager.WorkDirectory = _workDirectory
            manager.Load(Server.SystemType)

            For Each entry As ArchiveFileEntry In entryCollection

                Dim fileMapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)

                If fileMapping IsNot Nothing AndAlso (fileMapping.FileOperation And FileOperation.Convert) = FileOperation.Convert Then

                    If entry.Stream IsNot Nothing Then
                        manager.Output(entry.FullName, fileMapping.ReportType, entry.Stream)
                    Else
                        manager.Output(entry.FullName, fileMapping.ReportType)
                    End If

                End If
            Next

        End Sub

#End Region

#Region "Download"

        Public Sub Download()
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddAllFiles(_workDirectory, 0)

            Download(archiveFileCollection)
        End Sub

        ''' <summary>
        ''' The FTP local streams are closed after the log has been written.
        ''' </summary>
        Public Sub Download(ByVal files() As FtpFile)
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddFtpFiles(files)

            Download(archiveFileCollection)

            For Each file As FtpFile In files
                If file.LocalStream IsNot Nothing Then
                    file.LocalStream.Close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Converts first, then logs every entry that has a mapping, whatever its Zip flag. Unlike
        ''' Compress, it writes backup.txt without reading the existing log first, and nothing is
        ''' compressed.
        ''' </summary>
        Private Sub Download(ByVal collection As ArchiveFileCollection)
            Convert(collection)

            Dim logCollection As New LogCollection
            For Each entry As ArchiveFileEntry In collection

                Dim fileMapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)

                If fileMapping IsNot Nothing Then

                    ' log entry
                    Dim logEntity As New LogEntity
                    ' The volume colon is kept here, so "C:\data\a.csv" is logged as
                    ' "C:/data/a.csv", unlike the colon-free names written by Compress.
                    logEntity.FileName = entry.FullName.Replace(IO.Path.DirectorySeparatorChar, "/")
                    logEntity.Size = entry.Length
                    logEntity.LastWriteDate = entry.LastWriteTime
                    logEntity.IsSuccess = True
                    If (fileMapping.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then
                        logEntity.IsRestore = True
                    End If
                    logCollection.Add(logEntity)

                End If
            Next

            Dim logFilePath As String = IO.Path.Combine(_workDirectory, "backup.txt")

            Using logStream As New LogStream(logFilePath, _systemDefault.GetTemplateFullPath)
                logStream.Write(logCollection)
            End Using
        End Sub

#End Region

#Region "Move"

        Public Sub Move()
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddAllFiles(_workDirectory, 0)

            Move(archiveFileCollection)
        End Sub

        Public Sub Move(ByVal files() As FtpFile)
            Dim archiveFileCollection As New ArchiveFileCollection
            archiveFileCollection.AddFtpFiles(files)

            Move(archiveFileCollection)

            For Each file As FtpFile In files
                If file.LocalStream IsNot Nothing Then
                    file.LocalStream.Close()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Writes each mapped entry's stream to disk. By default the target is the work directory
        ''' plus the entry name; the OutputFolder and OutputCreateFolder flags redirect it.
        ''' </summary>
        Private Sub Move(ByVal entryCollection As ArchiveFileCollection)

            For Each entry As ArchiveFileEntry In entryCollection

                Dim fileMapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(entry.FullName)

                If fileMapping IsNot Nothing Then
                    ' 出力先ファイルパスを編集する
                    Dim outputPath As String = IO.Path.Combine(_workDirectory, entry.Name)

                    ' 設定に「フォルダへ出力する」を持っている場合
                    If (fileMapping.FileOperation And FileOperation.OutputFolder) = FileOperation.OutputFolder Then
                        ' Without OutputCreateFolder, the whole mapping Name is used as a folder
                        ' and the entry keeps its own name.
                        Dim outputFileName As String = entry.Name
                        Dim outputFolder As String = fileMapping.Name

                        ' 設定に「出力先フォルダを作成する」を持っている場合
                        If (fileMapping.FileOperation And FileOperation.OutputCreateFolder) = FileOperation.OutputCreateFolder Then

                            ' FileMapping.Name をディレクトリ区切り文字で要素数に分割
                            Dim names() As String = fileMapping.Name.Split(IO.Path.DirectorySeparatorChar)

                            ' 最後の要素をファイル名として、その前の要素を全てディレクトリを取得
                            outputFileName = names(names.Length - 1)
                            ' For example, a Name of "out\daily\report.csv" gives the file
                            ' "report.csv" in the folder "out\daily". A Name with no separator
                            ' gives an empty folder, so the file lands directly in the work
                            ' directory.
                            outputFolder = String.Join(IO.Path.DirectorySeparatorChar, names, 0, names.Length - 1)
                        End If

                        ' 出力先ディレクトリを取得
                        Dim outputDir As String = IO.Path.Combine(_workDirectory, outputFolder)

                        ' 出力先ディレクトリがない場合作成します
                        If Not IO.Directory.Exists(outputDir) Then
                            ' CreateDirectory also creates any missing parent folders.
                            IO.Directory.CreateDirectory(outputDir)
                        End If

                        ' 出力先ファイルパスを編集する
                        outputPath = IO.Path.Combine(outputDir, outputFileName)
                    End If

                    ' FileMode.Create truncates any existing file at the target path.
                    Using fs As New IO.FileStream(outputPath, IO.FileMode.Create, IO.FileAccess.Write)
                        ' The cast needs the entry stream to actually be a MemoryStream; any other
                        ' stream type raises InvalidCastException.
                        Dim ms As IO.MemoryStream = CType(entry.Stream, IO.MemoryStream)
                        Dim output As Byte()

                        ' Rewinds so the copy starts at the first byte, whatever position earlier
                        ' reads left behind.
                        ms.Seek(0, IO.SeekOrigin.Begin)

                        ' Copies in 1024-byte chunks. For example, 2500 bytes are written as 1024,
                        ' 1024 and 452, because each Write uses the count that Read returned.
                        While ms.Length > ms.Position
                            ReDim output(1024 - 1)
                            Dim read As Integer = ms.Read(output, 0, output.Length)
                            fs.Write(output, 0, read)
                        End While
                    End Using
                End If
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Version-checks the archive, then reads its backup.txt. It returns the log entries that
        ''' are flagged IsRestore, exist in the zip and map to a mapping with UnZip. Nothing is
        ''' written to disk; the caller gets in-memory copies named with their volume colon
        ''' restored.
        ''' </summary>
        Public Function Restore() As ArchiveFileCollection
            Dim resultCollection As New ArchiveFileCollection

            Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)

                'Zipバージョンチェック
                CheckZipVersion(zip)

                ' After Read, the named entry's content is available through zip.BaseStream, which
                ' the LogStream below consumes.
                zip.Read("backup.txt")

                Dim logCollection As New LogCollection
                Using logStream As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath)
                    logStream.Read(logCollection)
                End Using

                For Each logEntity As LogEntity In logCollection
                    If logEntity.IsRestore Then
                        If zip.Exists(logEntity.FileName) Then
                            ' Mappings are looked up with the platform separator, reversing the
                            ' '/' form used in the log.
                            Dim fileMapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(logEntity.FileName.Replace("/", IO.Path.DirectorySeparatorChar))

                            If fileMapping IsNot Nothing AndAlso (fileMapping.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then

                                zip.Read(logEntity.FileName)

                                ' ToArray copies the bytes, so each result stays valid after the
                                ' next Read and after the zip is disposed.
                                Dim memoryStream As New IO.MemoryStream(zip.BaseStream.ToArray)
                                resultCollection.Add(New ArchiveFileEntry(AddVolumeSeparatorChar(logEntity.FileName), memoryStream))

                            End If
                        End If
                    End If
                Next

            End Using

            Return resultCollection
        End Function

        ''' <summary>
        ''' Works like Restore, but matches a mapping by directory prefix and file-name pattern
        ''' rather than by exact lookup, so files and folders under a mapped path are restored too.
        ''' The first mapping in collection order that matches wins.
        ''' </summary>
        Public Function RestoreWithChildren() As ArchiveFileCollection
            Dim resultCollection As New ArchiveFileCollection

            ' Caches compiled regular expressions by pattern text for the whole call, so each
            ' distinct SearchPattern is compiled only once.
            Dim patternList As New Dictionary(Of String, Text.RegularExpressions.Regex)

            Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)

                'Zipバージョンチェック
                CheckZipVersion(zip)

                zip.Read("backup.txt")

                Dim logCollection As New LogCollection
                Using logStream As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath)
                    logStream.Read(logCollection)
                End Using

                For Each logEntity As LogEntity In logCollection
                    If logEntity.IsRestore Then
                        If zip.Exists(logEntity.FileName) Then

                            Dim checkPath As String = logEntity.FileName.Replace("/", IO.Path.DirectorySeparatorChar)

                            ' A trailing separator marks a directory entry. Trimming it makes
                            ' "C/data/sub/" yield the directory "C\data" and the name "sub",
                            ' instead of an empty file name.
                            If checkPath.EndsWith(IO.Path.DirectorySeparatorChar) Then
                                checkPath = checkPath.Substring(0, checkPath.Length - 1)
                            End If

                            Dim directoryFileMapping As FileMappingEntity = Nothing

                            For Each fileMapping As FileMappingEntity In _fileMappingCollection

                                ' This is a case-insensitive prefix test on the containing
                                ' directory, so a mapping Path of "C\data" also accepts
                                ' "C\data\sub\x.csv".
                                If IO.Path.GetDirectoryName(checkPath).StartsWith(fileMapping.Path, StringComparison.InvariantCultureIgnoreCase) Then

                                    ' "*" is handled as match-all before any regex is built,
                                    ' because a lone "*" is not a valid regular expression and
                                    ' would throw.
                                    If fileMapping.SearchPattern.Equals("*") Then
                                        directoryFileMapping = fileMapping
                                        Exit For
                                    End If

                                    ' 既に同じパターンの正規表現はIgnore指定でコンパイル済みかを確認する
                                    Dim pattern As Text.RegularExpressions.Regex = Nothing
                                    If Not patternList.TryGetValue(fileMapping.SearchPattern, pattern) Then
                                        pattern = New Text.RegularExpressions.Regex(fileMapping.SearchPattern, Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Compiled)
                                        patternList.Add(fileMapping.SearchPattern, pattern)
                                    End If

                                    ' The pattern is tested against the file name only, and
                                    ' IsMatch accepts a match anywhere in the name unless the
                                    ' pattern itself is anchored.
                                    If pattern.IsMatch(IO.Path.GetFileName(checkPath)) Then
                                        directoryFileMapping = fileMapping
                                        Exit For
                                    End If
                                End If
                            Next

                            ' 一致したFileMappingのオペレイションが「リストア」と一致しているか確認する
                            If directoryFileMapping IsNot Nothing AndAlso (directoryFileMapping.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then
                                zip.Read(logEntity.FileName)
                                Dim memoryStream As New IO.MemoryStream(zip.BaseStream.ToArray)
                                resultCollection.Add(New ArchiveFileEntry(AddVolumeSeparatorChar(logEntity.FileName), memoryStream))
                            End If
                        End If
                    End If
                Next

            End Using

            Return resultCollection
        End Function

        ''' <summary>
        ''' For each mapping, looks in the zip for an actual-file list at Path/Name, reads it and
        ''' tags each item with the mapping's report type. It then drops items that have no date,
        ''' and items whose comparison files all already exist in the work directory. The survivors
        ''' from every mapping are returned together.
        ''' </summary>
        Public Function CheckExists() As ActualFileCollection
            Dim resultCollection As New ActualFileCollection

            Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)

                zip.Read("backup.txt")

                For Each fileMapping As FileMappingEntity In _fileMappingCollection

                    ' For example, a Path of "C:\data" and a Name of "list.txt" give the entry
                    ' name "C:/data/list.txt".
                    Dim path As String = IO.Path.Combine(fileMapping.Path, fileMapping.Name).Replace("\"c, "/"c)

                    If zip.Exists(path) Then

                        zip.Read(path)

                        Dim actualFileCollection As New ActualFileCollection
                        Using actualStream As New ActualFileStream(zip.BaseStream, _systemDefault.GetTemplateFullPath)
                            actualStream.Read(actualFileCollection)
                        End Using

                        For Each actualFileEntity As ActualFileEntity In actualFileCollection
                            actualFileEntity.ReportType = fileMapping.ReportType
                        Next

                        ' 最終更新日時の存在チェック
                        ' 存在しない場合 ComparerFileの取得
                        Dim deleteCollection As New Dictionary(Of String, Integer)
                        ' Removing items inside an index loop shifts later items down, so the
                        ' offset keeps each original item visited exactly once. With three items,
                        ' if the first is removed, i = 1 reads index 0, which holds the original
                        ' second item.
                        Dim removeOffset As Integer = 0
                        For i As Integer = 0 To actualFileCollection.Count - 1

                            Dim item As ActualFileEntity = actualFileCollection(i - removeOffset)

                            ' A Year of 0 means the item has no last-update date, so it is dropped
                            ' from the result without any file check.
                            If item.Year = 0 Then
                                actualFileCollection.Remove(item)
                                removeOffset += 1
                            Else

                                Dim comparerFileName As String = String.Empty

                                Select Case fileMapping.ReportType
                                    Case ReportType.Daily
                                        ' Gives yyyyMMdd with zero padding. For example, year 7,
                                        ' month 3 and day 9 give "00070309".
                                        comparerFileName = String.Format("{0:D4}{1:D2}{2:D2}", item.Year, item.Month, item.Day)

                                    Case ReportType.MonthlyConveyor
                                        ' Monthly items with Count 0 share the base name
                                        ' "M_yyyyMM". The first occurrence uses that name as is,
                                        ' and each later one gets a suffix from
                                        ' StringUtils.ToAlphabet with counts 1, 2 and so on,
                                        ' tracked per base name in deleteCollection.
                                        If item.Count = 0 Then
                                            comparerFileName = String.Format("M_{0:D4}{1:D2}", item.Year, item.Month)

                                            If deleteCollection.ContainsKey(comparerFileName) Then
                                                Dim baseFileName As String = comparerFileName
                                                Dim count As Integer = deleteCollection(baseFileName) + 1

                                                comparerFileName = String.Format("M_{0:D4}{1:D2}_{2}", item.Year, item.Month, StringUtils.ToAlphabet(count))

                                                deleteCollection(baseFileName) = count
                                            Else
                                                deleteCollection.Add(comparerFileName, 0)
                                            End If
                                        Else
                                            ' A non-zero Count gives a two-digit suffix. For
                                            ' example, year 7, month 3 and Count 4 give
                                            ' "M_000703_04".
                                            comparerFileName = String.Format("M_{0:D4}{1:D2}_{2:D2}", item.Year, item.Month, item.Count)
                                        End If

                                End Select

                                ' For report types other than Daily and MonthlyConveyor, the
                                ' comparison name stays empty, yet it is still substituted into
                                ' the patterns.
                                Dim deleteItem As Boolean = True
                                ' Each comma-separated SearchPattern is a format string whose {0}
                                ' receives the comparison name. With "{0}.csv,{0}.pdf" and
                                ' "M_000703", both M_000703.csv and M_000703.pdf must exist before
                                ' the item is removed.
                                For Each searchPattern As String In fileMapping.SearchPattern.Split(","c)
                                    If Not IO.File.Exists(IO.Path.Combine(_workDirectory, String.Format(searchPattern, comparerFileName))) Then deleteItem = False
                                Next

                                If deleteItem Then
                                    actualFileCollection.Remove(item)
                                    removeOffset += 1
                                End If
                            End If
                        Next

                        resultCollection.AddRange(actualFileCollection)
                    End If
                Next

            End Using

            Return resultCollection
        End Function

        ''' <summary>
        ''' Writes to disk every logged file that exists in the zip and whose mapping has UnZip. The
        ''' IsRestore flag is not consulted, and there is no version check. Target paths follow the
        ''' same OutputFolder and OutputCreateFolder rules as Move.
        ''' </summary>
        Public Sub Extract()

            Dim logCollection As LogCollection

            Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)

                zip.Read("backup.txt")

                logCollection = New LogCollection
                Using logStream As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath)
                    logStream.Read(logCollection)
                End Using

                For Each logEntity As LogEntity In logCollection

                    If zip.Exists(logEntity.FileName) Then

                        Dim fileMapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(logEntity.FileName.Replace("/", IO.Path.DirectorySeparatorChar))

                        If fileMapping IsNot Nothing AndAlso (fileMapping.FileOperation And FileOperation.UnZip) = FileOperation.UnZip Then

                            ' Keeps the text after the last '/', so "C/data/a.csv" gives "a.csv".
                            ' A name without '/' is kept whole, because LastIndexOf returns -1.
                            Dim filePath As String = logEntity.FileName.Substring(logEntity.FileName.LastIndexOf("/"c) + 1)

                            ' 出力先ファイルパスを編集する
                            Dim outputPath As String = IO.Path.Combine(_workDirectory, filePath)

                            ' 設定に「フォルダへ出力する」を持っている場合
                            If (fileMapping.FileOperation And FileOperation.OutputFolder) = FileOperation.OutputFolder Then

                                Dim folderPath As String = fileMapping.Name

                                ' 設定に「出力先フォルダを作成する」を持っている場合
                                If (fileMapping.FileOperation And FileOperation.OutputCreateFolder) = FileOperation.OutputCreateFolder Then

                                    ' FileMapping.Name をディレクトリ区切り文字で要素数に分割
                                    Dim names() As String = fileMapping.Name.Split(IO.Path.DirectorySeparatorChar)

                                    ' 最後の要素をファイル名として、その前の要素を全てディレクトリを取得
                                    filePath = names(names.Length - 1)
                                    ' As in Move, "out\daily\report.csv" splits into the folder
                                    ' "out\daily" and the file "report.csv".
                                    folderPath = String.Join(IO.Path.DirectorySeparatorChar, names, 0, names.Length - 1)
                                End If

                                Dim outputDirectoryPath As String = IO.Path.Combine(_workDirectory, folderPath)

                                ' 出力先ディレクトリがない場合作成します
                                If Not IO.Directory.Exists(outputDirectoryPath) Then
                                    IO.Directory.CreateDirectory(outputDirectoryPath)
                                End If

                                outputPath = IO.Path.Combine(outputDirectoryPath, filePath)
                            End If

                            ' Writes the archived entry directly to the computed path.
                            zip.Extract(logEntity.FileName, outputPath)
                        End If
                    End If
                Next

            End Using
        End Sub

        ''' <summary>
        ''' Returns the archived backup.txt log, without a version check.
        ''' </summary>
        Public Function GetLog() As LogCollection
            Dim logCollection As New LogCollection
            Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
                zip.Read("backup.txt")

                Dim protocolCollection As New LogCollection
                Using logStream As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath)
                    logStream.Read(protocolCollection)
                End Using

                logCollection.AddRange(protocolCollection)
            End Using
            Return logCollection
        End Function

        ''' <summary>
        ''' Returns before opening the zip when there is nothing to add. Otherwise it reads skip.txt
        ''' from the work directory, appends the new items and writes the file back, then stores the
        ''' merged file in the archive.
        ''' </summary>
        Public Sub AddSkipTxt(ByVal skipList As LogCollection)

            If skipList.Count = 0 Then Exit Sub

            Using zipStream As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)

                Dim logCollection As New LogCollection
                Dim filePath As String = IO.Path.Combine(_workDirectory, SkipTextFileName)

                Using stream As New LogStream(filePath, _systemDefault.GetTemplateFullPath)
                    stream.Read(logCollection)
                End Using

                logCollection.AddRange(skipList)

                Using stream As New LogStream(filePath, _systemDefault.GetTemplateFullPath)
                    stream.Write(logCollection)
                End Using

                '// Zipへ追加
                Dim memoryStream As New IO.MemoryStream(IO.File.ReadAllBytes(filePath))
                zipStream.Write(New ArchiveFileEntry(SkipTextFileName, memoryStream))

            End Using

        End Sub

        ''' <summary>
        ''' Adds empty folders to the archive for roots that are not already in it. Each folder is
        ''' built under a temporary tree and handed to the zip, and that top-level folder is deleted
        ''' afterwards so the next root starts from an empty tree.
        ''' </summary>
        Public Sub AddEmptyDirectory(ByVal rootCollection As List(Of String))

            If rootCollection.Count = 0 Then Exit Sub

            ' 空のフォルダを作成するためのルートディレクトリを取得
            Dim addPath As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.Combine(My.Application.Info.CompanyName, "AddPath"))

            ' ディレクトリが残っている場合削除
            If IO.Directory.Exists(addPath) Then
                ' Clears a temporary tree left behind by an earlier run, so stale folders are not
                ' added to the archive.
                IO.Directory.Delete(addPath, True)
            End If

            Using zipStream As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)
                For Each root As String In rootCollection

                    ' For example, "/C:/data/empty" becomes "C/data/empty", matching the
                    ' colon-free names used by Compress. Blank names and names already in the zip
                    ' are skipped.
                    Dim entryName As String = root.TrimStart("/"c).Replace(":", "")

                    ' Zip内ファイル検索
                    If Not String.IsNullOrEmpty(entryName.Trim) AndAlso Not zipStream.Exists(entryName) Then
                        ' タイムスタンプが空なので空フォルダを作成する
                        ' 一時フォルダを作成する
                        Dim newDirectoryPath As String = IO.Path.Combine(addPath, entryName.Replace("/", IO.Path.DirectorySeparatorChar))
                        IO.Directory.CreateDirectory(newDirectoryPath)

                        Dim parentPath As String = newDirectoryPath

                        ' Walks upward from the new folder to the one directly under addPath. The
                        ' split only bounds the number of steps; its elements are not used. With
                        ' entry "C/data/empty", the walk goes from addPath\C\data\empty to
                        ' addPath\C\data and then to addPath\C, whose parent is addPath.
                        For Each directoryName As String In newDirectoryPath.Split(IO.Path.DirectorySeparatorChar)

                            Dim directory As New IO.DirectoryInfo(parentPath)
                            If addPath.Equals(directory.Parent.FullName) Then
                                '// Zip展開直下のフォルダ
                                zipStream.AddFolder(directory.Parent.FullName)

                                '// 空のフォルダを作成したのでフォルダを削除
                                directory.Delete(True)
                                Exit For
                            Else
                                ' その他
                                parentPath = directory.Parent.FullName
                            End If

                        Next
                    End If
                Next
            End Using

        End Sub

        ''' <summary>
        ''' Works like Restore, but ignores IsRestore and requires the mapping to carry both UnZip
        ''' and UploadExists.
        ''' </summary>
        Public Function CheckExistRestore() As ArchiveFileCollection
            Dim resultCollection As New ArchiveFileCollection

            Using zip As New ZipStream(IO.Path.Combine(_workDirectory, _zipFileName), _password)

                'Zipのバージョンをチェックする
                CheckZipVersion(zip)

                zip.Read("backup.txt")

                Dim logCollection As New LogCollection
                Using logStream As New LogStream(zip.BaseStream, _systemDefault.GetTemplateFullPath)
                    logStream.Read(logCollection)
                End Using

                For Each logEntity As LogEntity In logCollection
                    If zip.Exists(logEntity.FileName) Then

                        Dim fileMapping As FileMappingEntity = _fileMappingCollection.GetFileMapping(logEntity.FileName.Replace("/", IO.Path.DirectorySeparatorChar))

                        If fileMapping IsNot Nothing AndAlso (fileMapping.FileOperation And FileOperation.UnZip) = FileOperation.UnZip AndAlso (fileMapping.FileOperation And FileOperation.UploadExists) = FileOperation.UploadExists Then

                            zip.Read(logEntity.FileName)

                            Dim memoryStream As New IO.MemoryStream(zip.BaseStream.ToArray)
                            resultCollection.Add(New ArchiveFileEntry(AddVolumeSeparatorChar(logEntity.FileName), memoryStream))

                        End If
                    End If
                Next

            End Using

            Return resultCollection
        End Function

        ''' <summary>
        ''' Runs only when the current server has a version, and validates only when the archive
        ''' yields a version.txt stream. It is called before any entry is read, so an exception from
        ''' a validator stops the caller before it builds a result.
        ''' </summary>
        Private Sub CheckZipVersion(ByVal zip As ZipStream)
            If Not String.IsNullOrEmpty(_server.Version) Then
                zip.Read("version.txt")

                'バージョンが古い場合
                If zip.BaseStream IsNot Nothing Then
                    Dim backup As New ServerEntity
                    Using versionStream As New VersionStream(zip.BaseStream, _systemDefault.GetTemplateFullPath)
                        versionStream.Read(backup)
                    End Using

                    If ValidateMainVersionOnly Then
                        ' Leaves the validator empty strings for these three fields, so only the
                        ' remaining version fields take part.
                        backup.UIVersion = String.Empty
                        backup.WebVersion = String.Empty
                        backup.EMVersion = String.Empty
                    End If

                    If UseSystemDefaultCheckVersion Then
                        ' This branch compares against the default software version alone; the
                        ' current server's versions are not consulted.
                        UploadVersionValidator.ValidateRomAndWeb(backup, _systemDefault.SoftwareVersion, String.Empty)
                    Else
                        VersionValidator.Validate(_server, backup, True)
                    End If

                End If

            End If
        End Sub

        ''' <summary>
        ''' Restores the volume colon removed at backup time, for the C and D prefixes only.
        ''' "C/data/a.csv" becomes "C:/data/a.csv", while "E/x" is returned unchanged.
        ''' </summary>
        Private Function AddVolumeSeparatorChar(ByVal path As String) As String
            Dim returnObject As String = path
            If returnObject.StartsWith("C/") Then
                returnObject = "C:/" & returnObject.Substring(2)
            ElseIf returnObject.StartsWith("D/") Then
                returnObject = "D:/" & returnObject.Substring(2)
            End If
            Return returnObject
        End Function

    End Class

End Namespace
