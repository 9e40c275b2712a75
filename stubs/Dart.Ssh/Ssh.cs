// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
using Renci.SshNet;

namespace Dart.Ssh
{
	/// <summary>
	/// An SSH client that runs an interactive shell.
	/// </summary>
	public class Ssh : SessionBase
	{
		/// <summary>
		/// The connect timeout in milliseconds when none is given: SSH.NET's own default.
		/// </summary>
		private const int DefaultTimeout = 30000;

		/// <summary>
		/// Connects to <see cref="SessionBase.Connection"/>'s endpoint.
		/// </summary>
		public void Connect()
		{
			ConnectCore(DefaultTimeout);
		}

		/// <summary>
		/// Starts a shell on the authenticated session and returns the stream that carries its input and output.
		/// </summary>
		public SessionStream StartShell()
		{
			ShellStream shell = GetClient<SshClient>().CreateShellStream("dumb", 80, 24, 0, 0, 4096);
			return new SessionStream(shell, Encoding);
		}

		protected override BaseClient CreateClient(ConnectionInfo info)
		{
			return new SshClient(info);
		}
	}
}
