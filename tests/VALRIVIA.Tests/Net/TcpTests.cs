/*
 * Connects the Tcp class to a TcpListener on a free loopback port and checks connect, send,
 * receive and close, both synchronous and through their End events, including the errors that a
 * refused connection and a peer reset produce.
 */
using System;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using VALRIVIA.Framework.Net;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// The asynchronous connect, send and receive of <see cref="Tcp"/> against a plain TCP listener
	/// that echoes what it gets.
	/// </summary>
	public class TcpTests
	{
		[Fact]
		public void ConnectSendAndReceiveEndThroughTheirEvents()
		{
			// Port 0 lets the system pick a free port, read back from LocalEndpoint.
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			Tcp tcp = new Tcp();
			// One AutoResetEvent serves the three steps in turn; each wait consumes the signal of
			// the step just begun.
			AutoResetEvent done = new AutoResetEvent(false);
			SegmentEventArgs sent = null, received = null;
			tcp.EndConnect += (sender, e) => done.Set();
			tcp.EndSend += (sender, e) => { sent = e; done.Set(); };
			tcp.EndReceive += (sender, e) => { received = e; done.Set(); };
			try
			{
				tcp.BeginConnect("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
				Assert.True(done.WaitOne(5000));
				Assert.True(tcp.Connected);
				using (Socket server = listener.AcceptSocket())
				{
					tcp.BeginSend(tcp.Stream.Encoding.GetBytes("ping"), 0, 4, SocketFlags.None, "state");
					Assert.True(done.WaitOne(5000));
					Assert.Equal("ping", sent.Segment.ToString());
					Assert.Equal("state", sent.State);

					byte[] buffer = new byte[16];
					// The server sends back exactly the bytes it received, so the receive yields
					// ping.
					server.Send(buffer, server.Receive(buffer), SocketFlags.None);
					tcp.BeginReceive(new byte[16]);
					Assert.True(done.WaitOne(5000));
					Assert.Equal("ping", received.Segment.ToString());
				}
			}
			finally
			{
				tcp.Close();
				listener.Stop();
			}
		}

		[Fact]
		public void FlushKeepsReceivedLinesThatAreNotReadYet()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			Tcp tcp = new Tcp { ReceiveTimeout = 2000 };
			try
			{
				tcp.Connect("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
				using (Socket server = listener.AcceptSocket())
				{
					server.Send(tcp.Stream.Encoding.GetBytes("first\r\nsecond\r\n"));
					// The pause lets both lines arrive before the first Read, so Flush has
					// buffered data it must keep.
					Thread.Sleep(200);

					Assert.Equal("first\r\n", tcp.Stream.Read("\r\n"));
					tcp.Stream.Write("ok\r\n");
					tcp.Stream.Flush();
					Assert.Equal("second\r\n", tcp.Stream.Read("\r\n"));
				}
			}
			finally
			{
				tcp.Close();
				listener.Stop();
			}
		}

		[Fact]
		public void ConnectedIsFalseAfterClose()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			Tcp tcp = new Tcp();
			tcp.Connect("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
			tcp.Close();
			listener.Stop();

			Assert.False(tcp.Connected);
		}

		[Fact]
		public void BeginConnectToAPortWithNoListenerEndsWithTheError()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			int port = ((IPEndPoint)listener.LocalEndpoint).Port;
			// Stopping the listener frees the port, so the connect is refused.
			listener.Stop();
			Tcp tcp = new Tcp();
			ExceptionEventArgs ended = null;
			ManualResetEvent done = new ManualResetEvent(false);
			tcp.EndConnect += (sender, e) => { ended = e; done.Set(); };
			// The state object comes back in the EndConnect event arguments together with the
			// exception.
			tcp.BeginConnect("127.0.0.1", port, null, 0, "state");

			Assert.True(done.WaitOne(5000));
			Assert.IsType<SocketException>(ended.Exception);
			Assert.Equal("state", ended.State);
		}

		[Fact]
		public void AutoReceiveEndsWithTheErrorWhenThePeerResets()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			Tcp tcp = new Tcp { AutoReceive = true };
			SegmentEventArgs ended = null;
			ManualResetEvent done = new ManualResetEvent(false);
			tcp.EndReceive += (sender, e) => { ended = e; done.Set(); };
			tcp.Connect("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
			Socket server = listener.AcceptSocket();
			// A zero linger timeout makes Close reset the connection instead of closing it
			// gracefully.
			server.LingerState = new LingerOption(true, 0);
			server.Close();
			listener.Stop();

			Assert.True(done.WaitOne(5000));
			Assert.IsType<SocketException>(ended.Exception);
			// The reset also leaves the client disconnected.
			Assert.False(tcp.Connected);
		}

		[Fact]
		public void BeginSendEndsWithTheErrorWhenThePeerHasReset()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			Tcp tcp = new Tcp();
			SegmentEventArgs ended = null;
			ManualResetEvent done = new ManualResetEvent(false);
			tcp.EndSend += (sender, e) => { ended = e; done.Set(); };
			tcp.Connect("127.0.0.1", ((IPEndPoint)listener.LocalEndpoint).Port);
			Socket server = listener.AcceptSocket();
			server.LingerState = new LingerOption(true, 0);
			server.Close();
			listener.Stop();
			// The pause lets the reset reach the client before the send.
			Thread.Sleep(200);
			tcp.BeginSend(new byte[] { 1 });

			Assert.True(done.WaitOne(5000));
			// The send ends with an InvalidOperationException, not the SocketException the receive
			// test gets.
			Assert.IsType<InvalidOperationException>(ended.Exception);
		}
	}
}
