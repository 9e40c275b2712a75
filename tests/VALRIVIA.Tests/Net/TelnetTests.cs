/*
 * Logs in to the shared inetd fixture's server with its user and password, waits for the "$ "
 * prompt and runs a shell command. The tests check the negotiated options and events, and that a
 * timed-out WaitFor leaves the session usable.
 */
using System.Collections.Generic;
using System.Net.Sockets;
using VALRIVIA.Framework.Net.Telnet;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// xUnit runs the tests of one collection one after another and gives them the collection's
	/// fixture.
	/// </summary>
	[Collection(InetdCollection.Name)]
	public class TelnetTests
	{
		[Fact]
		public void LoginNegotiatesTheOptionsAndRunsACommand()
		{
			Telnet telnet = new Telnet { ReceiveTimeout = 10000 };
			List<string> events = new List<string>();
			telnet.ServerOptionChanged += (sender, e) => events.Add("server " + e.Option.Code);
			telnet.ClientOptionChanged += (sender, e) => events.Add("client " + e.Option.Code);
			// CommandReceived names the verb and option code, such as "Do TerminalType" when the
			// server asks for the terminal type.
			telnet.CommandReceived += (sender, e) => events.Add(e.Command + " " + e.OptionCode);
			try
			{
				telnet.Login(InetdFixture.Server, InetdFixture.User, InetdFixture.Password, "$ ");
				telnet.Send("echo $((6*7))\r\n");
				// The shell's arithmetic expansion prints 42 only if the command really ran.
				Assert.Contains("42", telnet.WaitFor("$ "));
				Assert.Equal(OptionState.On, telnet.Echo);
				Assert.Contains("Do TerminalType", events);
				Assert.Contains("server Echo", events);
			}
			finally
			{
				telnet.Close();
			}
		}

		[Fact]
		public void AfterAWaitForThatTimesOutTheSessionStillSends()
		{
			Telnet telnet = new Telnet { ReceiveTimeout = 10000 };
			try
			{
				telnet.Login(InetdFixture.Server, InetdFixture.User, InetdFixture.Password, "$ ");
				// Lowered after Login, so that only the WaitFor below times out, after about a
				// second, with a SocketException.
				telnet.ReceiveTimeout = 1000;
				Assert.Throws<SocketException>(() => telnet.WaitFor("never shown"));
				telnet.Send("echo $((6*7))\r\n");
				Assert.Contains("42", telnet.WaitFor("$ "));
			}
			finally
			{
				telnet.Close();
			}
		}
	}
}
