namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// Negotiation state of a Telnet <see cref="Option"/>.
	/// </summary>
	public enum OptionState
	{
		/// <summary>The option is off.</summary>
		Off = 0,
		/// <summary>The option is on.</summary>
		On,
		/// <summary>This side will ask to turn the option on.</summary>
		RequestOn,
		/// <summary>This side will ask to turn the option off.</summary>
		RequestOff,
		/// <summary>A request was sent and the answer is awaited.</summary>
		Waiting,
		/// <summary>The option is turned on when the other side asks for it.</summary>
		Allow,
	}
}
