using System;
using System.Net.Sockets;
using System.IO;
using System.Drawing;
using System.Text;
using System.Collections;


namespace VALRIVIA.Framework.Net.Telnet
{
	/// <summary>
	/// The Telnet class allows for communication using the Telnet protocol to remote servers.
	/// </summary>
	public class Telnet : Tcp
	{
		private TelnetStream _stream;

		public OptionCollection ClientOptions
		{
			get
			{
				return this._stream.ClientOptions;
			}
		}
		public OptionCollection ServerOptions
		{
			get
			{
				return this._stream.ServerOptions;
			}
		}

		/// <summary>
		/// Gets or sets the OptionState for the IsBinary option.
		/// </summary>
		/// <value>One of the OptionState values.</value>
		public OptionState Binary
		{
			get
			{
				return GetOptions(OptionCode.TransmitBinary, ServerOptions);
			}

			set
			{
				// Binary mode is set for both directions together so the two sides stay in step.
				SetOptions(OptionCode.TransmitBinary, this._stream.ServerOptions, value);
				SetOptions(OptionCode.TransmitBinary, this._stream.ClientOptions, value);
			}
		}

		/// <summary>
		/// Gets or sets the OptionState for the Echo option.
		/// </summary>
		/// <value>One of the OptionState values.</value>
		public OptionState Echo
		{
			get
			{
				return GetOptions(OptionCode.Echo, ServerOptions);
			}
			set
			{
				SetOptions(OptionCode.Echo, this._stream.ServerOptions, value);
			}
		}

		/// <summary>
		/// Gets or sets the terminal client type for the TerminalType option.
		/// </summary>
		/// <value>A string specifying the terminal client type being used.</value>
		public string TerminalType
		{
			get
			{
				Option option = this._stream.ClientOptions[OptionCode.TerminalType];

				if (option == null) {
					return string.Empty;
				} else {
					// Byte 0 of the sub-option is a leading zero byte and is skipped when decoding
					// the name.
					return Encoding.GetString(option.SubOption, 1, option.SubOption.Length - 1);
				}
			}

			set
			{
				Option option = this._stream.ClientOptions[OptionCode.TerminalType];
				byte[] tmp = Encoding.GetBytes(value);

				// The sub-option is a zero byte followed by the encoded terminal name.
				byte[] subOption = new byte[tmp.Length + 1];
				Array.Copy(tmp, 0, subOption, 1, tmp.Length);

				subOption[0] = 0;

				// An empty or null name removes the option rather than storing an empty
				// sub-option.
				if (!string.IsNullOrEmpty(value)) {
					if (option == null) {
						this._stream.ClientOptions.Add(new Option(OptionCode.TerminalType, subOption));
					} else {
						option.SubOption = subOption;
					}
				} else if (option != null) {
					this._stream.ClientOptions.Remove(option);
				}
			}
		}

		/// <summary>
		/// Gets or sets the terminal client size for the WindowSize option.
		/// </summary>
		/// <value>A Size object that contains the width (x) and height (y), in rows/characters.</value>
		public Size WindowSize
		{
			get
			{
				Option option = this._stream.ClientOptions[OptionCode.WindowSize];

				if (option == null) {
					return new Size(0, 0);
				} else {
					// Only the low byte of each 16-bit field is read, so widths or heights over
					// 255 are not represented.
					return new Size(option.SubOption[1], option.SubOption[3]);
				}
			}

			set
			{
				Option option = this._stream.ClientOptions[OptionCode.WindowSize];

				// A size of 0 by 0 removes the option instead of sending a zero size.
				if (value.Height == 0 && value.Width == 0) {
					this._stream.ClientOptions.Remove(option);
				} else {
					// Each dimension is a 16-bit field with the high byte fixed at zero.
					// Convert.ToByte throws for values over 255; for example, 80 by 24 encodes as
					// 0,80,0,24.
					byte[] windowSize = new byte[4];
					windowSize[0] = 0;
					windowSize[1] = Convert.ToByte(value.Width);
					windowSize[2] = 0;
					windowSize[3] = Convert.ToByte(value.Height);

					if (option == null) {
						this._stream.ClientOptions.Add(new Option(OptionCode.WindowSize, windowSize));
					} else {
						option.SubOption = windowSize;
					}
				}
			}
		}

		public event CommandEventHandler CommandReceived
		{
			add
			{
				this._stream.CommandReceived += value;
			}
			remove
			{
				this._stream.CommandReceived -= value;
			}
		}

		public event OptionEventHandler ClientOptionChanged
		{
			add
			{
				this._stream.ClientOptionChanged += value;
			}
			remove
			{
				this._stream.ClientOptionChanged -= value;
			}
		}

		public event OptionEventHandler ServerOptionChanged
		{
			add
			{
				this._stream.ServerOptionChanged += value;
			}
			remove
			{
				this._stream.ServerOptionChanged -= value;
			}
		}

		/// <summary>
		/// Initializes a new instance of the Telnet class.
		/// </summary>
		public Telnet()
		{
			// TelnetStream wraps the raw stream to handle command and option bytes, and segmented
			// reads are then layered on top of it.
			this._stream = new TelnetStream(Stream.CoreStream, Encoding);
			Stream = new SegmentedStream(this._stream);
		}

		/// <summary>
		/// Begin an asynchronous connection to a remote host.
		/// </summary>
		/// <param name="server">The server to connect to.</param>
		/// <returns>An IAsyncResult object representing the asynchronous call.</returns>
		public IAsyncResult BeginConnect(string server)
		{
			return BeginConnect(server, 23);
		}

		/// <summary>
		/// Connects to a remote host.
		/// </summary>
		/// <param name="server">The server to connect to.</param>
		public void Connect(string server)
		{
			Connect(server, 23);
		}

		public Segment Login(string server, string username, string password, string commandPrompt)
		{
			return Login(server, 23, username, password, commandPrompt);
		}

		public Segment Login(string server, int portNo, string username, string password, string commandPrompt)
		{
			// By default the prompts "gin:" and "word:" are matched, which covers the endings of
			// "login:" and "Password:".
			return Login(server, portNo, username, "gin:", password, "word:", commandPrompt);
		}

		public Segment Login(string server, string username, string usernameWaitString, string password, string passwordWaitString, string commandPrompt)
		{
			return Login(server, 23, username, usernameWaitString, password, passwordWaitString, commandPrompt);
		}

		public Segment Login(string server, int portNo, string username, string usernameWaitString, string password, string passwordWaitString, string commandPrompt)
		{
			// A timeout is needed and auto-receive must be off, because Login reads the stream
			// itself and relies on a timeout to end.
			if (AutoReceive || ReceiveTimeout == 0)
			{
				throw new InvalidOperationException();
			}

			string result = string.Empty;

			Connect(server, portNo);

			if (!string.IsNullOrEmpty(username))
			{
				try
				{
					result = WaitFor(usernameWaitString);
				}
				catch (SocketException ex)
				{
					// 10060 is the socket timeout code. It is tolerated only when data is already
					// buffered, and the login then goes on.
					if (ex.ErrorCode == 10060 && Stream.Available > 0)
					{
						// This error has occurred in the past when there is nothing available to be read (it can happen if, on login,
						// there is a password prompt, because the server has already placed the data into the stream and assumed that
						// there will be data to read if it is requested it from the stream).  The data will be in the Stream.Available
						// buffer, so we can ignore the error and continue on.
					}
					else
					{
						throw;
					}
				}

				Stream.Write(username + "\r\n");
			}

			if (!string.IsNullOrEmpty(password)) {
				try {
					result += WaitFor(passwordWaitString);
				} catch (SocketException ex) {
					if (ex.ErrorCode == 10060 && Stream.Available > 0) {
						// This error has occurred in the past when there is nothing available to be read (it can happen if, on login,
						// there is a password prompt, because the server has already placed the data into the stream and assumed that
						// there will be data to read if it is requested it from the stream).  The data will be in the Stream.Available
						// buffer, so we can ignore the error and continue on.
					} else {
						throw;
					}
				}

				Stream.Write(password + "\r\n");
			}

			try {
				if (!string.IsNullOrEmpty(commandPrompt)) {
					result = result + WaitFor(commandPrompt);
				} else {
					// With no prompt, reading goes on until a timeout ends the loop through the
					// handler below.
					while (true) {
						result += Stream.Read();
					}
				}
			} catch (SocketException ex) {
				// A TimedOut exception will always be thrown after the WaitFor is completed and it tries to
				// Read() again, so this ignores that error condition.  It just checks if there is any more
				// data on the stream and, if so, reads it and then exits.
				if (ex.ErrorCode != 10060) {
					throw;
				}

				if (Stream.Available > 0) {
					result += Stream.Read();
				}
			}

			// The length passed is the number of characters, which equals the byte count only for
			// single-byte encodings.
			return new Segment(Encoding.GetBytes(result), 0, result.Length, false, Encoding, System.Net.Sockets.SocketFlags.None);
		}

		/// <summary>
		/// Refresh all of the client options and server options (used when a new option is added).
		/// </summary>
		public void Refresh()
		{
			this._stream.Refresh();
		}

		public Segment SendCommand(Command command)
		{
			return this._stream.SendCommand(command);
		}

		public void SendOption(Command command, OptionCode code)
		{
			this._stream.SendOption(command, code);
		}

		public Segment SendSubOption(OptionCode code, byte[] subOption)
		{
			return this._stream.SendSubOption(code, subOption);
		}

		/// <summary>
		/// Blocks the caller while waiting for the specified prompt.
		/// </summary>
		/// <param name="prompt">The prompt to wait for, including the Environment.NewLine character if needed.</param>
		/// <returns>The data found prior to the prompt.</returns>
		public string WaitFor(string prompt)
		{
			return WaitFor(new string[] { prompt });
		}

		/// <summary>
		/// Blocks the caller while waiting for a prompt from an array of prompts.
		/// </summary>
		/// <param name="prompts">An array of prompts to wait for.</param>
		/// <returns>The data found prior to the prompt.</returns>
		public string WaitFor(string[] prompts)
		{
			if (ReceiveTimeout == 0)
			{
				throw new InvalidOperationException();
			}

			ArrayList promptBytes = new ArrayList(prompts.Length);
			foreach (string prompt in prompts) {
				promptBytes.Add(Encoding.GetBytes(prompt));
			}

			bool isWaitForComplete = false;
			StringBuilder result = new StringBuilder();
			byte[] buffer = new byte[1024];

			while (!isWaitForComplete) {
				int count = Stream.Read(buffer, promptBytes, 0, buffer.Length, ref isWaitForComplete);

				// NUL bytes are replaced with spaces so they do not end up embedded in the
				// returned string.
				for (int i = 0; i <= count - 1; i++) {
					if (buffer[i] == 0) {
						buffer[i] = 32;
					}
				}

				result.Append(Encoding.GetString(buffer, 0, count));
			}

			return result.ToString();
		}

		private OptionState GetOptions(OptionCode code, OptionCollection collection)
		{
			Option option = collection[code];

			if (option == null) {
				return OptionState.Off;
			} else {
				return option.State;
			}
		}

		private void SetOptions(OptionCode code, OptionCollection collection, OptionState state)
		{
			// Off while disconnected removes the option outright; when connected the option is
			// kept so the change can be negotiated.
			if (state == OptionState.Off && !Connected) {
				collection.Remove(collection[code]);
			} else {
				Option option = collection[code];
				if (option == null) {
					collection.Add(new Option(code, null, state));
				} else {
					option.State = state;
				}

				// A change made while connected is renegotiated at once; while disconnected it
				// takes effect on the next connect.
				if (Connected) {
					this._stream.Refresh();
				}
			}
		}

		private void ConnectedChangedEx(object sender, EventArgs e)
		{
			// Options go back to their original states on each new connection, so negotiation
			// starts fresh.
			if (Connected) {
				this._stream.Reset();
			}
		}
	}
}
