using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// Runs Debian's vsftpd on 127.0.0.1 and a free port, with its configuration in a temporary
	/// folder and a local user whose root is that folder's "root" directory. Needs root and the
	/// vsftpd package.
	/// </summary>
	public sealed class VsftpdFixture : IDisposable
	{
		public const string User = "valftp";
		public const string Password = "valftp-pass";

		private readonly string _folder;
		private readonly Process _server;

		public string Root { get; private set; }

		public string Server { get; private set; }

		public VsftpdFixture()
		{
			// The "N" format gives 32 hex digits without dashes, so each fixture gets a folder of
			// its own.
			_folder = Path.Combine(Path.GetTempPath(), "vsftpd-" + Guid.NewGuid().ToString("N"));
			Root = Path.Combine(_folder, "root");
			string empty = Path.Combine(_folder, "empty");
			Directory.CreateDirectory(Root);
			Directory.CreateDirectory(empty);
			// Mode 755 lets other users, the FTP user among them, enter the folder and the empty
			// directory.
			Run("chmod", "755 " + _folder + " " + empty);

			// id -u exits non-zero when the user does not exist, so useradd runs only when needed;
			// -M creates no home directory.
			if (Run("id", "-u " + User) != 0)
				Run("useradd", "-M -d /tmp -s /bin/sh " + User);
			// The password is set every time, so an existing user also gets the known password.
			Run("sh", "-c \"echo '" + User + ":" + Password + "' | chpasswd\"");
			// The FTP user owns the root, so uploads allowed by write_enable can land there.
			Run("chown", User + " " + Root);

			int port = FreePort();
			string config = Path.Combine(_folder, "vsftpd.conf");
			// background=NO keeps vsftpd in the foreground, so _server is the server itself and
			// Kill in Dispose stops it.
			File.WriteAllText(config, string.Join("\n", new[]
			{
				"listen=YES", "listen_ipv6=NO", "listen_address=127.0.0.1", "listen_port=" + port,
				"background=NO", "anonymous_enable=NO", "local_enable=YES", "write_enable=YES",
				"local_umask=022", "local_root=" + Root, "chroot_local_user=YES", "allow_writeable_chroot=YES",
				"secure_chroot_dir=" + empty, "pam_service_name=vsftpd", "seccomp_sandbox=NO",
				"isolate=NO", "isolate_network=NO", "pasv_enable=YES", "pasv_address=127.0.0.1",
				"xferlog_enable=NO", "",
			}));

			_server = Process.Start(new ProcessStartInfo("/usr/sbin/vsftpd", config) { UseShellExecute = false });
			Server = "127.0.0.1:" + port;
			WaitUntilListening(port);
		}

		/// <summary>
		/// Writes a file below the server root as the FTP user's own.
		/// </summary>
		public void Seed(string relativePath, string content)
		{
			string path = Path.Combine(Root, relativePath);
			Directory.CreateDirectory(Path.GetDirectoryName(path));
			File.WriteAllText(path, content);
			// Files written by this process belong to it, so the whole root is given back to the
			// FTP user.
			Run("chown", "-R " + User + " " + Root);
		}

		public void Dispose()
		{
			if (!_server.HasExited)
				_server.Kill();
			// Waiting for the exit lets the server let go of the folder before it is deleted.
			_server.WaitForExit(5000);
			Directory.Delete(_folder, true);
		}

		private static int Run(string file, string arguments)
		{
			// Output is redirected and read to the end before WaitForExit, so the child never
			// waits on a full pipe.
			using (Process process = Process.Start(new ProcessStartInfo(file, arguments) { UseShellExecute = false, RedirectStandardOutput = true }))
			{
				process.StandardOutput.ReadToEnd();
				process.WaitForExit();
				return process.ExitCode;
			}
		}

		private static int FreePort()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();
			return port;
		}

		private void WaitUntilListening(int port)
		{
			// Tries up to 100 times, 100 ms apart (about ten seconds), and fails at once with the
			// exit code if vsftpd has already stopped.
			for (int i = 0; i < 100; i++)
			{
				if (_server.HasExited)
					throw new InvalidOperationException("vsftpd exited with code " + _server.ExitCode);
				try
				{
					using (TcpClient client = new TcpClient())
					{
						client.Connect(IPAddress.Loopback, port);
						return;
					}
				}
				catch (SocketException)
				{
					Thread.Sleep(100);
				}
			}
			throw new TimeoutException("vsftpd did not start listening");
		}
	}
}
