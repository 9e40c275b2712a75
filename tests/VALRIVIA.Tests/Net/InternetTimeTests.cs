/*
 * Reads the time from the fixture's local services with the NTP, time and daytime clients and
 * accepts it within five seconds of the local clock.
 */
using System;
using System.Threading;
using VALRIVIA.Framework.Net.InternetTime;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	[Collection(InetdCollection.Name)]
	public class InternetTimeTests
	{
		[Fact]
		public void NetworkTimeClientReadsTheUtcTimeOfAnNtpServer()
		{
			DateTime time = new NetworkTimeClient(InetdFixture.Server).GetTime();
			Assert.InRange((time - DateTime.UtcNow).TotalSeconds, -5, 5);
		}

		[Fact]
		public void TimeClientReadsTheSecondsSince1900()
		{
			DateTime time = new TimeClient(InetdFixture.Server).GetTime();
			Assert.InRange((time - DateTime.UtcNow).TotalSeconds, -5, 5);
		}

		[Fact]
		public void DaytimeClientParsesTheDaytimeTextThroughItsCompletedEvent()
		{
			DaytimeClient client = new DaytimeClient(InetdFixture.Server);
			IAsyncResult completed = null;
			ManualResetEvent done = new ManualResetEvent(false);
			client.GetTimeCompleted += (sender, e) => { completed = e.AsyncResult; done.Set(); };

			client.BeginGetTime();

			Assert.True(done.WaitOne(10000));
			DateTime time = client.EndGetTime(completed);
			// Unlike the other two, the daytime result is compared with local time, not UTC.
			Assert.InRange((time - DateTime.Now).TotalSeconds, -5, 5);
		}

		[Fact]
		public void ATimeServerThatDoesNotAnswerGivesAnInternetTimeException()
		{
			Assert.Throws<InternetTimeException>(() => new TimeClient("127.0.0.2") { Timeout = 500 }.GetTime());
		}
	}
}
