// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
namespace Dart.Ssh
{
	/// <summary>
	/// Attributes of a remote file or directory.
	/// </summary>
	public class SftpAttributes
	{
		internal SftpAttributes(int permissions)
		{
			Permissions = permissions;
		}

		/// <summary>
		/// The Unix mode: file type bits and permission bits, e.g. octal 40755 for a directory with rwxr-xr-x.
		/// </summary>
		public int Permissions { get; }
	}
}
