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
	}
}
