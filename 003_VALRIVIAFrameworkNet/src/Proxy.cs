namespace VALRIVIA.Framework.Net
{
	using System;

	/// <summary>
	/// Contains the basic information about the available proxy server.
	/// </summary>
	#if NET
	[CLSCompliant(false)]
	#endif
	public class Proxy
	{
		private ProxyType _type;
		private string _server;
		private int _serverPort;
		private string _username;
		private string _password;

		/// <summary>
		/// Gets or sets the type of current proxy.
		/// </summary>
		public ProxyType Type
		{
			get { return _type; }
			set { _type = value; }
		}

		/// <summary>
		/// Gets or sets the address of the proxy server.
		/// </summary>
		public string Server
		{
			get { return _server; }
			set { _server = value; }
		}

		/// <summary>
		/// Gets or sets the server port.
		/// </summary>
		public int ServerPort
		{
			get { return _serverPort; }
			set { _serverPort = value; }
		}

		/// <summary>
		/// Gets or sets the username used.
		/// </summary>
		public string Username
		{
			get { return _username; }
			set { _username = value; }
		}

		/// <summary>
		/// Gets or sets the password used.
		/// </summary>
		public string Password
		{
			get { return _password; }
			set { _password = value; }
		}

		/// <summary>
		/// Constructs a new instance of this class with default property values: <see cref="Type"/> = <see cref="ProxyType.None"/>, <see cref="Server"/> = empty string, <see cref="Username"/> = empty string, <see cref="Password"/> = empty string.
		/// </summary>
		public Proxy()
		{
			_type = ProxyType.None;
			_server = string.Empty;
			_username = string.Empty;
			_password = string.Empty;
		}
	}
}
