' Chooses the remote login client for a server: DartSshClient when its SystemDefault parameter is
' a SystemModelDefault reporting SSL for Telnet, and FrameworkTelnetClient otherwise.
Imports Midarel.Common
Imports Midarel.IT.Entity

Namespace Connects

    Public Module RemoteLoginFactory

        Public Function Create(ByVal server As Midarel.Entity.ServerEntity) As IRemoteLoginClient
            Dim sysModel = TryCast(server.GetParameter("SystemDefault"), Midarel.IT.Entity.SystemModelDefault)
            If sysModel IsNot Nothing AndAlso sysModel.IsConnectionSSL(ConnectionMethodType.Telnet) Then
                Return New DartSshClient
            Else
                Return New FrameworkTelnetClient
            End If
        End Function

    End Module

End Namespace
