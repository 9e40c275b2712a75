// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
namespace Dart.Ssh
{
	/// <summary>
	/// The state of an <see cref="Ssh"/> or <see cref="Sftp"/> session.
	/// </summary>
	public enum ConnectionState
	{
		/// <summary>No connection; Connect may be called.</summary>
		Closed,
		/// <summary>Connect is reaching the server.</summary>
		Connecting,
		/// <summary>The server answered; Authenticate opens the SSH session.</summary>
		Connected,
		/// <summary>The SSH session is open and authenticated.</summary>
		Authenticated
	}
}
