namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Telnet option codes, with the byte values sent after WILL, WONT, DO, DONT and SB.
	/// </summary>
	public enum OptionCode
	{
		/// <summary>
		/// No option. It lies outside the byte range, so it never stands for a received code.
		/// </summary>
		None = -1,
		/// <summary>Binary transmission (RFC 856).</summary>
		TransmitBinary = 0,
		/// <summary>Echo (RFC 857).</summary>
		Echo = 1,
		/// <summary>Suppress go ahead (RFC 858).</summary>
		SuppressGoAheads = 3,
		/// <summary>Terminal type (RFC 1091).</summary>
		TerminalType = 24,
		/// <summary>Negotiate about window size (RFC 1073).</summary>
		WindowSize = 31,
	}
}
