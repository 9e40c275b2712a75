using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// Runs Debian's xinetd on 127.0.0.1 with telnetd (inetutils-telnetd), in.rexecd, in.rlogind
	/// and in.rshd (rsh-server) and its own UDP daytime and time services, and chronyd (chrony) as
	/// an NTP server, all on their standard ports, which the clients take by default (the time
	/// clients cannot be given another). A local user may log in with a password or, from
	/// 127.0.0.1, through its .rhosts. Needs root.
	/// </summary>
	public sealed class InetdFixture : IDisposable
	{
		public const string Server = "127.0.0.1";
		public const string User = "valnet";
		public const string Password = "valnet-pass";

		private readonly string _folder;
		private readonly Process _inetd;
		private readonly Process _chrony;

		public InetdFixture()
		{
			_folder = Path.Combine(Path.GetTempPath(), "inetd-" + Guid.NewGuid().ToString("N"));
			string home = Path.Combine(_folder, "home");
			Directory.CreateDirectory(home);
			Run("chmod", "755 " + _folder);
			if (Run("id", "-u " + User) != 0)
				Run("useradd", "-M -s /bin/sh " + User);
			Run("usermod", "-d " + home + " " + User);
			Run("sh", "-c \"echo '" + User + ":" + Password + "' | chpasswd\"");
			File.WriteAllText(Path.Combine(home, ".rhosts"), "localhost " + User + "\n127.0.0.1 " + User + "\n");
			Run("chown", "-R " + User + " " + home);
			Run("chmod", "600 " + Path.Combine(home, ".rhosts"));

			string config = Path.Combine(_folder, "xinetd.conf");
			File.WriteAllText(config, "defaults\n{\n\tbind = 127.0.0.1\n}\n"
				+ Service("telnet-test", 23, "/usr/sbin/telnetd", "-h")
				+ Service("exec-test", 512, "/usr/sbin/in.rexecd", null)
				+ Service("login-test", 513, "/usr/sbin/in.rlogind", null)
				+ Service("shell-test", 514, "/usr/sbin/in.rshd", null)
				+ Internal("daytime", 13) + Internal("time", 37));
			string log = Path.Combine(_folder, "xinetd.log");
			File.WriteAllText(log, "");
			ProcessStartInfo inetd = new ProcessStartInfo("/usr/sbin/xinetd", "-dontfork -stayalive -f " + config + " -filelog " + log + " -pidfile " + Path.Combine(_folder, "xinetd.pid")) { UseShellExecute = false };
			// The daytime service names the zone with %Z; "GMT" is a zone DateTime.Parse reads.
			inetd.EnvironmentVariables["TZ"] = "GMT";
			_inetd = Process.Start(inetd);

			string chrony = Path.Combine(_folder, "chrony.conf");
			File.WriteAllText(chrony, "port 123\nbindaddress 127.0.0.1\nallow 127.0.0.1\nlocal stratum 10\ncmdport 0\npidfile " + Path.Combine(_folder, "chronyd.pid") + "\n");
			_chrony = Process.Start(new ProcessStartInfo("/usr/sbin/chronyd", "-d -x -u root -f " + chrony) { UseShellExecute = false, RedirectStandardError = true });
			_chrony.ErrorDataReceived += delegate { };
			_chrony.BeginErrorReadLine();

			foreach (int port in new[] { 23, 512, 513, 514 })
				WaitUntilListening(port);
		}

		public void Dispose()
		{
			foreach (Process server in new[] { _inetd, _chrony })
			{
				if (!server.HasExited)
					server.Kill();
				server.WaitForExit(5000);
			}
			Directory.Delete(_folder, true);
		}

		private static string Service(string name, int port, string server, string arguments)
		{
			return "service " + name + "\n{\n\ttype = UNLISTED\n\tsocket_type = stream\n\tprotocol = tcp\n\twait = no\n\tuser = root\n\tport = " + port
				+ "\n\tserver = " + server + (arguments == null ? "" : "\n\tserver_args = " + arguments) + "\n}\n";
		}

		private static string Internal(string name, int port)
		{
			return "service " + name + "\n{\n\ttype = INTERNAL UNLISTED\n\tid = " + name + "-dgram\n\tsocket_type = dgram\n\tprotocol = udp\n\twait = yes\n\tport = " + port + "\n}\n";
		}

		private static int Run(string file, string arguments)
		{
			using (Process process = Process.Start(new ProcessStartInfo(file, arguments) { UseShellExecute = false, RedirectStandardOutput = true, RedirectStandardError = true }))
			{
				process.StandardError.ReadToEnd();
				process.StandardOutput.ReadToEnd();
				process.WaitForExit();
				return process.ExitCode;
			}
		}

		private void WaitUntilListening(int port)
		{
			for (int i = 0; i < 100; i++)
			{
				if (_inetd.HasExited)
					throw new InvalidOperationException("xinetd exited with code " + _inetd.ExitCode);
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
			throw new TimeoutException("xinetd did not start listening");
		}
	}

	/// <summary>
	/// The test classes that share one <see cref="InetdFixture"/>, since its ports are fixed.
	/// </summary>
	[CollectionDefinition(Name)]
	public class InetdCollection : ICollectionFixture<InetdFixture>
	{
		public const string Name = "inetd";
	}
}
