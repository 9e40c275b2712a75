using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using VALRIVIA.Framework.Net.WhoIs;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// WhoIs lookups against a plain TCP stand-in on 127.0.0.1 and the whois port 43, which the
	/// client fixes (binding it needs root): it reads the query line and answers with a record.
	/// </summary>
	public class WhoIsTests
	{
		[Fact]
		public void LookupSendsTheQueryAndReadsTheAnswerThroughItsCompletedEvent()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 43);
			listener.Start();
			string query = null;
			Thread server = new Thread(() =>
			{
				// The server reads one line, so the query must end with a line break. It puts the
				// query into the record and closes, which ends the client's read.
				using (TcpClient client = listener.AcceptTcpClient())
				using (StreamReader reader = new StreamReader(client.GetStream()))
				using (StreamWriter writer = new StreamWriter(client.GetStream()))
				{
					query = reader.ReadLine();
					writer.Write("domain: " + query + "\r\nstatus: active\r\n");
				}
			});
			server.Start();
			try
			{
				WhoIsClient client = new WhoIsClient("127.0.0.1");
				IAsyncResult completed = null;
				ManualResetEvent done = new ManualResetEvent(false);
				// The event hands over the IAsyncResult that EndLookup needs, and done lets the
				// test wait for it, since it is raised on another thread.
				client.LookupCompleted += (sender, e) => { completed = e.AsyncResult; done.Set(); };

				client.BeginLookup("example.test");

				Assert.True(done.WaitOne(10000));
				// The answer comes back whole, line breaks included.
				Assert.Equal("domain: example.test\r\nstatus: active\r\n", client.EndLookup(completed));
				Assert.Equal("example.test", query);
			}
			finally
			{
				server.Join(5000);
				listener.Stop();
			}
		}

		[Fact]
		public void AServerSlowerThanTheTimeoutGivesAWhoIsException()
		{
			TcpListener listener = new TcpListener(IPAddress.Loopback, 43);
			listener.Start();
			// The server holds the connection open without answering for up to 5 s, well past the
			// client's 500 ms timeout.
			ManualResetEvent answer = new ManualResetEvent(false);
			Thread server = new Thread(() =>
			{
				using (TcpClient client = listener.AcceptTcpClient())
					answer.WaitOne(5000);
			});
			server.Start();
			try
			{
				Assert.Throws<WhoIsException>(() => new WhoIsClient("127.0.0.1") { Timeout = 500 }.Lookup("example.test"));
			}
			finally
			{
				// Releases the server thread at once, so Join and Stop do not wait out the full
				// five seconds.
				answer.Set();
				server.Join(5000);
				listener.Stop();
			}
		}

		[Fact]
		public void AHostWithoutAWhoIsServerGivesAWhoIsException()
		{
			// Nothing listens on port 43 here, so the refused connection must also surface as
			// WhoIsException.
			Assert.Throws<WhoIsException>(() => new WhoIsClient("127.0.0.1").Lookup("example.test"));
		}
	}
}
