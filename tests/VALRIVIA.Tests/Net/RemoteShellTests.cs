/*
 * Runs commands on the fixture's rsh, rexec and rlogin services as its local user, checking output
 * and how failures surface: a thrown ProtocolException for synchronous calls and the event's
 * Exception for BeginExecute.
 */
using System;
using System.Threading;
using VALRIVIA.Framework.Net;
using VALRIVIA.Framework.Net.Telnet;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	[Collection(InetdCollection.Name)]
	public class RemoteShellTests
	{
		[Fact]
		public void RshRunsACommandForATrustedUser()
		{
			// The shell expands $((6*7)) to 42, so the output shows the command really ran on the
			// server.
			Segment output = new Rsh().Execute(InetdFixture.Server, InetdFixture.User, "echo $((6*7))", InetdFixture.User);
			Assert.Equal("42\n", output.ToString());
			// Changing the last user name to one the .rhosts file does not list gets the call
			// refused.
			Assert.Throws<ProtocolException>(() => new Rsh().Execute(InetdFixture.Server, InetdFixture.User, "true", "stranger"));
		}

		[Fact]
		public void RexecRunsACommandAfterThePasswordAndEndsThroughItsEvent()
		{
			Assert.Throws<ProtocolException>(() => new Rexec().Execute(InetdFixture.Server, InetdFixture.User, "wrong", "true"));
			Rexec rexec = new Rexec();
			SegmentEventArgs ended = null;
			ManualResetEvent done = new ManualResetEvent(false);
			rexec.EndExecute += (sender, e) => { ended = e; done.Set(); };

			rexec.BeginExecute(InetdFixture.Server, InetdFixture.User, InetdFixture.Password, "echo $((6*7))", "state");

			Assert.True(done.WaitOne(20000));
			Assert.Equal("42\n", ended.Segment.ToString());
			// The state object passed to BeginExecute comes back in the event arguments.
			Assert.Equal("state", ended.State);
		}

		[Fact]
		public void RexecPassesAFailedExecuteToItsEvent()
		{
			Rexec rexec = new Rexec();
			SegmentEventArgs ended = null;
			ManualResetEvent done = new ManualResetEvent(false);
			rexec.EndExecute += (sender, e) => { ended = e; done.Set(); };

			rexec.BeginExecute(InetdFixture.Server, InetdFixture.User, "wrong", "true", "state");

			Assert.True(done.WaitOne(20000));
			Assert.IsType<ProtocolException>(ended.Exception);
			Assert.Equal("state", ended.State);
		}

		[Fact]
		public void RloginLogsATrustedUserInAndSendsTheWindowSize()
		{
			Rlogin rlogin = new Rlogin { ReceiveTimeout = 10000 };
			try
			{
				rlogin.Login(InetdFixture.Server, InetdFixture.User, InetdFixture.User);
				rlogin.WaitFor("$ ");
				rlogin.Send("stty size\n");
				// Rlogin announced a window size, which stty reports as 24 rows and 72 columns.
				Assert.Contains("24 72", rlogin.WaitFor("$ "));
			}
			finally
			{
				rlogin.Close();
			}
		}
	}
}
