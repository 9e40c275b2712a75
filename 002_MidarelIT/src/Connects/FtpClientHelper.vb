' Creates each level of a remote directory path over an IFtpClient, issuing MKD from the root
' downward and leaving the client at the root afterwards.
Namespace Connects

    Public Module FtpClientHelper

        Public Sub MakeDirectoryRecursively(ByVal ftp As IFtpClient, ByVal remoteDirectory As String)

            ftp.SetDirectory("/")

            Dim directory As String = ""
            ' Empty segments are dropped, so "/a//b/" yields MKD /a and then MKD /a/b, each an
            ' absolute path built on the one before.
            For Each item As String In remoteDirectory.Split(New String() {"/"}, StringSplitOptions.RemoveEmptyEntries)
                directory &= "/" & item
                ftp.Invoke(VALRIVIA.Framework.Net.Ftp.FtpCommand.MKD, directory, False)
                ftp.SetDirectory(directory)
            Next

            ftp.SetDirectory("/")

        End Sub

    End Module

End Namespace
