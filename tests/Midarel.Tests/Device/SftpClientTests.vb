Imports Midarel.SFC.Connects
Imports VALRIVIA.Framework.Net.Ftp

Namespace Device

    ''' <summary>
    ''' 001's SFTP client against sshd: the reply codes its commands answer with, which the script
    ''' steps test (a folder is taken only when CWD answers 250).
    ''' </summary>
    <Collection(DeviceCollection.Name)>
    Public Class SftpClientTests

        ''' <summary>
        ''' Shared with every test class of the collection, so each test clears it first.
        ''' </summary>
        Private ReadOnly _device As DeviceFixture

        ''' <summary>
        ''' Clearing in the constructor keeps files seeded by other tests out of the listings and
        ''' deletions asserted here.
        ''' </summary>
        Public Sub New(ByVal device As DeviceFixture)
            _device = device
            _device.Clear()
        End Sub

        <Fact>
        Public Sub CommandsAnswer250WhenDoneAnd550WhenTheDeviceRefuses()
            ' A trailing slash seeds a folder rather than a file.
            _device.Seed("data/")
            ' Timeout is in milliseconds; 30000 leaves the local server plenty of time.
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                ' With the last argument False, the reply code is returned in Response rather than
                ' thrown, so 250 and 550 can both be read.
                Assert.Equal(250, client.Invoke(FtpCommand.CWD, "data", False).Response.Code)
                ' A folder that is not there gives 550, the code the script steps treat as "not
                ' taken".
                Assert.Equal(550, client.Invoke(FtpCommand.CWD, "missing", False).Response.Code)
                ' Deleting a missing file also answers 550 instead of raising.
                Assert.Equal(550, client.Invoke(FtpCommand.DeleteFile, "missing.txt", False).Response.Code)
            Finally
                ' Closing in Finally ends the session even when an assertion fails.
                client.Close()
            End Try
        End Sub

        <Fact>
        Public Sub ListTakesAStarPatternAsAWildcardOverTheWholeName()
            ' The seeded names separate a true wildcard from a substring match. b.txt.bak contains
            ' ".txt" but does not end with it, and ctxt ends in "txt" without the dot.
            _device.Seed("data/a.txt")
            _device.Seed("data/b.txt.bak")
            _device.Seed("data/ctxt")
            ' A file in the starting folder, which the pattern without a folder must find.
            _device.Seed("d.txt")
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                ' Only a.txt matches, so "*.txt" has to cover the whole name.
                Assert.Equal({"a.txt"}, Names(client.List("data/*.txt", True)))
                ' Without a slash, the folder the session started in.
                Assert.Equal({"d.txt"}, Names(client.List("*.txt", True)))
            Finally
                client.Close()
            End Try
        End Sub

        <Fact>
        Public Sub DeleteWithAStarPatternRemovesOnlyTheNamesItMatches()
            _device.Seed("data/a.txt")
            _device.Seed("data/b.txt.bak")
            _device.Seed("data/ctxt")
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                ' Deletes inside "data" by pattern, with both flags False.
                client.Delete("data", "*.txt", False, False)
            Finally
                client.Close()
            End Try
            ' The two names the pattern does not match are still there, sorted so the order of the
            ' listing does not matter.
            Assert.Equal({"b.txt.bak", "ctxt"}, Directory.GetFiles(_device.DevicePath("data")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray())
        End Sub

        <Fact>
        Public Sub DeleteWithoutRemoveEmptyDirectoriesKeepsAMatchingDirectory()
            _device.Seed("data/a.txt")
            _device.Seed("data/sub/")
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                ' "*" also matches the subfolder, yet with both flags False only the file goes.
                client.Delete("data", "*", False, False)
            Finally
                client.Close()
            End Try
            Assert.True(Directory.Exists(_device.DevicePath("data/sub")))
            Assert.False(IO.File.Exists(_device.DevicePath("data/a.txt")))
        End Sub

        <Fact>
        Public Sub PutOfFilesTakesTheirNamesBelowTheRemoteRoot()
            _device.Seed("data/")
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                ' A stream becomes a remote file named by its FtpFile entry, placed directly in
                ' the target folder.
                client.Put({New FtpFile(New MemoryStream(New Byte() {1, 2}), "a.txt")}, "data", False)
            Finally
                client.Close()
            End Try
            Assert.True(IO.File.Exists(_device.DevicePath("data/a.txt")))
        End Sub

        <Fact>
        Public Sub PutOfAFolderWithSubDirectoriesPutsItsFilesInTheFolderOfItsName()
            _device.Seed("data/pkg/")
            ' A fresh, unique temp parent keeps runs apart; the last part "pkg" is the name the
            ' remote folder must take.
            Dim local As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "pkg")
            Directory.CreateDirectory(local)
            IO.File.WriteAllText(Path.Combine(local, "a.txt"), "a")
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = DeviceFixture.Password, .Timeout = 30000}
            Try
                ' The files matching the pattern are sent into a remote folder named after the
                ' local folder, below "data".
                client.Put(local, "*.txt", "data", True, False)
            Finally
                client.Close()
                ' Deletes the unique parent folder with everything in it, after the client is
                ' closed.
                Directory.Delete(Path.GetDirectoryName(local), True)
            End Try
            Assert.True(IO.File.Exists(_device.DevicePath("data/pkg/a.txt")))
        End Sub

        <Fact>
        Public Sub ACallAfterAFailedAuthenticationAuthenticatesAgain()
            _device.Seed("d.txt")
            ' Starts with a wrong password so the first call must fail authentication.
            Dim client As New DartSftpClient() With {.Server = "127.0.0.1", .Username = DeviceFixture.User, .Password = "wrong", .Timeout = 30000}
            Try
                ' Any exception is accepted; only the failure counts.
                Assert.ThrowsAny(Of Exception)(Function() client.List("*.txt", True))
                ' The same client instance is reused with the right password, so the next call
                ' must authenticate anew.
                client.Password = DeviceFixture.Password
                Assert.Equal({"d.txt"}, Names(client.List("*.txt", True)))
            Finally
                client.Close()
            End Try
        End Sub

        <Fact>
        Public Sub SshLoginWaitsLongerForTheFirstPromptThanForLaterReads()
            ' The login shell reads its profile before the first prompt, as a slow login message.
            _device.Seed(".profile", "sleep 3" & vbLf)
            ' A 5000 ms connect timeout, longer than the 3 s the profile sleeps before the first
            ' prompt.
            Dim client As New DartSshClient() With {.ConnectTimeout = 5000}
            Try
                ' "$" is the prompt text Login waits for before it returns.
                client.Login("127.0.0.1", DeviceFixture.User, DeviceFixture.Password, "$")
                Assert.True(client.Connected)
            Finally
                client.Close()
            End Try
        End Sub

        <Fact>
        Public Sub SshCloseAfterAFailedLoginClosesTheConnection()
            Dim client As New DartSshClient() With {.ConnectTimeout = 5000}
            ' The failed login throws, but Close must still be safe to call afterwards.
            Assert.ThrowsAny(Of Exception)(Sub() client.Login("127.0.0.1", DeviceFixture.User, "wrong", "$"))
            client.Close()
            ' After Close the client must not report a live connection left over from the failed
            ' login.
            Assert.False(client.Connected)
        End Sub

        <Fact>
        Public Sub SshStreamReadsTheShellOfTheLatestLogin()
            Dim client As New DartSshClient() With {.ConnectTimeout = 5000}
            Try
                client.Login("127.0.0.1", DeviceFixture.User, DeviceFixture.Password, "$")
                ' The first login already offers a stream; it is closed on the next line to show
                ' the later one replaces it.
                Assert.NotNull(client.Stream)
                client.Close()
                client.Login("127.0.0.1", DeviceFixture.User, DeviceFixture.Password, "$")
                ' The command ends in a carriage return so the shell runs it.
                client.Send("echo ok" & vbCr)
                ' Read waits for "ok" in the new shell's output; a stream still bound to the
                ' closed login would not receive it.
                Assert.Contains("ok", client.Stream.Read("ok"))
            Finally
                client.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Keeps only the text after the last "/". LastIndexOf gives -1 when there is none, so the
        ''' +1 keeps the whole name. The names are sorted so listings compare regardless of server
        ''' order.
        ''' </summary>
        Private Shared Function Names(ByVal listing As Listing) As String()
            Return listing.Cast(Of ListEntry)().Select(Function(e) e.Name.Substring(e.Name.LastIndexOf("/"c) + 1)).OrderBy(Function(n) n).ToArray()
        End Function

    End Class

End Namespace
