/*
 * Sends ICMP echoes to the loopback through Ping, EchoClient, IcmpClient and TraceRouteClient, the
 * last three completing through events that a wait handle turns back into a synchronous test.
 * Where a reply is read, the tests check that it answers their own request, by payload, identifier
 * and sequence number, or by the client's IsReply.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using IPStatus = System.Net.NetworkInformation.IPStatus;
using System.Threading;
using VALRIVIA.Framework.Net.Icmp;
using VALRIVIA.Framework.Net.Sockets;
using VALRIVIA.Framework.Net.TraceRoute;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// ICMP echo to 127.0.0.1 over raw sockets, which need root.
	/// </summary>
	public class IcmpTests
	{
		/// <summary>
		/// A fixed payload that the echo replies must carry back unchanged.
		/// </summary>
		private static readonly byte[] Data = { 1, 2, 3, 4, 5 };

		[Fact]
		public void PingGetsAnEchoReplyFromTheLoopback()
		{
			EchoResult result = new Ping().Send("127.0.0.1");

			Assert.Equal(IPStatus.Success, result.Status);
			Assert.Equal("127.0.0.1", result.RemoteAddress);
			Assert.InRange(result.TTL, 1, 255);
		}

		[Fact]
		public void PingOfAnAddressThatDoesNotAnswerIsNoSuccessThoughOtherEchoesArrive()
		{
			// 198.51.100.7 (TEST-NET-2) does not answer; echo requests of another program to the
			// loopback, and their replies, reach the raw socket meanwhile
			using (Socket other = new Socket(AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.Icmp))
			{
				Thread sender = new Thread(() =>
				{
					// Ten requests, 100 ms apart, span about one second of the 1500 ms timeout.
					for (int i = 0; i < 10; i++, Thread.Sleep(100))
						other.SendTo(new byte[] { 8, 0, 0xF7, 0xFF, 0, 0, 0, 0 }, new IPEndPoint(IPAddress.Loopback, 0));
				});
				sender.Start();
				EchoResult result = new Ping { Timeout = 1500 }.Send("198.51.100.7");
				sender.Join();
				// The foreign echoes and replies must not be taken for an answer from the silent
				// address.
				Assert.NotEqual(IPStatus.Success, result.Status);
			}
		}

		[Fact]
		public void EchoClientGetsTheCorrelatedReplyThroughItsCompletedEvent()
		{
			EchoClient client = new EchoClient("127.0.0.1");
			EchoMessage request = new EchoMessage(Data);
			IAsyncResult completed = null;
			ManualResetEvent done = new ManualResetEvent(false);
			client.EchoCompleted += (sender, e) => { completed = e.AsyncResult; done.Set(); };

			client.BeginEcho(request);

			// The handler stores the async result that EndEcho needs; waiting on done keeps
			// EndEcho from running before the event.
			Assert.True(done.WaitOne(10000));
			EchoReplyMessage reply = client.EndEcho(completed);
			Assert.Equal(Data, reply.Data);
			Assert.Equal(request.Identifier, reply.Identifier);
			Assert.Equal(request.SequenceNumber, reply.SequenceNumber);
			Assert.InRange(client.ResponseTimeToLive, 1, 255);
		}

		[Fact]
		public void IcmpClientSendsAndReceivesThroughItsCompletedEvents()
		{
			using (IcmpClient client = new IcmpClient("127.0.0.1") { ReceiveTimeout = 5000 })
			{
				EchoMessage request = new EchoMessage(Data);
				// An AutoResetEvent lets one handle serve the send and every receive in turn, each
				// wait consuming one signal.
				AutoResetEvent done = new AutoResetEvent(false);
				IAsyncResult completed = null;
				client.SendCompleted += (sender, e) => { completed = e.AsyncResult; done.Set(); };
				client.ReceiveCompleted += (sender, e) => { completed = e.AsyncResult; done.Set(); };

				client.BeginSend(request);
				Assert.True(done.WaitOne(5000));
				client.EndSend(completed);
				// the raw socket sees the request itself on the loopback as well as the reply
				IcmpMessage response;
				do
				{
					client.BeginReceive();
					Assert.True(done.WaitOne(5000));
					response = client.EndReceive(completed);
				}
				while (!client.IsReply(request, response));

				Assert.Equal(Data, ((EchoReplyMessage)response).Data);
			}
		}

		[Fact]
		public void TraceRouteReachesTheLoopbackInOneHop()
		{
			TraceRouteClient client = new TraceRouteClient();
			List<TraceRouteTiming> timings = new List<TraceRouteTiming>();
			List<TraceRouteHop> hops = new List<TraceRouteHop>();
			IAsyncResult completed = null;
			ManualResetEvent done = new ManualResetEvent(false);
			client.TraceRouteTimingCompleted += (sender, e) => timings.Add(e.TraceRouteTiming);
			client.TraceRouteHopCompleted += (sender, e) => hops.Add(e.TraceRouteHop);
			client.TraceRouteCompleted += (sender, e) => { completed = e.AsyncResult; done.Set(); };

			client.BeginTraceRoute("127.0.0.1");

			Assert.True(done.WaitOne(30000));
			IList route = client.EndTraceRoute(completed);
			// The route holds exactly one hop, the same object the hop event delivered.
			TraceRouteHop hop = Assert.IsType<TraceRouteHop>(Assert.Single(route));
			Assert.Same(hop, Assert.Single(hops));
			Assert.True(hop.DestinationReached);
			Assert.Equal(1, hop.HopNumber);
			Assert.Equal("127.0.0.1", hop.ServerAddress);
			// The single hop produced three timing events, all of them answered.
			Assert.Equal(3, timings.Count);
			Assert.All(timings, timing => Assert.True(timing.ResponseReceived));
		}
	}
}
