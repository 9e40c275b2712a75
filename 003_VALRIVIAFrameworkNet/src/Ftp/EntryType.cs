namespace VALRIVIA.Framework.Net.Ftp
{
	/// <summary>
	/// Kind of an entry of a directory listing.
	/// </summary>
	public enum EntryType
	{
		/// <summary>
		/// A line of a name listing, or a line whose kind could not be read.
		/// </summary>
		Unknown = 0,

		/// <summary>
		/// A plain file.
		/// </summary>
		File = 1,

		/// <summary>
		/// A directory.
		/// </summary>
		Directory = 2,

		/// <summary>
		/// Another name of <see cref="Directory"/>.
		/// </summary>
		Dir = Directory,

		/// <summary>
		/// The entries "." and "..".
		/// </summary>
		Dot = 3,
	}
}
