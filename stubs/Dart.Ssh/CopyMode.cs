// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
namespace Dart.Ssh
{
	/// <summary>
	/// How <see cref="Sftp.Get"/> treats a local file that already exists.
	/// </summary>
	public enum CopyMode
	{
		/// <summary>The local file is replaced.</summary>
		Overwrite
	}
}
