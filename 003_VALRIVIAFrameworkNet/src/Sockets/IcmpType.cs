namespace VALRIVIA.Framework.Net.Sockets
{
	/// <summary>
	/// ICMP message types (RFC 792) that <see cref="Ping"/> sends.
	/// </summary>
	public enum IcmpType
	{
		/// <summary>
		/// Echo request.
		/// </summary>
		EchoRequest = 8,
	}
}
