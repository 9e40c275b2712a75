/*
 * Tests the Telnet client's option negotiation and NVT byte rules. A TcpListener on a loopback
 * port acts as the server and accepts the client's connection, then writes raw command and data
 * bytes. Each test then collects what the client's Receive yields, or uses the Read helper to read
 * back what the client wrote. The last test drives TelnetStream directly through a TcpClient and a
 * reader thread, to check that a close in the middle of a command ends the read.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using VALRIVIA.Framework.Net;
using VALRIVIA.Framework.Net.Telnet;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// Option negotiation and the NVT data rules against a plain TCP listener that plays the server.
	/// </summary>
	public class TelnetOptionTests
	{
		/// <summary>
		/// Telnet command bytes as the protocol numbers them: IAC starts every command, SB and SE
		/// bracket a subnegotiation, and WILL, WONT and DO are the option verbs.
		/// </summary>
		private const byte IAC = 255, SB = 250, WILL = 251, WONT = 252, DO = 253, SE = 240;

		[Fact]
		public void AnswersTheServerOptionsAndDecodesTheData()
		{
			// Port 0 lets the system pick a free port, which the test reads back from
			// LocalEndpoint to connect.
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			Telnet telnet = new Telnet { ReceiveTimeout = 5000 };
			try
			{
				// Connect must come first on this single thread, so that AcceptSocket finds the
				// queued connection.
				telnet.Connect("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
				using (Socket server = listener.AcceptSocket())
				{
					// The server refuses nothing here: DO 5, WILL 1 (echo), DO 31 (window size),
					// DO 24 (terminal type), and a terminal-type SEND request (SB 24 1). Then come
					// data bytes with an escaped 255 (IAC IAC) and a CR NUL pair.
					server.Send(new byte[]
					{
						IAC, DO, 5, IAC, WILL, 1, IAC, DO, 31, IAC, DO, 24, IAC, SB, 24, 1, IAC, SE,
						(byte)'a', IAC, IAC, (byte)'b', 13, 0, (byte)'c',
					});
					List<byte> data = new List<byte>();
					// Commands and data can arrive over several Receive calls, so the loop runs
					// until five decoded bytes are in; each Segment is read through its Offset and
					// Count.
					while (data.Count < 5)
					{
						Segment segment = telnet.Receive();
						for (int i = 0; i < segment.Count; i++)
							data.Add(segment.Buffer[segment.Offset + i]);
					}
					telnet.Send(new byte[] { (byte)'x', IAC, 13, (byte)'y', 13, 10 });

					// IAC IAC decodes to one 255 byte and CR NUL to a bare CR, so the eleven data
					// bytes sent leave these five.
					Assert.Equal(new byte[] { (byte)'a', IAC, (byte)'b', 13, (byte)'c' }, data.ToArray());
					Assert.Equal(OptionState.On, telnet.Echo);
					// No WILL or DO answer comes for the server's WILL 1, DO 31 and DO 24, because
					// they agree with requests the client already sent. The window size is width
					// 80 and height 24, each as two bytes, and the terminal type reply uses 0
					// (IS).
					Assert.Equal(new byte[]
					{
						// the client's own requests on its first read
						IAC, WILL, 3, IAC, WILL, 31, IAC, WILL, 24, IAC, DO, 3, IAC, DO, 1,
						// an unknown option refused, the window size once agreed, the terminal type when asked
						IAC, WONT, 5, IAC, SB, 31, 0, 80, 0, 24, IAC, SE, IAC, SB, 24, 0, (byte)'t', (byte)'t', (byte)'y', IAC, SE,
						// IAC doubled, a bare CR followed by NUL, CR LF kept
						(byte)'x', IAC, IAC, 13, 0, (byte)'y', 13, 10,
					}, Read(server));
				}
			}
			finally
			{
				telnet.Close();
				listener.Stop();
			}
		}

		[Fact]
		public void AnswersToThisSidesRequestsRaiseTheEventOfTheirSide()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			Telnet telnet = new Telnet { ReceiveTimeout = 5000 };
			List<string> events = new List<string>();
			telnet.ServerOptionChanged += (sender, e) => events.Add("server " + e.Option.Code);
			telnet.ClientOptionChanged += (sender, e) => events.Add("client " + e.Option.Code);
			try
			{
				telnet.Connect("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
				using (Socket server = listener.AcceptSocket())
				{
					// agrees to the client's DO ECHO and WILL NAWS, then turns echo off again
					server.Send(new byte[] { IAC, WILL, 1, IAC, DO, 31, IAC, WONT, 1, (byte)'a' });
					telnet.Receive();

					// The events follow the byte order. WILL 1 and DO 31 answer the client's DO
					// ECHO and WILL NAWS, and WONT 1 raises the Echo event a second time as echo
					// turns off.
					Assert.Equal(new[] { "server Echo", "client WindowSize", "server Echo" }, events.ToArray());
				}
			}
			finally
			{
				telnet.Close();
				listener.Stop();
			}
		}

		[Fact]
		public void ReadEndsWhenTheServerClosesInsideACommand()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			try
			{
				using (TcpClient client = new TcpClient("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port))
				using (Socket server = listener.AcceptSocket())
				{
					TelnetStream telnet = new TelnetStream(client.GetStream(), Encoding.ASCII);
					// data, then an IAC DO whose option byte never comes before the close
					server.Send(new byte[] { (byte)'a', IAC, DO });
					// Shutting down the send side lets the client read end of stream right after
					// the unfinished IAC DO.
					server.Shutdown(SocketShutdown.Send);
					List<byte> data = new List<byte>();
					Exception thrown = null;
					// A Read that blocked forever would show as a false Join below rather than
					// hanging the run, and IsBackground keeps such a thread from holding the
					// process open.
					Thread reader = new Thread(() =>
					{
						try
						{
							byte[] buffer = new byte[16];
							for (int count; (count = telnet.Read(buffer, 0, buffer.Length)) > 0;)
								data.AddRange(new ArraySegment<byte>(buffer, 0, count));
						}
						catch (Exception ex)
						{
							thrown = ex;
						}
					}) { IsBackground = true };
					reader.Start();

					Assert.True(reader.Join(5000), "the read goes on after the close");
					Assert.Null(thrown);
					// Only 'a' is data; the unfinished command is dropped without an exception.
					Assert.Equal(new byte[] { (byte)'a' }, data.ToArray());
				}
			}
			finally
			{
				listener.Stop();
			}
		}

		/// <summary>
		/// Collects what the client wrote until Receive returns 0 or waits 500 ms without data; the
		/// SocketException from that timeout ends the loop, so the result is everything that came
		/// before a quiet period.
		/// </summary>
		private static byte[] Read(Socket server)
		{
			List<byte> read = new List<byte>();
			byte[] buffer = new byte[256];
			server.ReceiveTimeout = 500;
			try
			{
				for (int count; (count = server.Receive(buffer)) > 0;)
					read.AddRange(new ArraySegment<byte>(buffer, 0, count));
			}
			catch (SocketException)
			{
			}
			return read.ToArray();
		}
	}
}
