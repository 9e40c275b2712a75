namespace VALRIVIA.Framework.Util
{
	using System.Xml.Serialization;
	using System.Net.Sockets;
	using System.Security.Cryptography;

	/// <summary>
	/// Utility methods for programming on the net.
	/// </summary>
	public class NetworkUtils
	{
		/// <summary>
		/// Resolves a host name by DNS and returns its first IPv4 address, since the sockets of this
		/// library are IPv4, or its first address when it has none.
		/// </summary>
		internal static System.Net.IPAddress GetHostAddress(string hostName)
		{
			System.Net.IPAddress[] addresses = System.Net.Dns.GetHostEntry(hostName).AddressList;
			return System.Array.Find(addresses, delegate(System.Net.IPAddress a) { return a.AddressFamily == AddressFamily.InterNetwork; }) ?? addresses[0];
		}
	}
}
