namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Telnet commands, with the byte values that follow IAC on the wire (RFC 854).
	/// </summary>
	public enum Command
	{
		/// <summary>End of sub-negotiation parameters.</summary>
		SE = 240,
		/// <summary>No operation.</summary>
		NOP = 241,
		/// <summary>The data stream portion of a Synch.</summary>
		DataMark = 242,
		/// <summary>NVT character BRK.</summary>
		Break = 243,
		/// <summary>Interrupt process.</summary>
		InterruptProcess = 244,
		/// <summary>Abort output.</summary>
		AbortOutput = 245,
		/// <summary>Are you there.</summary>
		AreYouThere = 246,
		/// <summary>Erase character.</summary>
		EraseCharacter = 247,
		/// <summary>Erase line.</summary>
		EraseLine = 248,
		/// <summary>Go ahead.</summary>
		GoAhead = 249,
		/// <summary>Start of sub-negotiation of the option that follows.</summary>
		SB = 250,
		/// <summary>The sender wants to perform, or performs, the option.</summary>
		Will = 251,
		/// <summary>The sender refuses to perform the option.</summary>
		Wont = 252,
		/// <summary>The sender asks the other side to perform the option.</summary>
		Do = 253,
		/// <summary>The sender asks the other side to stop performing the option.</summary>
		Dont = 254,
		/// <summary>Interpret as command.</summary>
		IAC = 255,
	}
}
