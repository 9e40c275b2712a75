namespace VALRIVIA.Framework.Net.Ftp
{
	/// <summary>
	/// Outcome of a transfer or delete of one <see cref="FtpFile"/>.
	/// </summary>
	public enum FtpFileStatus
	{
		/// <summary>
		/// The file was written by a transfer of several files (Get or Put with a pattern or a
		/// list), or describes a stream still to be sent.
		/// </summary>
		NewFile = 0,

		/// <summary>
		/// Another name of <see cref="NewFile"/>.
		/// </summary>
		Update = NewFile,

		/// <summary>
		/// A single file was transferred.
		/// </summary>
		TransferComplete = 1,

		/// <summary>
		/// The file or the emptied directory was deleted.
		/// </summary>
		DeleteComplete = 2,

		/// <summary>
		/// The matching files of the directory were deleted, but the directory still holds
		/// entries and was left in place.
		/// </summary>
		DeleteCompleteNotEmpty = 3,
	}
}
