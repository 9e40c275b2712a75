// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
namespace Dart.Ssh
{
	/// <summary>
	/// Where a session connects to.
	/// </summary>
	public class Connection
	{
		/// <summary>
		/// The proxy to connect through. The stand-in connects directly, so only <c>null</c> is supported.
		/// </summary>
		public object Proxy { get; set; }

		/// <summary>
		/// The server's host name or address and port.
		/// </summary>
		public RemoteEndPoint RemoteEndPoint { get; } = new RemoteEndPoint();
	}

	/// <summary>
	/// A server's host name or address and port.
	/// </summary>
	public class RemoteEndPoint
	{
		/// <summary>
		/// The host name or IP address of the server.
		/// </summary>
		public string HostNameOrAddress { get; set; }

		/// <summary>
		/// The TCP port of the server.
		/// </summary>
		public int Port { get; set; } = 22;
	}
}
