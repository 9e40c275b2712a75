namespace VALRIVIA.Framework.Net.Sockets
{
	/// <summary>
	/// How <see cref="Ping"/> reaches the remote host.
	/// </summary>
	public enum PingType
	{
		/// <summary>
		/// An ICMP echo request.
		/// </summary>
		Icmp = 0,
	}
}
