namespace VALRIVIA.Framework.Net
{
	/// <summary>
	/// Kind of proxy a <see cref="Proxy"/> describes.
	/// </summary>
	public enum ProxyType
	{
		/// <summary>
		/// No proxy: connect to the server directly.
		/// </summary>
		None = 0,
	}
}
