' Wraps a C1ZipFile archive so callers can pull single entries into memory and add streams,
' directory entries or folders to it. The constructor sets the password and calls OpenBatch, and
' Dispose calls CloseBatch, so every Read, Write, Extract and AddFolder call belongs between
' construction and Dispose. Read extracts an entry to a temporary file and loads its bytes into
' BaseStream. The Write overloads funnel from a collection to single entries and then to streams.
Imports System.IO
Imports Midarel.Entity
Imports C1.C1Zip

Namespace File
    Public Class ZipStream : Implements IDisposable

#Region "フィールド"

        ''' <summary>
        ''' Holds the bytes of the most recent Read, and is replaced by an empty stream on each
        ''' Write(entry); it is Nothing until either is called.
        ''' </summary>
        Private _baseStream As MemoryStream
        Private _zip As C1ZipFile
        Private disposedValue As Boolean = False

#End Region

#Region "プロパティ"

        Public ReadOnly Property BaseStream() As MemoryStream
            Get
                Return _baseStream
            End Get
        End Property

#End Region

#Region "コンストラクタ"

        Public Sub New(ByVal fileName As String)
            Me.New(fileName, String.Empty)
        End Sub

        Public Sub New(ByVal fileName As String, ByVal password As String)
            _zip = New C1ZipFile(fileName)
            ' The password is assigned before OpenBatch; the one-argument constructor passes
            ' String.Empty here.
            _zip.Password = password
            _zip.OpenBatch()
        End Sub

#End Region

#Region "パブリックメソッド"

        Public Function Read(ByVal entry As ArchiveFileEntry) As Int32
            Return Me.Read(entry.Name)
        End Function

        ''' <summary>
        ''' Returns the entry's byte count, for example 120 for a 120-byte entry, with BaseStream
        ''' positioned at 0; returns -1 without touching BaseStream when the name is not in the
        ''' archive.
        ''' </summary>
        Public Function Read(ByVal name As String) As Int32
            ' 存在しなければ中断
            If (Not Me.Exists(name)) Then
                Return -1
            End If

            ' The entry goes through a temporary file because Extract writes to a path. That file
            ' is deleted whether or not its bytes reach memory.
            Dim tempPath As String = Path.GetTempFileName()
            Dim bytes As Byte()
            Try
                Me.Extract(name, tempPath)
                bytes = System.IO.File.ReadAllBytes(tempPath)
                _baseStream = New MemoryStream(bytes)
                ' Rewinding lets callers read BaseStream from the first byte.
                _baseStream.Seek(0, SeekOrigin.Begin)
            Finally
                System.IO.File.Delete(tempPath)
            End Try

            ' Only reached when the Try block completes, so bytes is always assigned here;
            ' exceptions propagate after the temporary file is deleted.
            Return bytes.Length
        End Function

        Public Sub Write(ByVal collection As ArchiveFileCollection)
            For Each entry As ArchiveFileEntry In collection
                Me.Write(entry)
            Next
        End Sub

        Public Sub Write(ByVal entry As ArchiveFileEntry)
            ' Any content left in BaseStream by an earlier Read is discarded here.
            _baseStream = New MemoryStream
            If (entry.IsDirectory) Then
                ' Directory entries are added from the FullName path under Name, with no stream
                ' involved.
                _zip.Entries.Add(entry.FullName, entry.Name)
            Else
                Me.Write(entry.Stream, entry.Name)
            End If
        End Sub

        Public Sub Write(ByVal stream As Stream, ByVal name As String)
            ' メモリストリームの初期化
            stream.Seek(0, SeekOrigin.Begin)

            ' 圧縮
            _zip.Entries.Add(stream, name)
        End Sub

        Public Function Exists(ByVal name As String) As Boolean
            Return _zip.Entries.Contains(name)
        End Function

        Public Sub Extract(ByVal source As String, ByVal destination As String)
            _zip.Entries.Extract(source, destination)
            ' Resetting the attributes to Normal clears a read-only flag, so Read can delete the
            ' extracted temporary file.
            System.IO.File.SetAttributes(destination, FileAttributes.Normal)
        End Sub

        Public Sub AddFolder(ByVal path As String)
            _zip.Entries.AddFolder(path)
        End Sub

#End Region

#Region "IDisposable Support"

        ''' <summary>
        ''' CloseBatch runs only on the first call and only when disposing is True.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If (disposing) Then
                    If Not _zip Is Nothing Then
                        _zip.CloseBatch()
                    End If
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' このコードを変更しないでください。クリーンアップ コードを Dispose(ByVal disposing As Boolean) に記述します。
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region

    End Class

End Namespace
