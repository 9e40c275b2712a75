' Chooses the FTP implementation for a server: the SFTP adapter when its settings ask for an
' encrypted FTP connection, otherwise the framework FTP adapter.
Imports VALRIVIA.Framework.Net
Imports Midarel.SFC.Entity

Namespace SFC.Connects
    Public Module FtpClientFactory
        ''' <summary>
        ''' 创建IFtpClient实例对象
        ''' </summary>
        Public Function Create(server As Midarel.Entity.ServerEntity) As IFtpClient
            ' TryCast gives Nothing for a missing parameter or one of another type, and that falls
            ' through to plain FTP.
            Dim defaultModel = TryCast(server.GetParameter("SystemDefault"), SystemModelDefault)

            If (defaultModel IsNot Nothing) AndAlso defaultModel.IsConnectionSSL(ConnectionMethodType.FTP) Then
                Return New DartSftpClient()
            End If

            Return New FrameworkFtpClient()
        End Function
    End Module
End Namespace
