' Reads a web version and release date from a text stream and stores them on a ServerEntity.
Imports Midarel.Entity
Imports System.Globalization
Imports System.IO

Namespace SELRINIA.Manager

    Public Class WebVersionManager

        Private _webVersion As String = String.Empty
        Private _webRelease As DateTime = DateTime.MinValue

        Public Sub SetWebInformation(server As ServerEntity, stream As Stream)
            GetWebInformation(stream)

            server.WebVersion = _webVersion
            server.WebRelease = _webRelease
        End Sub


        ''' <summary>
        ''' Every non-blank line overwrites both fields, so the last such line wins, and with none
        ''' the values from an earlier call remain. Disposing the reader also closes the caller's
        ''' stream.
        ''' </summary>
        Private Sub GetWebInformation(stream As Stream)
            If stream Is Nothing Then
                Throw New ArgumentNullException("stream")
            End If

            Using reader As StreamReader = New StreamReader(stream)
                Do While reader.EndOfStream = False
                    Dim row = reader.ReadLine().Trim()
                    If String.IsNullOrEmpty(row) Then
                        Continue Do
                    End If

                    Dim values = row.Split(" "c)
                    _webVersion = values(0).Trim()

                    ' The second space-separated token has spaces and parentheses stripped and
                    ' "20" prefixed before an invariant-culture parse; a failed parse leaves
                    ' DateTime.MinValue.
                    Dim releaseYear = If(values.Length > 1, "20" & values(1).Trim(" "c, "("c, ")"c), String.Empty)
                    Dim releaseDate As DateTime = Nothing
                    DateTime.TryParse(releaseYear, CultureInfo.InvariantCulture, DateTimeStyles.None, releaseDate)
                    _webRelease = releaseDate
                Loop
            End Using

        End Sub
    End Class

End Namespace
