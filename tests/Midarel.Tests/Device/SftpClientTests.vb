Imports Midarel.SFC.Connects
Imports VALRIVIA.Framework.Net.Ftp

Namespace Device

    ''' <summary>
    ''' 001's SFTP client against sshd: the reply codes its commands answer with, which the script
    ''' steps test (a folder is taken only when CWD answers 250).
    ''' </summary>
    <Collection(DeviceCollection.Name)>
    Public Class SftpClientTests

        Private ReadOnly _device As DeviceFixture

        Public Sub New(ByVal device As DeviceFixture)
            _device = device
            _device.Clear()
        End Sub

        <Fact>
        Public Sub CommandsAnswer250WhenDoneAnd550WhenTheDeviceRefuses()
            _device.Seed("data/")
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                Assert.Equal(250, client.Invoke(FtpCommand.CWD, "data", False).Response.Code)
                Assert.Equal(550, client.Invoke(FtpCommand.CWD, "missing", False).Response.Code)
                Assert.Equal(550, client.Invoke(FtpCommand.DeleteFile, "missing.txt", False).Response.Code)
            Finally
                client.Close()
            End Try
        End Sub

    End Class

End Namespace
