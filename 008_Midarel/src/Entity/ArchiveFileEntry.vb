' Describes one item for an archive: a local file, a local folder, or a named stream such as a
' downloaded file. It records the name, timestamps, attributes and length. The path constructor
' reads metadata from disk and builds the entry name from the path and its level. The stream
' constructor copies the content into memory. The Stream property loads a local file's bytes the
' first time they are needed.
Imports System.IO

Namespace Entity
    Public Class ArchiveFileEntry
        Inherits VALRIVIA.Framework.AbstractEntity

        Private _attributes As FileAttributes
        Private _creationTime As Date
        Private _fullName As String
        Private _lastAccessTime As Date
        Private _lastWriteTime As Date
        Private _level As Integer
        Private _length As Long
        Private _name As String
        Private _stream As Stream

        Public Property Attributes() As FileAttributes
            Get
                Return _attributes
            End Get
            Set(ByVal value As FileAttributes)
                _attributes = value
            End Set
        End Property

        Public Property CreationTime() As Date
            Get
                Return _creationTime
            End Get
            Set(ByVal value As Date)
                _creationTime = value
            End Set
        End Property

        ''' <summary>
        ''' For a folder, _fullName ends in a separator, so this returns the folder's own path
        ''' rather than its parent.
        ''' </summary>
        Public ReadOnly Property DirectoryName() As String
            Get
                Return Path.GetDirectoryName(_fullName)
            End Get
        End Property

        Public ReadOnly Property Extension() As String
            Get
                Return Path.GetExtension(_fullName)
            End Get
        End Property

        Public ReadOnly Property FullName() As String
            Get
                Return _fullName
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes the attribute on disk each time rather than using the stored
        ''' _attributes. The file must exist at _fullName.
        ''' </summary>
        Public Property IsReadOnly() As Boolean
            Get
                Return (New FileInfo(_fullName)).IsReadOnly
            End Get
            Set(ByVal value As Boolean)
                Dim file As FileInfo = New FileInfo(_fullName)
                file.IsReadOnly = value
            End Set
        End Property

        ''' <summary>
        ''' Depends only on the trailing separator, which the path constructor adds for folders that
        ''' exist on disk.
        ''' </summary>
        Public ReadOnly Property IsDirectory() As Boolean
            Get
                Return _fullName.EndsWith(Path.DirectorySeparatorChar)
            End Get
        End Property

        Public Property LastAccessTime() As Date
            Get
                Return _lastAccessTime
            End Get
            Set(ByVal value As Date)
                _lastAccessTime = value
            End Set
        End Property

        Public Property LastWriteTime() As Date
            Get
                Return _lastWriteTime
            End Get
            Set(ByVal value As Date)
                _lastWriteTime = value
            End Set
        End Property

        Public ReadOnly Property Length() As Long
            Get
                Return _length
            End Get
        End Property

        Public Property Level() As Integer
            Get
                Return _level
            End Get
            Set(ByVal value As Integer)
                _level = value
            End Set
        End Property

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        ''' <summary>
        ''' An entry made from a file path has no stream of its own; the file's content is read into
        ''' memory when first asked for, so it can be written to a zip like a downloaded file.
        ''' </summary>
        Public ReadOnly Property Stream() As Stream
            Get
                If _stream Is Nothing AndAlso Not Me.IsDirectory AndAlso IO.File.Exists(_fullName) Then
                    _stream = New MemoryStream(IO.File.ReadAllBytes(_fullName))
                End If
                Return _stream
            End Get
        End Property

        ''' <summary>
        ''' An entry named by the file or folder name alone (level 0).
        ''' </summary>
        Public Sub New(ByVal path As String)
            Me.New(path, 0)
        End Sub

        ''' <summary>
        ''' _level and _fullName must be set before GetEntryName runs, because it reads both, and it
        ''' reads IsDirectory, which looks at _fullName.
        ''' </summary>
        Public Sub New(ByVal path As String, ByVal level As Integer)
            _level = level
            If (Directory.Exists(path) = True) Then
                Dim directory As DirectoryInfo = New DirectoryInfo(path)

                _attributes = directory.Attributes
                _creationTime = directory.CreationTime
                ' The trailing separator added here is what marks the entry as a directory for
                ' IsDirectory and DirectoryName.
                If (path.EndsWith(System.IO.Path.DirectorySeparatorChar) = False) Then
                    path &= System.IO.Path.DirectorySeparatorChar
                End If
                _fullName = path
                _lastAccessTime = directory.LastAccessTime
                _lastWriteTime = directory.LastWriteTime
                _name = GetEntryName(path)
            ElseIf (IO.File.Exists(path) = True) Then
                Dim file As FileInfo = New FileInfo(path)

                _attributes = file.Attributes
                _creationTime = file.CreationTime
                _fullName = path
                _lastAccessTime = file.LastAccessTime
                _lastWriteTime = file.LastWriteTime
                _length = file.Length
                _name = GetEntryName(path)
            Else
                _fullName = path
                _name = System.IO.Path.GetFileName(path.Replace("/", System.IO.Path.DirectorySeparatorChar))
            End If
        End Sub

        ''' <summary>
        ''' Copies the whole source from its start into a private MemoryStream in 1024-byte reads,
        ''' so the source must be seekable. The copy is rewound so readers start at byte 0. The
        ''' timestamps are set to now, and the level stays 0.
        ''' </summary>
        Public Sub New(ByVal path As String, ByVal stream As Stream)
            _fullName = path
            _name = System.IO.Path.GetFileName(path)

            _stream = New MemoryStream
            stream.Seek(0, SeekOrigin.Begin)
            While (stream.Length > stream.Position)
                Dim buffer(1023) As Byte
                Dim readCount As Integer = stream.Read(buffer, 0, buffer.Length)

                _stream.Write(buffer, 0, readCount)
            End While

            _length = _stream.Length
            _stream.Seek(0, SeekOrigin.Begin)

            _creationTime = DateTime.Now
            _lastWriteTime = DateTime.Now
            _lastAccessTime = DateTime.Now
        End Sub

        ''' <summary>
        ''' Sets only the given metadata. Name is left as Nothing, and no file system call is made.
        ''' </summary>
        Public Sub New(ByVal path As String, ByVal level As Integer, ByVal attribute As FileAttributes, ByVal lastWriteTime As Date, ByVal length As Integer)
            _fullName = path
            _level = level
            _attributes = attribute
            _lastWriteTime = lastWriteTime
            _length = length
        End Sub

        ''' <summary>
        ''' Climbs _level parent folders and prepends each parent's name, but skips a parent whose
        ''' name equals the path root. For example, "C:\x\y\f.txt" at level 2 gives "x\y\f.txt", and
        ''' at level 0 gives "f.txt". Folders end with a separator. A level larger than the number
        ''' of folders above the path reaches a Nothing Parent and throws.
        ''' </summary>
        Private Function GetEntryName(ByVal path As String) As String
            Dim parentPath As String = String.Empty
            For i As Integer = _level - 1 To 0 Step -1
                Dim directory As DirectoryInfo = New DirectoryInfo(path)

                If (String.Equals(directory.Parent.Name, System.IO.Path.GetPathRoot(_fullName), StringComparison.InvariantCultureIgnoreCase) = False) Then
                    If (String.IsNullOrEmpty(parentPath) = False) Then
                        parentPath = directory.Parent.Name & System.IO.Path.DirectorySeparatorChar & parentPath
                    Else
                        parentPath = directory.Parent.Name
                    End If
                End If

                path = directory.Parent.FullName
            Next
            If (String.IsNullOrEmpty(parentPath) = False) Then
                parentPath &= System.IO.Path.DirectorySeparatorChar
            End If

            If (Me.IsDirectory = True) Then
                Dim dir As DirectoryInfo = New DirectoryInfo(_fullName)
                Return parentPath & dir.Name & System.IO.Path.DirectorySeparatorChar
            Else
                Return parentPath & System.IO.Path.GetFileName(_fullName)
            End If
        End Function

    End Class
End Namespace
