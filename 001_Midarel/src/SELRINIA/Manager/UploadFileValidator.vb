' Picks an upload copy target by matching the server version against ';'-separated
' "version/position/copyTo" conditions.
Imports Midarel.Entity
Imports System.Globalization

Namespace SELRINIA.Manager

    Public Module UploadFileValidator

        Public Function ValidateCopyFile(server As ServerEntity, conditions As String) As String
            If server Is Nothing Then
                Throw New ArgumentNullException("server")
            End If

            If String.IsNullOrEmpty(conditions) Then
                Throw New ArgumentNullException("conditions")
            End If

            ' The first condition whose version matches server.Version in its leading position
            ' parts wins; e.g. with server.Version "3.0.5", "2.1/2/a.bin;3/1/b.bin" returns
            ' "b.bin". A malformed entry throws instead of being skipped, since only
            ' VersionMismatchException is caught.
            For Each condition As String In conditions.Split(New String() {";"}, StringSplitOptions.RemoveEmptyEntries)
                Dim values() As String = condition.Split("/"c)
                Dim uploadVersion = values(0)
                Dim position = Integer.Parse(values(1), NumberStyles.Integer, CultureInfo.InvariantCulture)
                Dim copyTo As String = values(2)
                Try
                    ' ファイル名をアップロード時に変更する場合があるので、CopyToは戻り値に格納する
                    UploadVersionValidator.Validate(server, uploadVersion, position, True)
                    Return copyTo
                Catch ex As VersionMismatchException
                    Continue For
                End Try
            Next
            Throw New VersionMismatchException("一致するバージョンが存在しない：" & server.Version)
        End Function

    End Module

End Namespace
