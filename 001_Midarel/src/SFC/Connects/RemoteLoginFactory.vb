Imports VALRIVIA.Framework.Net
Imports Midarel.SFC.Entity

Namespace SFC.Connects
    Public Module RemoteLoginFactory
        Public Function Create(server As Midarel.Entity.ServerEntity) As IRemoteLoginClient
            ' A missing or non-SystemModelDefault parameter gives Nothing here and selects Telnet.
            ' SSH is used only when the model reports SSL for Telnet.
            Dim defaultModel = TryCast(server.GetParameter("SystemDefault"), SystemModelDefault)

            If (defaultModel IsNot Nothing) AndAlso defaultModel.IsConnectionSSL(ConnectionMethodType.Telnet) Then
                Return New DartSshClient()
            End If

            Return New FrameworkTelnetClient()
        End Function
    End Module
End Namespace
