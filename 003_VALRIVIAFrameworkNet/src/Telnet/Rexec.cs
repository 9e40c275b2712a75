using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Net.Sockets;
using System.ComponentModel;
using System.Runtime.Remoting.Messaging;

namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// The Rexec class allows for communication using the Rexec protocol to a remote server.
	/// </summary>
	public class Rexec : Tcp
	{
		/// <summary>
		/// Signature matches Execute so it can be run asynchronously through BeginInvoke.
		/// </summary>
		delegate Segment ExecuteDelegate(string server, string username, string password, string command, int serverPort);

		public delegate void EndExecuteEventHandler(object sender, SegmentEventArgs e);

		/// <summary>
		/// Initializes a new instance of the Rexec class.
		/// </summary>
		public Rexec()
		{
			// Timeouts are in milliseconds, so both default to 30 seconds.
			ReceiveTimeout = 30000;
			SendTimeout = 30000;

		}

		private ISynchronizeInvoke _synchronizingObject;

		/// <summary>
		/// Gets or sets a ISynchronizeInvoke object used to synchronize the asynchronous method calls to their respective event.
		/// </summary>
		public ISynchronizeInvoke SynchronizingObject {
			get {
				return this._synchronizingObject;
			}

			set {
				this._synchronizingObject = value;
			}
		}

		public event EndExecuteEventHandler EndExecute;

		/// <summary>
		/// Begin an asynchronous connection to a remote host.
		/// </summary>
		/// <param name="server">The server to connect to.</param>
		/// <param name="serverPort">The server port to use for the connection, or -1 to use the default port.</param>
		/// <param name="client">The local endpoint to bind to.</param>
		/// <param name="clientPortMin">The minimum local port to bind to.</param>
		/// <param name="clientPortMax">The maximum local port to bind to.</param>
		/// <param name="state">An object containing state information about the method.</param>
		/// <returns>An IAsyncResult object representing the asynchronous call.</returns>
		/// <exception cref="InvalidOperationException">This member overrides Network.Connect. An exception is always thrown.</exception>
		public new IAsyncResult BeginConnect(string server, int serverPort, string client, int clientPortMin, int clientPortMax, object state)
		{
			throw new InvalidOperationException();
		}

		/// <summary>
		/// Establish a connection to a remote host.
		/// </summary>
		/// <summary>Connects to a remote host.</summary>
		/// <param name="server">The server to connect to.</param>
		/// <param name="serverPort">The server port to use for the connection, or -1 to use the default port.</param>
		/// <param name="client">The local endpoint to bind to.</param>
		/// <param name="clientPortMin">The minimum local port to bind to.</param>
		/// <param name="clientPortMax">The maximum local port to bind to.</param>
		/// <exception cref="InvalidOperationException">This member overrides Network.Connect. An exception is always thrown.</exception>
		public new void Connect(string server, int serverPort, string client, int clientPortMin, int clientPortMax)
		{
			throw new InvalidOperationException();
		}

		public IAsyncResult BeginExecute(string server, string username, string password, string command, object state)
		{
			return BeginExecute(server, username, password, command, -1, state);
		}

		public IAsyncResult BeginExecute(string server, string username, string password, string command, int serverPort, object state)
		{
			// Runs Execute on a thread-pool thread; AsyncCallbackExecute raises EndExecute when it
			// finishes.
			ExecuteDelegate connectMethod = Execute;
			return connectMethod.BeginInvoke(server, username, password, command, serverPort, AsyncCallbackExecute, state);
		}

		public Segment Execute(string server, string username, string password, string command)
		{
			return Execute(server, username, password, command, -1);
		}

		public Segment Execute(string server, string username, string password, string command, int serverPort)
		{
			// A port of -1 means the standard rexec port, 512.
			base.Connect(server, serverPort == -1 ? 512 : serverPort, null, 0, 0);

			// The request starts with a NUL byte, then user name, password and command, each
			// ending in NUL. For example, user "a", password "b" and command "ls" encode as
			// 0,'a',0,'b',0,'l','s',0.
			List<byte> buffer = new List<byte>();
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(username));
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(password));
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(command));
			buffer.Add(0);

			Stream.Write(buffer.ToArray());

			// A 0 byte means success; 1 is followed by an error message from the server; end of
			// stream means the server closed without replying.
			switch (Stream.ReadByte())
			{
				case -1:
					throw new ProtocolException();
				case 1:
					throw new ProtocolException(Receive().ToString());
			}

			MemoryStream ms = new MemoryStream();
			// Everything after the status byte is the command output, collected into a single
			// segment.
			Stream.WriteTo(ms, false);

			byte[] tmp = ms.ToArray();
			return new Segment(tmp, 0, tmp.Length, false, Encoding, SocketFlags.None);
		}

		private void AsyncCallbackExecute(IAsyncResult ar)
		{
			// EndInvoke rethrows any exception from Execute here on the callback thread; it is
			// passed on to EndExecute instead of a result.
			Segment result = null;
			Exception error = null;
			try {
				result = ((ExecuteDelegate)((AsyncResult)ar).AsyncDelegate).EndInvoke(ar);
			} catch (Exception ex) {
				error = ex;
			}
			object state = ar.AsyncState;
			if (EndExecute!=null) {
				SegmentEventArgs args = new SegmentEventArgs(result, error, state);
				if (_synchronizingObject != null) {
					_synchronizingObject.BeginInvoke(EndExecute, new object[] { this, args });
				} else {
					EndExecute(this, args);
				}
			}
		}
	}
}
