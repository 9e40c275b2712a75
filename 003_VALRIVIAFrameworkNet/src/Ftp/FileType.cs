namespace VALRIVIA.Framework.Net.Ftp
{
	/// <summary>
	/// Representation type of a transfer, sent with the TYPE command.
	/// </summary>
	public enum FileType
	{
		/// <summary>
		/// ASCII (TYPE A). The client passes the bytes on unchanged; only a server that converts
		/// line ends changes them.
		/// </summary>
		Ascii = 0,

		/// <summary>
		/// Another name of <see cref="Ascii"/>.
		/// </summary>
		Text = Ascii,

		/// <summary>
		/// Binary (TYPE I).
		/// </summary>
		Image = 1,
	}
}
