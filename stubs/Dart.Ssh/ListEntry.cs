// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
namespace Dart.Ssh
{
	/// <summary>
	/// One entry of a remote directory listing.
	/// </summary>
	public class ListEntry
	{
		internal ListEntry(string fileName, string longEntry)
		{
			FileName = fileName;
			LongEntry = longEntry;
		}

		/// <summary>
		/// The entry's name, without its directory.
		/// </summary>
		public string FileName { get; }

		/// <summary>
		/// The entry as one line of a Unix long listing (<c>ls -l</c>).
		/// </summary>
		public string LongEntry { get; }
	}
}
