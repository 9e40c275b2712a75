Imports System.IO
Imports VALRIVIA.Framework.Util

Namespace SFC.Manager

    ''' <summary>
    ''' Holds the set of version strings listed in a text file, whose location is the "Patch" app
    ''' setting combined with the application path, and answers whether a given version is in that
    ''' set. The constructor fixes the path, Load fills the list from the file, and Contains scans
    ''' that list.
    ''' </summary>
    Public Class PatchManager

        Private _path As String

        Public Sub New()
            _path = Path.Combine(AppUtils.GetAppPath(), AppUtils.GetAppSetting("Patch"))
        End Sub

        Private _version As List(Of String)

        ''' <summary>
        ''' Lines are trimmed, and blank lines or lines starting with ";" are ignored.
        ''' </summary>
        Public Sub Load()
            ' Each call replaces the list rather than adding to it, so reloading drops old
            ' entries. Because the list is reset before the file opens, a failed open leaves it
            ' empty, and Contains then returns False instead of throwing.
            _version = New List(Of String)
            Using fs As New FileStream(_path, FileMode.Open, FileAccess.Read)
                Using sr As New StreamReader(fs)
                    While sr.EndOfStream = False
                        Dim text As String = sr.ReadLine.Trim
                        If String.IsNullOrEmpty(text) = False _
                            AndAlso text.StartsWith(";") = False Then
                            _version.Add(text)
                        End If
                    End While
                End Using
            End Using
        End Sub

        Public Function Contains(ByVal version As String) As Boolean
            ' Load must be called first. The match is exact but ignores case.
            If _version Is Nothing Then Throw New InvalidOperationException
            ' This is a linear scan, so duplicate entries in the file change nothing.
            For Each value As String In _version
                If value.Equals(version, StringComparison.InvariantCultureIgnoreCase) Then
                    Return True
                End If
            Next
            Return False
        End Function

    End Class
End Namespace
