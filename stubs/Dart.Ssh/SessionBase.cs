// Stand-in for the Dart.Ssh library, which no registry serves: it hands on to SSH.NET (Renci.SshNet).
using System;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Renci.SshNet;

namespace Dart.Ssh
{
	/// <summary>
	/// What <see cref="Ssh"/> and <see cref="Sftp"/> share: the endpoint, the state and the two steps of opening a
	/// session. Connect only checks that the server accepts a TCP connection, because SSH.NET opens the SSH session
	/// and authenticates in one call; Authenticate opens the SSH.NET session with the user's password.
	/// </summary>
	public abstract class SessionBase
	{
		private readonly object _sync = new object();
		private ConnectionState _state = ConnectionState.Closed;
		private TcpClient _probe;
		private BaseClient _client;
		private int _timeout;

		/// <summary>
		/// The encoding of file names and of the text sent and received. It takes effect at the next Authenticate.
		/// </summary>
		public Encoding Encoding { get; set; } = Encoding.UTF8;

		/// <summary>
		/// Where the session connects to.
		/// </summary>
		public Connection Connection { get; } = new Connection();

		/// <summary>
		/// The state of the session. A session that the server has dropped reads as <see cref="ConnectionState.Closed"/>.
		/// </summary>
		public ConnectionState State
		{
			get
			{
				lock (_sync)
				{
					if (_state == ConnectionState.Authenticated && !_client.IsConnected)
					{
						return ConnectionState.Closed;
					}
					return _state;
				}
			}
		}

		/// <summary>
		/// Checks that the server accepts a TCP connection within <paramref name="timeout"/> milliseconds (0 or less: no
		/// limit of its own) and remembers the timeout for the SSH session.
		/// </summary>
		protected void ConnectCore(int timeout)
		{
			if (Connection.Proxy != null)
			{
				throw new NotSupportedException("The Dart.Ssh stand-in connects without a proxy.");
			}
			if (State != ConnectionState.Closed)
			{
				throw new InvalidOperationException("The session is not closed.");
			}
			Close();

			TcpClient probe = new TcpClient();
			lock (_sync)
			{
				_probe = probe;
				_state = ConnectionState.Connecting;
			}
			try
			{
				IAsyncResult result = probe.BeginConnect(Connection.RemoteEndPoint.HostNameOrAddress, Connection.RemoteEndPoint.Port, null, null);
				if (!result.AsyncWaitHandle.WaitOne(timeout > 0 ? timeout : Timeout.Infinite))
				{
					throw new TimeoutException(string.Format("No connection to {0}:{1} within {2} ms.", Connection.RemoteEndPoint.HostNameOrAddress, Connection.RemoteEndPoint.Port, timeout));
				}
				probe.EndConnect(result);
				lock (_sync)
				{
					if (_probe != probe)
					{
						throw new OperationCanceledException("The connection was aborted.");
					}
					_probe = null;
					_timeout = timeout;
					_state = ConnectionState.Connected;
				}
			}
			catch
			{
				lock (_sync)
				{
					if (_probe == probe)
					{
						_probe = null;
						_state = ConnectionState.Closed;
					}
				}
				throw;
			}
			finally
			{
				probe.Close();
			}
		}

		/// <summary>
		/// Opens the SSH session on the connected server with a user name and password. A session that is already open is
		/// replaced.
		/// </summary>
		public void Authenticate(string username, string password)
		{
			ConnectionState state = State;
			if (state != ConnectionState.Connected && state != ConnectionState.Authenticated)
			{
				throw new InvalidOperationException("Connect must succeed before Authenticate.");
			}

			ConnectionInfo info = new ConnectionInfo(Connection.RemoteEndPoint.HostNameOrAddress, Connection.RemoteEndPoint.Port, username, new PasswordAuthenticationMethod(username, password ?? string.Empty));
			info.Encoding = Encoding;
			if (_timeout > 0)
			{
				info.Timeout = TimeSpan.FromMilliseconds(_timeout);
			}
			BaseClient client = CreateClient(info);
			try
			{
				client.Connect();
			}
			catch
			{
				client.Dispose();
				throw;
			}

			BaseClient previous;
			lock (_sync)
			{
				previous = _client;
				_client = client;
				_state = ConnectionState.Authenticated;
			}
			if (previous != null)
			{
				previous.Dispose();
			}
		}

		/// <summary>
		/// Ends the session, or a Connect still running, and returns to <see cref="ConnectionState.Closed"/>.
		/// </summary>
		public void Close()
		{
			TcpClient probe;
			BaseClient client;
			lock (_sync)
			{
				probe = _probe;
				client = _client;
				_probe = null;
				_client = null;
				_state = ConnectionState.Closed;
			}
			if (probe != null)
			{
				probe.Close();
			}
			if (client != null)
			{
				client.Dispose();
			}
		}

		/// <summary>
		/// Makes the SSH.NET client of this kind of session.
		/// </summary>
		protected abstract BaseClient CreateClient(ConnectionInfo info);

		/// <summary>
		/// The SSH.NET client of the authenticated session.
		/// </summary>
		protected T GetClient<T>() where T : BaseClient
		{
			lock (_sync)
			{
				if (_state != ConnectionState.Authenticated)
				{
					throw new InvalidOperationException("The session is not authenticated.");
				}
				return (T)_client;
			}
		}
	}
}
