Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Namespace Device

    ''' <summary>
    ''' A controller on 127.0.0.1, served by Debian's servers on the ports that the clients of 001
    ''' and 002 take: vsftpd (FTP, 21), sshd of openssh-server (SSH and SFTP, 22) and telnetd of
    ''' inetutils-telnetd under xinetd (Telnet, 23), each with its configuration in a temporary
    ''' folder. One local user logs in to all three; its home folder is the FTP root and holds the
    ''' device's files. The jobs run in <see cref="Jobs"/>, a domain whose settings name the data
    ''' files that 001 ships. Needs root.
    ''' </summary>
    Public NotInheritable Class DeviceFixture
        Implements IDisposable

        Public Const User As String = "valdev"
        Public Const Password As String = "valdev-pass"

        Private ReadOnly _folder As String
        Private ReadOnly _servers As New List(Of Process)
        Private ReadOnly _domain As AppDomain

        ''' <summary>The device's files: the FTP root and the user's home folder.</summary>
        Public ReadOnly Property Root As String

        ''' <summary>Runs the jobs in the domain of the shipped data files.</summary>
        Public ReadOnly Property Jobs As DeviceJobs

        Public Sub New()
            _folder = Path.Combine(Path.GetTempPath(), "device-" & Guid.NewGuid().ToString("N"))
            Root = Path.Combine(_folder, "root")
            Dim empty As String = Path.Combine(_folder, "empty")
            Directory.CreateDirectory(Root)
            Directory.CreateDirectory(empty)
            Run("chmod", "755 " & _folder & " " & empty)
            If Run("id", "-u " & User) <> 0 Then Run("useradd", "-M -s /bin/sh " & User)
            Run("usermod", "-d " & Root & " -s /bin/sh " & User)
            SetPassword(Password)
            Run("chown", User & " " & Root)

            Dim ftp As String = Path.Combine(_folder, "vsftpd.conf")
            IO.File.WriteAllText(ftp, String.Join(vbLf, {
                "listen=YES", "listen_ipv6=NO", "listen_address=127.0.0.1", "listen_port=21",
                "background=NO", "anonymous_enable=NO", "local_enable=YES", "write_enable=YES",
                "local_umask=022", "local_root=" & Root, "chroot_local_user=YES", "allow_writeable_chroot=YES",
                "secure_chroot_dir=" & empty, "pam_service_name=vsftpd", "seccomp_sandbox=NO",
                "isolate=NO", "isolate_network=NO", "pasv_enable=YES", "pasv_address=127.0.0.1",
                "xferlog_enable=NO", ""}))
            Start("/usr/sbin/vsftpd", ftp)

            Dim hostKey As String = Path.Combine(_folder, "host_key")
            Run("ssh-keygen", "-q -t ed25519 -N """" -f " & hostKey)
            Dim ssh As String = Path.Combine(_folder, "sshd.conf")
            IO.File.WriteAllText(ssh, String.Join(vbLf, {
                "ListenAddress 127.0.0.1:22", "HostKey " & hostKey, "PidFile " & Path.Combine(_folder, "sshd.pid"),
                "PasswordAuthentication yes", "KbdInteractiveAuthentication no", "UsePAM yes", "StrictModes no",
                "Subsystem sftp internal-sftp", ""}))
            Directory.CreateDirectory("/run/sshd")
            Start("/usr/sbin/sshd", "-D -e -f " & ssh)

            Dim inetd As String = Path.Combine(_folder, "xinetd.conf")
            IO.File.WriteAllText(inetd, "defaults" & vbLf & "{" & vbLf & vbTab & "bind = 127.0.0.1" & vbLf & "}" & vbLf &
                "service telnet-device" & vbLf & "{" & vbLf & vbTab & "type = UNLISTED" & vbLf & vbTab & "socket_type = stream" & vbLf &
                vbTab & "protocol = tcp" & vbLf & vbTab & "wait = no" & vbLf & vbTab & "user = root" & vbLf & vbTab & "port = 23" & vbLf &
                vbTab & "server = /usr/sbin/telnetd" & vbLf & vbTab & "server_args = -h" & vbLf & "}" & vbLf)
            Start("/usr/sbin/xinetd", "-dontfork -stayalive -f " & inetd & " -filelog " & Path.Combine(_folder, "xinetd.log") & " -pidfile " & Path.Combine(_folder, "xinetd.pid"))

            Try
                For Each port As Integer In {21, 22, 23}
                    WaitUntilListening(port)
                Next
                ' A server that could not take its port (another one holds it) ends soon after starting,
                ' or, for xinetd, logs it.
                Thread.Sleep(500)
                For Each server As Process In _servers
                    If server.HasExited Then Throw New InvalidOperationException(server.StartInfo.FileName & " exited with code " & server.ExitCode)
                Next
                If IO.File.ReadAllText(Path.Combine(_folder, "xinetd.log")).Contains("bind failed") Then Throw New InvalidOperationException("port 23 is taken")
            Catch
                StopServers()
                Directory.Delete(_folder, True)
                Throw
            End Try

            _domain = DeviceJobs.CreateDomain(Path.Combine(_folder, "device.config"))
            Jobs = DeviceJobs.Create(_domain)
        End Sub

        ''' <summary>Empties the device's folder.</summary>
        Public Sub Clear()
            For Each entry As String In Directory.GetFileSystemEntries(Root)
                If Directory.Exists(entry) Then Directory.Delete(entry, True) Else IO.File.Delete(entry)
            Next
        End Sub

        ''' <summary>Writes a file (or, for a name ending in "/", a folder) on the device as its user's own.</summary>
        Public Sub Seed(ByVal relativePath As String, Optional ByVal content As Byte() = Nothing)
            Dim target As String = Path.Combine(Root, relativePath)
            If relativePath.EndsWith("/") Then
                Directory.CreateDirectory(target)
            Else
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                IO.File.WriteAllBytes(target, If(content, New Byte() {}))
            End If
            Run("chown", "-R " & User & " " & Root)
        End Sub

        Public Sub Seed(ByVal relativePath As String, ByVal content As String)
            Seed(relativePath, Text.Encoding.UTF8.GetBytes(content))
        End Sub

        ''' <summary>The path of a file on the device.</summary>
        Public Function DevicePath(ByVal relativePath As String) As String
            Return Path.Combine(Root, relativePath)
        End Function

        Public Sub SetPassword(ByVal value As String)
            Run("sh", "-c ""echo '" & User & ":" & value & "' | chpasswd""")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            StopServers()
            Try
                AppDomain.Unload(_domain)
            Finally
                Directory.Delete(_folder, True)
            End Try
        End Sub

        Private Sub StopServers()
            For Each server As Process In _servers
                If Not server.HasExited Then server.Kill()
                server.WaitForExit(5000)
            Next
        End Sub

        Private Sub Start(ByVal file As String, ByVal arguments As String)
            Dim server As Process = Process.Start(New ProcessStartInfo(file, arguments) With {.UseShellExecute = False, .RedirectStandardError = True})
            AddHandler server.ErrorDataReceived, Sub(sender, e)
                                                 End Sub
            server.BeginErrorReadLine()
            _servers.Add(server)
        End Sub

        Private Shared Function Run(ByVal file As String, ByVal arguments As String) As Integer
            Using process As Process = Process.Start(New ProcessStartInfo(file, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
                process.StandardError.ReadToEnd()
                process.StandardOutput.ReadToEnd()
                process.WaitForExit()
                Return process.ExitCode
            End Using
        End Function

        Private Sub WaitUntilListening(ByVal port As Integer)
            For i As Integer = 0 To 99
                For Each server As Process In _servers
                    If server.HasExited Then Throw New InvalidOperationException(server.StartInfo.FileName & " exited with code " & server.ExitCode)
                Next
                Try
                    Using client As New TcpClient()
                        client.Connect(IPAddress.Loopback, port)
                        Return
                    End Using
                Catch ex As SocketException
                    Thread.Sleep(100)
                End Try
            Next
            Throw New TimeoutException("no server listens on port " & port)
        End Sub

    End Class

    ''' <summary>
    ''' The test classes that share one <see cref="DeviceFixture"/>, since its ports are fixed.
    ''' </summary>
    <CollectionDefinition(DeviceCollection.Name)>
    Public Class DeviceCollection
        Implements ICollectionFixture(Of DeviceFixture)

        Public Const Name As String = "device"
    End Class

End Namespace
