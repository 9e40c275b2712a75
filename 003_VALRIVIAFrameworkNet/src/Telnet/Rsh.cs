/*
 * Runs one command on a remote host over rsh and returns all of its output as a single Segment.
 * Execute blocks the caller, while BeginExecute runs the five-argument Execute on a worker thread
 * through a delegate. When that finishes, the callback gathers the result or the exception and
 * raises EndExecute, through SynchronizingObject when one is set.
 */
using System;
using System.Text;
using System.IO;
using System.Net.Sockets;
using System.ComponentModel;
using System.Runtime.Remoting.Messaging;


namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// The Rsh class allows for communication using the Rsh protocol to a remote server.
	/// </summary>
	public class Rsh : Tcp
	{
		delegate Segment ExecuteDelegate(string server, string username, string command, string clientUsername, int serverPort);

		public delegate void EndExecuteEventHandler(object sender, SegmentEventArgs e);

		/// <summary>
		/// Initializes a new instance of the Rsh class.
		/// </summary>
		public Rsh()
		{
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

		public IAsyncResult BeginExecute(string server, string username, string command, object state)
		{
			return BeginExecute(server, username, command, string.Empty, state);
		}

		public IAsyncResult BeginExecute(string server, string username, string command, string clientUsername, object state)
		{
			// Port 514 is passed straight through; unlike Rexec, a port of -1 is not mapped to a
			// default.
			return BeginExecute(server, username, command, clientUsername, 514, state);
		}

		public IAsyncResult BeginExecute(string server, string username, string command, string clientUsername, int serverPort, object state)
		{
			ExecuteDelegate connectMethod = Execute;
			return connectMethod.BeginInvoke(server, username, command, clientUsername, serverPort, AsyncCallbackExecute, state);
		}

		public Segment Execute(string server, string username, string command)
		{
			return Execute(server, username, command, string.Empty);
		}

		public Segment Execute(string server, string username, string command, string clientUsername)
		{
			return Execute(server, username, command, clientUsername, 514);
		}

		public Segment Execute(string server, string username, string command, string clientUsername, int serverPort)
		{
			// Binds the local end to a port from 512 to 1023 before connecting.
			Connect(server, serverPort, null, 512, 1023);

			System.Collections.Generic.List<byte> buffer = new System.Collections.Generic.List<byte>();
			// Request layout is a zero byte, then client user, server user and command, each ended
			// by a zero byte. With "a", "b" and "ls" in a single-byte encoding this gives
			// 0,'a',0,'b',0,'l','s',0.
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(clientUsername));
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(username));
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(command));
			buffer.Add(0);

			Stream.Write(buffer.ToArray());

			// -1 means the stream ended before any reply, and 1 means the server's error text
			// follows and becomes the exception message. Any other byte falls through to reading
			// output.
			switch (Stream.ReadByte())
			{
				case -1:
					throw new ProtocolException();
				case 1:
					throw new ProtocolException(Receive().ToString());
			}

			MemoryStream ms = new MemoryStream();
			// Drains the rest of the connection into memory to build the returned Segment.
			Stream.WriteTo(ms, false);

			byte[] tmp = ms.ToArray();
			return new Segment(tmp, 0, tmp.Length, false, Encoding, SocketFlags.None);
		}

		private void AsyncCallbackExecute(IAsyncResult ar)
		{
			// EndInvoke rethrows any exception from Execute, so EndExecute gets either a result or
			// an error with a null result.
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
				// BeginInvoke queues the event and returns without waiting; otherwise handlers run
				// on the worker thread.
				if (_synchronizingObject != null) {
					_synchronizingObject.BeginInvoke(EndExecute, new object[] { this, args });
				} else {
					EndExecute(this, args);
				}
			}
		}
	}
}
