using System;
using System.Collections.Generic;
using System.Text;
using System.Net.Sockets;
using System.Drawing;
using System.ComponentModel;
using System.Runtime.Remoting.Messaging;


namespace VALRIVIA.Framework.Net.Telnet
{
	public class Rlogin : Tcp
	{
		/// <summary>
		/// Signature matches Login so it can run asynchronously through BeginInvoke.
		/// </summary>
		delegate void LoginDelegate(string server, string username, string clientUsername, int serverPort);
		
		private Size _displayCharacters;
		
		/// <summary>
		/// Gets or sets the size, in characters, of the display for the terminal client - width/columns are first and height/rows are second (as x/y).
		/// </summary>
		public Size DisplayCharacters {
			get {
				return this._displayCharacters;
			}

			set {
				this._displayCharacters = value;
			}
		}

		private Size _displayPixels;

		/// <summary>
		/// Gets or sets the Size of the display for the terminal client in pixels - width/columns are first and height/rows are second (as x/y).
		/// </summary>
		public Size DisplayPixels {
			get {
				return this._displayPixels;
			}

			set {
				this._displayPixels = value;
			}
		}

		private string _terminalTypeSpeed;

		/// <summary>
		/// Gets or sets the terminal type and speed.
		/// </summary>
		public string TerminalTypeSpeed {
			get {
				return this._terminalTypeSpeed;
			}

			set {
				this._terminalTypeSpeed = value;
			}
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

		public delegate void EndLoginEventHandler(object sender, ExceptionEventArgs e);

		public event EndLoginEventHandler EndLogin;

		/// <summary>
		/// Create a new instance of the Rlogin class.
		/// </summary>
		public Rlogin()
		{
			// Defaults: 72 columns by 24 rows, 640 by 480 pixels, and terminal type vt320 at 19200
			// baud.
			this._displayCharacters = new Size(72, 24);
			this._displayPixels = new Size(640, 480);
			this._terminalTypeSpeed = "vt320/19200";
		}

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

		public IAsyncResult BeginLogin(string server, string username, object state)
		{
			return BeginLogin(server, username, string.Empty, state);
		}
		public IAsyncResult BeginLogin(string server, string username, string clientUsername, object state)
		{
			return BeginLogin(server, username, clientUsername, -1, state);
		}
		public IAsyncResult BeginLogin(string server, string username, string clientUsername, int serverPort, object state)
		{
			LoginDelegate connectMethod = Login;
			return connectMethod.BeginInvoke(server, username, clientUsername, serverPort, AsyncCallbackLogin, state);
		}

		private void AsyncCallbackLogin(IAsyncResult ar)
		{
			Exception error = null;
			try {
				((LoginDelegate)((AsyncResult)ar).AsyncDelegate).EndInvoke(ar);
			} catch (Exception ex) {
				error = ex;
			}
			object state = ar.AsyncState;
			if (EndLogin != null) {
				ExceptionEventArgs args = new ExceptionEventArgs(state, error);
				if (_synchronizingObject != null) {
					_synchronizingObject.BeginInvoke(EndLogin, new object[] { this, args });
				} else {
					EndLogin(this, args);
				}
			}
		}

		public void Login(string server)
		{
			Login(server, string.Empty);
		}

		public void Login(string server, string username)
		{
			Login(server, username, string.Empty);
		}

		public void Login(string server, string username, string clientUsername)
		{
			Login(server, username, clientUsername, -1);
		}

		public void Login(string server, string username, string clientUsername, int serverPort)
		{
			// Automatic receiving is paused so the handshake bytes read below are not taken by a
			// background reader. It is restored only on success.
			bool receiveState = AutoReceive;
			AutoReceive = false;

			// Binds the local end to a port from 512 to 1023, a reserved range.
			base.Connect(server, serverPort == -1 ? 513 : serverPort, null, 512, 1023);

			List<byte> buffer = new List<byte>();
			byte[] tmp = new byte[] { 31 };

			// The login record is a NUL byte, then client user, server user and terminal
			// type/speed, each ending in NUL.
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(clientUsername));
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(username));
			buffer.Add(0);
			buffer.AddRange(Encoding.GetBytes(this._terminalTypeSpeed));
			buffer.Add(0);

			Stream.Write(buffer.ToArray());

			// A single reply byte: none means the connection closed, and 1 is followed by an error
			// text from the server.
			if (Read(tmp, 0, 1, SocketFlags.None) == 0) {
				throw new ProtocolException();
			}

			if (tmp[0] == 1) {
				throw new ProtocolException(Receive().ToString());
			}

			// Once the login is accepted, an out-of-band 0x80 byte that the server sends before its
			// first output asks for the window size; without one the out-of-band read just fails.
			// The reply is a 4-byte marker, then rows, columns, pixel width and pixel height, each
			// as a big-endian 16-bit value. For example, 24 rows encode as 0,24.
			SocketError error;
			Socket.Poll(ReceiveTimeout * 1000, SelectMode.SelectRead);
			if (Socket.Receive(tmp, 0, 1, SocketFlags.OutOfBand, out error) == 1 && tmp[0] == 0x80) {
				buffer = new List<byte>();
				buffer.AddRange(new byte[] { 255, 255, 115, 115 });

				// Add the row/height
				buffer.Add(Convert.ToByte(this._displayCharacters.Height >> 8));
				buffer.Add(Convert.ToByte(this._displayCharacters.Height & 255));

				// Add the column/width
				buffer.Add(Convert.ToByte(this._displayCharacters.Width >> 8));
				buffer.Add(Convert.ToByte(this._displayCharacters.Width & 255));

				// Add the pixel width
				buffer.Add(Convert.ToByte(this._displayPixels.Width >> 8));
				buffer.Add(Convert.ToByte(this._displayPixels.Width & 255));

				// Add the pixel height
				buffer.Add(Convert.ToByte(this._displayPixels.Height >> 8));
				buffer.Add(Convert.ToByte(this._displayPixels.Height & 255));

				Stream.Write(buffer.ToArray());
			}

			AutoReceive = receiveState;
		}

		public string WaitFor(string prompt)
		{
			// A timeout is required; with zero, a missing prompt would block forever.
			if (ReceiveTimeout == 0) {
				throw new InvalidOperationException();
			}

			bool isWaitForComplete = false;
			string data = string.Empty;

			while (!isWaitForComplete) {
				// Reads in chunks of up to 1024 until the prompt is seen, keeping everything
				// received before it.
				data += Stream.Read(prompt, 1024, ref isWaitForComplete);
			}

			return data;
		}
	}
}
