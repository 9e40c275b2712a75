' Collects ArchiveFileEntry items from a local folder tree or from downloaded FTP files. The
' overloads of AddAllFiles fill in default patterns and end in the five-argument version. That
' version adds the folder entry, the files matching the pattern, and then each child folder
' through recursion. Level rises by one per folder depth, and ArchiveFileEntry uses it to work out
' how many parent folders to keep in each entry's name.
Imports System.IO
Imports VALRIVIA.Framework.Collections

Namespace Entity
    Public Class ArchiveFileCollection
        Inherits GenericCollection(Of ArchiveFileEntry)

        ''' <summary>
        ''' ディレクトリ以下の全てのファイルを取得する。Files of the folder itself are named without a
        ''' parent folder (level 0).
        ''' </summary>
        Public Sub AddAllFiles(ByVal path As String)
            Call AddAllFiles(path, 0)
        End Sub

        ''' <summary>
        ''' ディレクトリ以下の全てのファイルを取得する。
        ''' </summary>
        Public Sub AddAllFiles(ByVal path As String, ByVal level As Integer)
            Call AddAllFiles(path, level, "*.*", True, "*")
        End Sub

        Public Sub AddAllFiles(ByVal path As String, ByVal level As Integer, ByVal isDirectory As Boolean)
            Call AddAllFiles(path, level, "*.*", isDirectory, "*")
        End Sub

        Public Sub AddAllFiles(ByVal path As String, ByVal level As Integer, ByVal filePattern As String)
            Call AddAllFiles(path, level, filePattern, True, "*")
        End Sub

        Public Sub AddAllFiles(ByVal path As String, ByVal level As Integer, ByVal isDirectory As Boolean, ByVal folderPattern As String)
            Call AddAllFiles(path, level, "*.*", isDirectory, folderPattern)
        End Sub

        ''' <summary>
        ''' Files in path get level, and the folder's own entry gets level - 1. With level 0, the
        ''' folder "C:\a" itself is added at -1 and its files at 0. Its subfolder "C:\a\b" is then
        ''' added at 0 and b's files at 1, so b's files are named "b\file".
        ''' </summary>
        Public Sub AddAllFiles(ByVal path As String, ByVal level As Integer, ByVal filePattern As String, ByVal isDirectory As Boolean, ByVal folderPattern As String)
            Dim directory As DirectoryInfo = New DirectoryInfo(path)

            If (isDirectory = True) Then
                Me.Add(New ArchiveFileEntry(path, level - 1))
            End If

            Dim files As FileInfo() = directory.GetFiles(filePattern)
            For i As Integer = 0 To files.Length - 1
                Dim file As FileInfo = files(i)

                Me.Add(New ArchiveFileEntry(file.FullName, level))
            Next

            Dim childs As DirectoryInfo() = directory.GetDirectories(folderPattern)
            For i As Integer = 0 To childs.Length - 1
                Dim child As DirectoryInfo = childs(i)

                ' Subfolders use the two-argument overload's defaults: every file, the folder
                ' entry itself and every child folder, whatever patterns the caller passed at the
                ' top level.
                Call AddAllFiles(child.FullName, level + 1)
            Next
        End Sub

        Public Sub AddFtpFiles(ByVal files As IEnumerable(Of VALRIVIA.Framework.Net.Ftp.FtpFile))
            For Each file As VALRIVIA.Framework.Net.Ftp.FtpFile In files
                Dim remoteFileName As String = file.RemoteFileName
                ' Drops one leading separator, either the platform's or "/", so the remote path
                ' becomes a relative entry name.
                If (remoteFileName.StartsWith(System.IO.Path.DirectorySeparatorChar) OrElse remoteFileName.StartsWith("/")) Then
                    remoteFileName = remoteFileName.Substring(1)
                End If

                ' The stream constructor copies LocalStream's content into the entry.
                Me.Add(New ArchiveFileEntry(remoteFileName, file.LocalStream))
            Next
        End Sub

    End Class
End Namespace
