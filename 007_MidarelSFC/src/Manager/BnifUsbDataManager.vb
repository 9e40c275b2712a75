' Builds two USB packages: an upload package and a download package. The upload package is a
' password-protected zip of generated settings files, a timestamped controller settings file and a
' listing text. The download package is a zip holding one instruction text. The constructor loads
' the model defaults and its template collection. Each public output method then empties a fixed
' folder under the system temp path, stores it in _workDirectory, generates files there, archives
' them and copies the archive into the caller's folder. The private helpers all resolve names
' against _workDirectory, so they only work after a public method has set it.
Imports System.Globalization
Imports System.IO
Imports System.Text

Imports VALRIVIA.Framework.Collections
Imports VALRIVIA.Framework.Util
Imports Midarel.Common.Util
Imports Midarel.Entity
Imports Midarel.File
Imports Midarel.SFC.Entity

Namespace Manager
Public Class BnifUsbDataManager

    Private Const UploadSourceName As String = "UsbUpload"              ' USB Uploadテンプレート名
    Private Const UploadSourceNameAll As String = "UsbUploadAll"        ' USB Upload全フォルダテンプレート名
    Private Const UploadTextTemplateName As String = "UsbUploadText"    ' USB Upload用出力テキスト・テンプレート名称
    Private Const DownloadSourceName As String = "UsbDownload"          ' USB Downloadテンプレート名
    Private Const ZipFilePass As String = "<ZIP_PASSWORD>"              ' USB Uploadファイル解凍時パスワード
    Private Const UsbTextFileKey As String = "FUJI-SS"                  ' USB Upload用出力テキスト・キー
    Private Const AddressSplitChar As Char = "."c                       ' address分割文字
    Private Const TemplateSplitChar As Char = ","c                      ' テンプレート値分割文字

    Private _settings As Settings
    Private _encoding As Encoding = System.Text.Encoding.GetEncoding("utf-8")
    Private _equipmentEntity As EquipmentEntity
    Private _templateCollection As TemplateCollection
    Private _systemDefault As SystemModelDefault

    Private _workDirectory As String    ' 作業ディレクトリ

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="settings">設定情報</param>
    ''' <param name="equipmentEntity">設備マスタ情報</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal settings As Settings, ByVal equipmentEntity As EquipmentEntity)
        Me._settings = settings
        Me._equipmentEntity = equipmentEntity

        '機種別自動設定情報の読み込み
        Dim systemDefaultManager As New Manager.SystemModelDefaultManager
        ' The model defaults are loaded first because the template collection path comes from
        ' them. Compress later reuses the same GetTemplateFullPath value as the layout source for
        ' its listing.
        _systemDefault = systemDefaultManager.GetSystemModelDefault(settings.SystemType, settings.SystemModelNo, True)

        '機種別テンプレート情報の読み込み
        Dim templateLoader As New Midarel.Manager.TemplateManager
        _templateCollection = templateLoader.Load(_systemDefault.GetTemplateFullPath())
    End Sub

    ''' <summary>
    ''' USB Upload用ファイル出力
    ''' </summary>
    ''' <param name="path">出力対象フォルダ</param>
    ''' <remarks></remarks>
    Public Sub OutputUploadFiles(ByVal path As String, ByVal outputType As UsbOutputTypes)

        Dim uploadTemplate As TemplateEntity
        ' UsbOutputTypes.Usually selects the UsbUpload template. Every other type selects
        ' UsbUploadAll, which lists its own file set.
        If outputType = UsbOutputTypes.Usually Then
            uploadTemplate = _templateCollection.GetTemplate(UploadSourceName)
        Else
            uploadTemplate = _templateCollection.GetTemplate(UploadSourceNameAll)
        End If
        ' The folder name is fixed per application, for example the entry assembly name plus
        ' "_upload". It is wiped and recreated so leftovers from an earlier run cannot match the
        ' wildcard search in GetCompressFileList or collide with the moves in Compress.
        _workDirectory = System.IO.Path.Combine(System.IO.Path.GetTempPath(), String.Format("{0}_upload", AppUtils.GetEntryAssembly.GetName.Name))
        If Directory.Exists(_workDirectory) Then
            Directory.Delete(_workDirectory, True)
        End If
        Directory.CreateDirectory(_workDirectory)

        ' 用途フォルダ圧縮対象ファイルの作成
        Dim filesFormat As FormatEntity = uploadTemplate.GetTemplate(FormatAreas.Line)

        Dim files As New TemplateCollection
        ' Each Line sub-value has the form "templateFileName,archivePath". A template from the
        ' whole collection is kept when its FileName equals the first field, ignoring case, so
        ' only the listed templates are generated.
        For Each candidate As TemplateEntity In _templateCollection.Items
            If filesFormat.SubValue.Exists(Function(x) x.Split(TemplateSplitChar)(0).Equals(candidate.FileName, StringComparison.OrdinalIgnoreCase)) Then
                files.Items.Add(candidate)
            End If
        Next

        ' ファイル出力
        Dim fileManager As New BACnetFileManager(_settings, _equipmentEntity, files)
        ' Generated files land flat in the work directory, where GetCompressFileList and Compress
        ' later find them by file name alone.
        fileManager.IsSecretMode = True
        fileManager.OutputFiles(_workDirectory)

        ' コントローラーファイル
        Dim controllerFileName As String = String.Format("{0}.{1}", DateTime.Now.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture), _systemDefault.FileExtension)
        Dim settingWriter As New SettingManager
        settingWriter.Write(System.IO.Path.Combine(_workDirectory, controllerFileName), _settings)

        ' 圧縮ファイル一覧
        Dim textTemplate As TemplateEntity = _templateCollection.GetTemplate(UploadTextTemplateName)
        ' The zip is created at the top of the work directory under the upload template's file
        ' name, which is exactly the name CopyTargetFile then copies out.
        Compress( _
                System.IO.Path.Combine(_workDirectory, uploadTemplate.FileName), _
                textTemplate, _
                GetCompressFileList(filesFormat.SubValue))

        ' 作成したファイルをコピーする
        CopyTargetFile(path, uploadTemplate.Directory(0), uploadTemplate.FileName)
    End Sub

    ''' <summary>
    ''' USB Download用ファイル出力
    ''' </summary>
    ''' <param name="path">出力対象フォルダ</param>
    ''' <remarks></remarks>
    Public Sub OutputDownloadFiles(ByVal path As String)

        Dim uploadTemplate As TemplateEntity = _templateCollection.GetTemplate(DownloadSourceName)
        ' This is the same clean-folder step as the upload path, but with a "_download" suffix, so
        ' the two packages never share a work directory.
        _workDirectory = System.IO.Path.Combine(System.IO.Path.GetTempPath(), String.Format("{0}_download", AppUtils.GetEntryAssembly.GetName.Name))
        If Directory.Exists(_workDirectory) Then
            Directory.Delete(_workDirectory, True)
        End If
        Directory.CreateDirectory(_workDirectory)

        ' ダウンロード用テキストファイル作成
        CreateDownloadText(uploadTemplate)

        ' 用途フォルダ圧縮対象ファイルの作成
        Dim filesFormat As FormatEntity = uploadTemplate.GetTemplate(FormatAreas.Line)
        ' CreateDownloadText must run before this call, because it writes the file that this call
        ' opens by the same Line value.
        AddFileToZip( _
                System.IO.Path.Combine(_workDirectory, uploadTemplate.FileName), _
                New String() {filesFormat.Value})

        ' 作成したファイルをコピーする
        CopyTargetFile(path, uploadTemplate.Directory(0), uploadTemplate.FileName)

    End Sub

    ''' <summary>
    ''' Upload用の圧縮処理を行うためのファイル一覧を取得する。
    ''' </summary>
    ''' <param name="values">設定値</param>
    ''' <returns>ファイルパス一覧</returns>
    ''' <remarks></remarks>
    Private Function GetCompressFileList(ByVal values As IEnumerable(Of String)) As String()

        Dim compressFileList As New List(Of String)
        For Each value As String In values
            Dim val As String() = value.Split(TemplateSplitChar)
            Dim templetFileName As String = Path.GetFileName(val(1))
            For Each templateFilePath As String In Directory.GetFiles(_workDirectory, templetFileName, SearchOption.TopDirectoryOnly)
                compressFileList.Add( _
                        Path.Combine( _
                        val(1).Substring(0, val(1).Length - templetFileName.Length).Replace("/"c, Path.DirectorySeparatorChar), _
                        Path.GetFileName(templateFilePath)))
            Next
        Next
        Return compressFileList.ToArray()

    End Function

    ''' <summary>
    ''' コントローラーファイルの指定フォルダに移動
    ''' </summary>
    ''' <param name="zipFilePath">対象ファイルパス</param>
    ''' <param name="uploadTextTemplate">テキストテンプレート</param>
    ''' <remarks>作業フォルダに出力した当日のデータファイルを指定フォルダに移動</remarks>
    Private Sub Compress(ByVal zipFilePath As String, ByVal uploadTextTemplate As TemplateEntity, ByVal targetFileList As String())

        ' All archive content comes from the single AddFolder call at the end. Every listed file
        ' and the listing text must therefore be staged under compressDirectory before that call.
        Using archive As New ZipStream(zipFilePath, ZipFilePass)

            ' zipファイル用ディレクトリの作成
            Dim compressDirectory As String = Path.Combine(_workDirectory, "zip")

            ' データファイル対象リスト
            Dim lstLog As New LogCollection()

            ' 圧縮対象のファイルをzip用ディレクトリに移動
            For Each targetFile As String In targetFileList
                Dim fileName As String = Path.GetFileName(targetFile)
                ' 移動先ファイルパス作成
                Dim moveSourceFilePath As String = Path.Combine(compressDirectory, If(targetFile.StartsWith(CStr(Path.DirectorySeparatorChar), StringComparison.OrdinalIgnoreCase), targetFile.Substring(1), targetFile))
                Dim moveDistinationDirectory As String = Path.GetDirectoryName(moveSourceFilePath)
                If Not Directory.Exists(moveDistinationDirectory) Then
                    Directory.CreateDirectory(moveDistinationDirectory)
                End If
                ' ファイル移動
                System.IO.File.Move(Path.Combine(_workDirectory, fileName), moveSourceFilePath)

                ' zipに追加するファイルの作成
                Using sr As New FileStream(moveSourceFilePath, FileMode.Open)
                    ' アーカイブファイルエントリーに詰め込む
                    Dim entry As New ArchiveFileEntry(targetFile, sr)
                    ' html用ログエントリー生成
                    Dim entryLog As LogEntity = New LogEntity()
                    ' ファイル名はFullPathを設定
                    entryLog.FileName = entry.FullName.Replace(Path.DirectorySeparatorChar, "/"c)
                    entryLog.Size = entry.Length
                    entryLog.LastWriteDate = entry.LastWriteTime
                    ' リストアなら常に成功としておく
                    entryLog.IsSuccess = True
                    entryLog.IsRestore = True

                    ' ログに追加
                    lstLog.Add(entryLog)
                End Using

            Next

            ' The log is written outside the staging folder first, so that only the final copy,
            ' with the key line prepended, ends up in the archive.
            Const logTextFile As String = "temp.txt"
            ' 一時ログファイルに出力
            Dim tempLogFilePath As String = Path.Combine(_workDirectory, logTextFile)
            Dim destLogFilePath As String = Path.Combine(compressDirectory, uploadTextTemplate.FileName)
            ' テキストファイルにログとして出力
            Using lgst As New LogStream(tempLogFilePath, _systemDefault.GetTemplateFullPath())
                ' ログ書き込み
                lgst.Write(lstLog)
            End Using
            Using fs As New StreamReader(tempLogFilePath)
                Using sw As New StreamWriter(destLogFilePath)
                    ' The key constant becomes the first line of the listing, followed by the
                    ' whole LogStream output unchanged.
                    sw.WriteLine(UsbTextFileKey)
                    sw.Write(fs.ReadToEnd())
                End Using
            End Using

            archive.AddFolder(compressDirectory)
        End Using

    End Sub

    ''' <summary>
    ''' ファイルをzipファイルに追加する
    ''' </summary>
    ''' <param name="zipFilePath">出力先ファイルパス</param>
    ''' <param name="targetFiles">対象ファイルパス</param>
    ''' <remarks>指定ファイルをzipファイルに追加する</remarks>
    Private Sub AddFileToZip(ByVal zipFilePath As String, ByVal targetFiles As String())

        Using archive As New ZipStream(zipFilePath, ZipFilePass)
            For Each targetFile As String In targetFiles
                ' Each entry is named by its full work-directory path. OpenOrCreate yields an
                ' empty file instead of an error if the target is missing.
                Using targetStream As New FileStream(Path.Combine(_workDirectory, targetFile), FileMode.OpenOrCreate)
                    archive.Write(New ArchiveFileEntry(Path.Combine(_workDirectory, targetFile), targetStream))
                End Using
            Next
        End Using

    End Sub

    ''' <summary>
    ''' USB Downloadテキストファイル出力
    ''' </summary>
    ''' <param name="template">テンプレート</param>
    ''' <remarks></remarks>
    Private Sub CreateDownloadText(ByVal template As TemplateEntity)

        ' フォーマットに従ったリネーム処理
        Dim filesFormat As FormatEntity = template.GetTemplate(FormatAreas.Line)
        ' The text is named by the Line value and holds the key line, then each sub-value line
        ' verbatim, in template order.
        Using sw As StreamWriter = New StreamWriter(Path.Combine(_workDirectory, filesFormat.Value))
            sw.WriteLine(UsbTextFileKey)
            For Each convFile As String In filesFormat.SubValue
                sw.WriteLine(convFile)
            Next
        End Using

    End Sub

    ''' <summary>
    ''' ファイル流用メソッド
    ''' </summary>
    ''' <param name="outputPath">出力対象フォルダ</param>
    ''' <param name="copyDirectoryName">コピー先ディレクトリ名</param>
    ''' <param name="copyFileName">コピー対象ファイル名</param>
    ''' <remarks></remarks>
    Private Sub CopyTargetFile(ByVal outputPath As String, ByVal copyDirectoryName As String, ByVal copyFileName As String)
        ' コピーディレクトリの存在チェック
        Dim copyDirectory As String = Path.Combine(outputPath, copyDirectoryName)
        ' The target subfolder is created on demand, and an existing archive of the same name is
        ' overwritten.
        If Not Directory.Exists(copyDirectory) Then
            Directory.CreateDirectory(copyDirectory)
        End If
        System.IO.File.Copy( _
                Path.Combine(_workDirectory, copyFileName), _
                Path.Combine(copyDirectory, copyFileName), _
                True)
    End Sub

End Class
End Namespace
