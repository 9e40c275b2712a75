using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Net;

namespace VALRIVIA.Framework.Net.TraceRoute
{
    /// <summary>
    /// Provides client services for the TraceRoute protocol; that is, the TraceRoute
    /// method for which sends an Internet network packet to a host to determine the routers
    /// through which the packet travels along the way.
    /// </summary>
    public class TraceRouteClient
    {
        // Declarations
        private delegate IList TraceRouteDelegate(string serverAddress);
        /// <summary>
        /// The time-to-live is set with Convert.ToByte(hop), so a MaximumHops value above 255 makes
        /// the trace fail with an OverflowException at hop 256.
        /// </summary>
        private int _maximumHops = 100;
        private int _receiveTimeout = 5000;
        private bool _resolveAddresses = true;
        private ISynchronizeInvoke _synchronizingObject;
        private TraceRouteCompletedEventHandler _traceRouteCompleted;
        private TraceRouteHopCompletedEventHandler _traceRouteHopCompleted;
        private TraceRouteTimingCompletedEventHandler _traceRouteTimingCompleted;
        /// <summary>
        /// This field has no initializer, and no static constructor is shown, so the echo data
        /// stays null.
        /// </summary>
        private static readonly byte[] _echoData;

        /// <summary>
        /// Get or set the maximum allowable number of hops. The default is 100.
        /// </summary>
        public int MaximumHops
        {
            get
            {
                return this._maximumHops;
            }
            set
            {
                this._maximumHops = value;
            }
        }

        /// <summary>
        /// Gets or sets the amount of time, in milliseconds, to wait for response messages.
        /// Default is 5 seconds.
        /// </summary>
        public int ReceiveTimeout
        {
            get
            {
                return this._receiveTimeout;
            }
            set
            {
                this._receiveTimeout = value;
            }
        }

        /// <summary>
        /// Get or set a Boolean whether resolve the server names and addresses by DNS.
        /// </summary>
        public bool ResolveAddresses
        {
            get
            {
                return this._resolveAddresses;
            }
            set
            {
                this._resolveAddresses = value;
            }
        }

        /// <summary>
        /// Gets or sets the object used to marshal the event handler calls issued as a
        /// result of a TraceRoute request.
        /// </summary>
        public ISynchronizeInvoke SynchronizingObject
        {
            get
            {
                return this._synchronizingObject;
            }
            set
            {
                this._synchronizingObject = value;
            }
        }

        /// <summary>
        /// Occurs when all TraceRoute traces are completed.
        /// </summary>
        public event TraceRouteCompletedEventHandler TraceRouteCompleted
        {
            add
            {
                this._traceRouteCompleted += value;
            }
            remove
            {
                this._traceRouteCompleted -= value;
            }
        }

        /// <summary>
        /// Occurs when the TraceRoute traces are completed for a particular hop.
        /// </summary>
        public event TraceRouteHopCompletedEventHandler TraceRouteHopCompleted
        {
            add
            {
                this._traceRouteHopCompleted += value;
            }
            remove
            {
                this._traceRouteHopCompleted -= value;
            }
        }

        /// <summary>
        /// Occurs when a TraceRoute trace has completed for a particular hop.
        /// </summary>
        public event TraceRouteTimingCompletedEventHandler TraceRouteTimingCompleted
        {
            add
            {
                this._traceRouteTimingCompleted += value;
            }
            remove
            {
                this._traceRouteTimingCompleted -= value;
            }
        }


        /// <summary>
        /// Initializes a new instance of the TraceRouteClient class.
        /// </summary>
        public TraceRouteClient()
        {
        }


        /// <summary>
        /// Starts an asynchronous TraceRoute.
        /// </summary>
        /// <param name="serverAddress">Name or IP address of the server to trace.</param>
        /// <returns>An IAsynchReult result.</returns>
        public IAsyncResult BeginTraceRoute(string serverAddress)
        {
            return this.BeginTraceRoute(serverAddress, null);
        }

        /// <summary>
        /// Starts an asynchronous TraceRoute.
        /// </summary>
        /// <param name="serverAddress">Name or IP address of the server to trace.</param>
        /// <param name="state">An object containing state information for this asynchronous request.</param>
        /// <returns>An IAsyncResult object reference that links the asynchronous Begin and End methods.</returns>
        public IAsyncResult BeginTraceRoute(string serverAddress, object state)
        {
            return this.BeginTraceRoute(serverAddress, state, new AsyncCallback(this.OnTraceRouteCompleted));
        }

        /// <summary>
        /// Starts an asynchronous TraceRoute.
        /// </summary>
        /// <param name="serverAddress">Name or IP address of the server to trace.</param>
        /// <param name="state">An object containing state information for this asynchronous request.</param>
        /// <param name="callback">AsyncCallback is a delegate that references a callback method to be executed when the TraceRoute method completes.</param>
        /// <returns>An IAsyncResult object reference that links the asynchronous Begin and End methods.</returns>
        public IAsyncResult BeginTraceRoute(string serverAddress, object state, AsyncCallback callback)
        {
            TraceRouteDelegate traceRouteDelegate = new TraceRouteDelegate(this.TraceRoute);
            return traceRouteDelegate.BeginInvoke(serverAddress, callback, state);
        }

        /// <summary>
        /// Called when a TraceRoute operation has completed.
        /// </summary>
        /// <param name="ar">The result of the asynchronous operation.</param>
        private void OnTraceRouteCompleted(IAsyncResult ar)
        {
            if (this._traceRouteCompleted != null)
            {
                if (this._synchronizingObject != null)
                {
                    this._synchronizingObject.BeginInvoke(this._traceRouteCompleted, new object[] { this, new TraceRouteCompletedEventArgs(ar) });
                }
                else
                {
                    this._traceRouteCompleted(this, new TraceRouteCompletedEventArgs(ar));
                }
            }
        }

        /// <summary>
        /// Raises the TraceRouteHopCompleted event.
        /// </summary>
        /// <param name="traceRouteHop">The result of the hop operation.</param>
        private void OnTraceRouteHopCompleted(TraceRouteHop traceRouteHop)
        {
            if (this._traceRouteHopCompleted != null)
            {
                if (this._synchronizingObject != null)
                {
                    this._synchronizingObject.BeginInvoke(this._traceRouteHopCompleted, new object[] { this, new TraceRouteHopCompletedEventArgs(traceRouteHop) });
                }
                else
                {
                    this._traceRouteHopCompleted(this, new TraceRouteHopCompletedEventArgs(traceRouteHop));
                }
            }
        }

        /// <summary>
        /// Raises the TraceRouteTimingCompleted event.
        /// </summary>
        /// <param name="traceRouteHop">The hop that the timing is associated with.</param>
        /// <param name="traceRouteTiming">The result of the timing operation.</param>
        private void OnTraceRouteTimingCompleted(TraceRouteHop traceRouteHop, TraceRouteTiming traceRouteTiming)
        {
            if (this._traceRouteTimingCompleted != null)
            {
                if (this._synchronizingObject != null)
                {
                    this._synchronizingObject.BeginInvoke(this._traceRouteTimingCompleted, new object[] { this, new TraceRouteTimingCompletedEventArgs(traceRouteHop, traceRouteTiming) });
                }
                else
                {
                    this._traceRouteTimingCompleted(this, new TraceRouteTimingCompletedEventArgs(traceRouteHop, traceRouteTiming));
                }
            }
        }

        /// <summary>
        /// Allows you to retrieve the results of a TraceRoute operation.
        /// </summary>
        /// <param name="ar">The result of the asychronous TraceRoute operation.</param>
        /// <returns>A IList with a TraceRouteHop object for each hop.</returns>
        public IList EndTraceRoute(IAsyncResult ar)
        {
            System.Runtime.Remoting.Messaging.AsyncResult result = (System.Runtime.Remoting.Messaging.AsyncResult)ar;
            TraceRouteDelegate traceRouteDelegate = (TraceRouteDelegate)result.AsyncDelegate;
            return traceRouteDelegate.EndInvoke(ar);
        }

        /// <summary>
        /// Performs a Trace Route operation, causing events to occur during the process.
        /// </summary>
        /// <param name="serverAddress">The server address to perform the TraceRoute to.</param>
        /// <returns>An IList of TraceRouteHop objects, one for each hop.</returns>
        public IList TraceRoute(string serverAddress)
        {
            // Create the result array
            IList traceRouteHops = new ArrayList();

            // Create an IcmpClient to use
            using (VALRIVIA.Framework.Net.Icmp.IcmpClient icmpClient = new VALRIVIA.Framework.Net.Icmp.IcmpClient(serverAddress))
            {
                // Set the timeout
                icmpClient.ReceiveTimeout = this.ReceiveTimeout;
                // Create an initial echo message
                VALRIVIA.Framework.Net.Icmp.EchoMessage icmpEchoMessage = new VALRIVIA.Framework.Net.Icmp.EchoMessage();
                // Each send increments the number first, so the first echo goes out with sequence
                // number 1, and the three probes per hop keep counting across hops.
                icmpEchoMessage.SequenceNumber = (ushort)0;
                icmpEchoMessage.Data = _echoData;

                // Keep track of whether the destination is reached
                bool destinationReached = false;

                // Loop through and send messages
                for (int hop = 1; (hop <= this.MaximumHops) && (!destinationReached); hop++)
                {
                    // Set the time to live
                    icmpClient.TimeToLive = Convert.ToByte(hop);

                    // Create the TraceRouteHop object
                    TraceRouteHop traceRouteHop = new TraceRouteHop();
                    // Hops are numbered from 1, and each hop's number equals the time-to-live used
                    // for that hop.
                    traceRouteHop.HopNumber = hop;

                    // Handle the timings
                    this.MeasureRouteTimings(icmpClient, icmpEchoMessage, traceRouteHop, ref destinationReached);

                    // Set other values
                    traceRouteHops.Add(traceRouteHop);

                    // Raise an event to indicate that a hop has occurred
                    this.OnTraceRouteHopCompleted(traceRouteHop);
                }
            }

            // Return the results
            return traceRouteHops;
        }

        /// <summary>
        /// Creates a TraceRouteTiming object based on an IcmpMessage response and a TimeSpan.
        /// </summary>
        /// <param name="responseMessage">IcmpMessage received, or null if no response was received.</param>
        /// <param name="elapsedTime">TimeSpan that elapsed either before the response was received or before the timeout occurred.</param>
        /// <returns>A TraceRouteTiming value.</returns>
        private TraceRouteTiming CreateTraceRouteTiming(VALRIVIA.Framework.Net.Icmp.IcmpMessage responseMessage, TimeSpan elapsedTime)
        {
            TraceRouteTiming timing = new TraceRouteTiming();
            timing.ResponseReceived = (responseMessage != null);
            if (responseMessage != null)
            {
                // Elapsed time is recorded only when a reply arrived. It covers the send and the
                // wait, so 12.6 ms is stored as 13.
                timing.ResponseTime = Convert.ToInt32(elapsedTime.TotalMilliseconds);
                timing.ResponseTimeToLive = responseMessage.IpHeader.TimeToLive;
            }
            return timing;
        }

        /// <summary>
        /// Handles measurement of the route timings for a hop.
        /// </summary>
        /// <param name="icmpClient"></param>
        /// <param name="echoMessage"></param>
        /// <param name="traceRouteHop"></param>
        /// <param name="destinationReached"></param>
        private void MeasureRouteTimings(VALRIVIA.Framework.Net.Icmp.IcmpClient icmpClient, VALRIVIA.Framework.Net.Icmp.EchoMessage echoMessage, TraceRouteHop traceRouteHop, ref bool destinationReached)
        {
            // Reset this value, otherwise the ending of the call will be determined by the first test only
            destinationReached = false;
            // Create the stopwatch used to get timings
            Stopwatch stopWatch = new Stopwatch();

            // Get three timings, recording the results
            for (int i = 1; i <= 3; i++)
            {
                // Reset and start the stop watch
                stopWatch.Reset();
                stopWatch.Start();

                // Send an echo and wait for the response
                VALRIVIA.Framework.Net.Icmp.IcmpMessage responseMessage = null;
                bool sent = this.SendEchoMessage(icmpClient, echoMessage);
                if (sent)
                {
                    responseMessage = this.ReceiveCorrelatedResponse(icmpClient, echoMessage);
                }

                // Stop the stop watch, regardless of results, note time.
                stopWatch.Stop();
                TimeSpan endTime = stopWatch.Elapsed;
                // Stopwatch time should not go negative, but it is clamped to zero here so a
                // negative value can never be reported.
                if (endTime < TimeSpan.Zero)
                {
                    // Guard against negative elapsed times
                    endTime = TimeSpan.Zero;
                }

                // Create the traceRouteTiming object
                TraceRouteTiming traceRouteTiming = this.CreateTraceRouteTiming(responseMessage, endTime);

                // Set server values if there is a server value
                if (responseMessage != null)
                {
                    // Update the server address
                    this.UpdateServerAddress(traceRouteHop, responseMessage.IpHeader.SourceAddress);

                    // Handle the destination reached
                    if (responseMessage is VALRIVIA.Framework.Net.Icmp.EchoReplyMessage)
                    {
                        // An echo reply means the target itself answered. A later probe in the
                        // same hop that gets no reply sets the flag back to false, so the last
                        // probe decides whether the trace stops.
                        destinationReached = true;
                    }
                }

                // Set the destination reached
                traceRouteHop.DestinationReached = destinationReached;

                // Update the TraceRouteHop with timing
                traceRouteHop.TraceRouteTimings.Add(traceRouteTiming);

                // Raise an event
                this.OnTraceRouteTimingCompleted(traceRouteHop, traceRouteTiming);
            }
        }

        /// <summary>
        /// Receives ICMP responses from the network until hopefully it receives a
        /// response correlated to the specified icmpMessage; that is, the sequence
        /// number matches, or this time out occurs.
        /// </summary>
        /// <param name="icmpClient">The ICMP client to use to receive messages.</param>
        /// <param name="echoMessage">The echo message for which we're looking for a response.</param>
        /// <returns>IcmpMessage received; otherwise null if no values are returned.</returns>
        private VALRIVIA.Framework.Net.Icmp.IcmpMessage ReceiveCorrelatedResponse(VALRIVIA.Framework.Net.Icmp.IcmpClient icmpClient, VALRIVIA.Framework.Net.Icmp.IcmpMessage echoMessage)
        {
            // The timeout is counted only between Receive calls, so a single Receive that blocks
            // can run past it. Any IcmpException is treated as no response.
            try
            {
                TimeSpan timespan = new TimeSpan();
                DateTime startTime = DateTime.Now;
                do
                {
                    // Read a message
                    VALRIVIA.Framework.Net.Icmp.IcmpMessage responseMessage = icmpClient.Receive();

                    // Check the message
                    if (echoMessage.IsReply(responseMessage))
                    {
                        return responseMessage;
                    }

                    // Calculate the elapsed time
                    timespan = DateTime.Now - startTime;
                }
                while (timespan.TotalMilliseconds < this.ReceiveTimeout);

                // If we get out here where has been a timeout
                return null;
            }
            catch (VALRIVIA.Framework.Net.Icmp.IcmpException)
            {
                return null;
            }
        }

        /// <summary>
        /// Resolves the ServerName of a TraceRouteHop from the ServerAddress if required.
        /// </summary>
        /// <param name="traceRouteHop">The TraceRouteHop to update.</param>
        private void ResolveServerName(TraceRouteHop traceRouteHop)
        {
            // A name is resolved once per hop; if the reverse DNS lookup fails, the dotted address
            // is used as the name.
            if (traceRouteHop.ServerName == null)
            {
                if (traceRouteHop.ServerAddress != null)
                {
                    if (this.ResolveAddresses)
                    {
                        try
                        {
                            traceRouteHop.ServerName = Dns.GetHostEntry(traceRouteHop.ServerAddress).HostName;
                        }
                        catch (Exception)
                        {
                            traceRouteHop.ServerName = traceRouteHop.ServerAddress;
                        }
                    }
                    else
                    {
                        // Use the address as the name
                        traceRouteHop.ServerName = traceRouteHop.ServerAddress;
                    }
                }
            }
        }

        /// <summary>
        /// Sends an echo message using the specified client.
        /// </summary>
        /// <param name="icmpClient">The client to use to do sending.</param>
        /// <param name="echoMessage">The echo message to send.</param>
        /// <returns>True if the message was succesfully sent; otherwise false.</returns>
        private bool SendEchoMessage(VALRIVIA.Framework.Net.Icmp.IcmpClient icmpClient, VALRIVIA.Framework.Net.Icmp.EchoMessage echoMessage)
        {
            echoMessage.IncrementSequenceNumber();

            try
            {
                icmpClient.Send(echoMessage);
            }
            catch (VALRIVIA.Framework.Net.Icmp.IcmpException)
            {
                return false;
            }

            // Return that everything worked out right
            return true;
        }

        /// <summary>
        /// Updates the ServerAddress of a TraceRouteHop.
        /// </summary>
        /// <param name="traceRouteHop">The TraceRouteHop to update.</param>
        /// <param name="serverAddress">The server address to update with.</param>
        private void UpdateServerAddress(TraceRouteHop traceRouteHop, long serverAddress)
        {
            // The hop keeps the first responder's address, so if a later probe in the same hop is
            // answered by a different router, that address is not recorded.
            if (traceRouteHop.ServerAddress == null)
            {
                // The source address is passed straight to IPEndPoint(long), which reads the long
                // in network byte order.
                traceRouteHop.ServerAddress = (new IPEndPoint(serverAddress, 0)).Address.ToString();
                this.ResolveServerName(traceRouteHop);
            }
        }
    }
}
