' Chooses the FTP client for a server: DartSftpClient when its SystemDefault parameter is a
' SystemModelDefault reporting SSL for FTP, and FrameworkFtpClient in every other case, including
' when that parameter is of another type.
Imports Midarel.Common

Namespace Connects

    Public Module FtpClientFactory

        Public Function Create(ByVal server As Midarel.Entity.ServerEntity) As IFtpClient
            Dim sysModel = TryCast(server.GetParameter("SystemDefault"), Midarel.IT.Entity.SystemModelDefault)
            If sysModel IsNot Nothing AndAlso sysModel.IsConnectionSSL(ConnectionMethodType.FTP) Then
                Return New DartSftpClient
            Else
                Return New FrameworkFtpClient
            End If
        End Function

    End Module

End Namespace
