namespace VALRIVIA.Framework.Net.Icmp
{
	using System;
	using System.Diagnostics;
	using System.Net;
	using System.Net.Sockets;

	/// <summary>
	/// Sends and receives echo messages with timeout support and intuitive use.
	/// </summary>
	public class EchoClient
	{
		private System.ComponentModel.ISynchronizeInvoke _synchronizingObject;
		private EchoCompletedEventHandler _echoCompleted;
		/// <summary>
		/// Starts at 1; the byte[] overload of Echo increments before use, so its first request
		/// carries 2.
		/// </summary>
		private int _sequenceNumber = 1;
		private int _identifier;
		/// <summary>
		/// Milliseconds; passed both as the socket timeout and as the overall loop limit in Echo.
		/// </summary>
		private int _receiveTimeout = 5000;
		private byte _timeToLive = 32;
		private TimeSpan _responseTime;
		private byte _responseTimeToLive;
		private IPEndPoint _serverAddress;

		public int Identifier
		{
			set { _identifier = value; }
			get { return _identifier; }
		}

		public int ReceiveTimeout
		{
			set { _receiveTimeout = value; }
			get { return _receiveTimeout; }
		}

		public TimeSpan ResponseTime
		{
			get { return _responseTime; }
		}

		public byte ResponseTimeToLive
		{
			get { return _responseTimeToLive; }
		}

		public int SequenceNumber
		{
			set { _sequenceNumber = value; }
			get { return _sequenceNumber; }
		}

		public System.ComponentModel.ISynchronizeInvoke SynchronizingObject
		{
			get{ return _synchronizingObject; }
			set{ _synchronizingObject = value; }
		}

		public byte TimeToLive
		{
			set { _timeToLive = value; }
			get { return _timeToLive; }
		}

		public EchoClient( IPAddress serverAddress ) : this( new IPEndPoint( serverAddress, 0 ) )
		{
		}

		public EchoClient( IPEndPoint serverAddress )
		{
			_serverAddress = serverAddress;
		}

		public EchoClient( string serverAddress )
		{
			// try to parse the string as an IP address first, then as a host address
			System.Net.IPAddress ipAddress = null;
			try
			{
				ipAddress = System.Net.IPAddress.Parse( serverAddress );
			}
			catch( FormatException )
			{
				ipAddress = VALRIVIA.Framework.Util.NetworkUtils.GetHostAddress( serverAddress );
			}
			_serverAddress = new System.Net.IPEndPoint( ipAddress, 0 );
			// Only the string constructor assigns a random identifier; the others leave it at 0.
			Identifier = EchoMessage.CreateRandomIdentifier();
		}

		/// <summary>Fires when the Echo operation has completed.</summary>
		public event EchoCompletedEventHandler EchoCompleted
		{
			add { _echoCompleted += value; }
			remove { _echoCompleted -= value; }
		}

		/// <summary>
		/// Begins an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the EchoClient constructor.
		/// </summary>
		public IAsyncResult BeginEcho(	EchoMessage echoMessage )
		{
			return BeginEcho( echoMessage, null );
		}

		/// <summary>
		/// Begins an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the EchoClient constructor.
		/// </summary>
		public IAsyncResult BeginEcho( EchoMessage echoMessage, object state )
		{
			return BeginEcho( echoMessage, state, new AsyncCallback( this.AsyncCallback ) );
		}		

		/// <summary>
		/// Begins an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the EchoClient constructor.
		/// </summary>
		public IAsyncResult BeginEcho( EchoMessage echoMessage, object state, AsyncCallback asyncCallback )
		{
			// Runs Echo on a thread-pool thread; EndEcho returns its reply or rethrows its
			// exception.
			return new EchoCallback( this.Echo ).BeginInvoke( echoMessage, asyncCallback, state );
		}

		/// <summary>
		/// Handles the completion of an asynchronous echo operation.
		/// </summary>
		private void AsyncCallback( IAsyncResult asyncResult )
		{
			OnEchoCompleted( asyncResult );
		}

		/// <summary>
		/// Completes an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the EchoClient constructor.
		/// </summary>
		private void OnEchoCompleted( IAsyncResult asyncResult )
		{
			if( _echoCompleted != null )
			{
				if( SynchronizingObject != null )
				{
					SynchronizingObject.BeginInvoke( _echoCompleted, new object[]{ this, new EchoCompletedEventArgs( asyncResult ) } );
				}
				else
				{
					_echoCompleted( this, new EchoCompletedEventArgs( asyncResult ) );	
				}
			}
		}

		/// <summary>
		/// Completes an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the EchoClient constructor.
		/// </summary>
		public EchoReplyMessage EndEcho( IAsyncResult asyncResult )
		{
			// The IAsyncResult must come from BeginEcho; any other result fails the cast.
			EchoCallback echoCallback = (EchoCallback)((System.Runtime.Remoting.Messaging.AsyncResult)asyncResult).AsyncDelegate;
			return echoCallback.EndInvoke( asyncResult );
		}

		private delegate EchoReplyMessage EchoCallback( EchoMessage echoMessage );

		/// <summary>
		/// Sends an ICMP echo request message to the host specified in the call to the EchoClient constructor.
		/// If no exceptions are thrown, send operation has completed successfully and the host sent an
		/// ICMP echo reply message.
		/// </summary>
		public void Echo( byte[] echoData )
		{
			// Increments before building the message so each call uses a new sequence number.
			SequenceNumber++;

			EchoMessage echoMessage = new EchoMessage();
			echoMessage.Identifier = Identifier;
			echoMessage.SequenceNumber = SequenceNumber;
			echoMessage.Data = echoData;

			Echo( echoMessage );
		}

		/// <summary>
		/// Sends an ICMP echo request message to the host specified in the call to the EchoClient constructor.
		/// If no exceptions are thrown, send operation has completed successfully and the host sent an
		/// ICMP echo reply message.
		/// </summary>
		public EchoReplyMessage Echo( EchoMessage echoMessage )
		{
			EchoReplyMessage echoReplyMessage = null;

			try
			{
				// create client to send request message and receive response message
				using( IcmpClient client = new IcmpClient( _serverAddress ) )
				{
					// prepare
					IcmpMessage responseMessage = null;
					client.ReceiveTimeout = ReceiveTimeout;
					client.TimeToLive = TimeToLive;

					// send request
					client.Send( echoMessage );

					// setup watch to determine how long the round-trip took
					Stopwatch watch = new Stopwatch();
					watch.Start();

					// receive, continue receiving until we get a response we expect, or until we time out
					bool replyReceived = false;
					// Other ICMP traffic arrives on the same raw socket, so messages are read
					// until one matches this request.
					do
					{
						// receive next response
						responseMessage = client.Receive();

						// continue receiving if not what we expect
						if( echoMessage.IsReply( responseMessage ) )
						{
							replyReceived = true;
							break;
						}
					}
					while( watch.Elapsed.TotalMilliseconds < ReceiveTimeout );

					// check for timeout
					if( !replyReceived )
						throw new IcmpException( "No correlated echo reply was received within the timeout period" );

					// get received echo reply message
					if( !( responseMessage is EchoReplyMessage ) )
						throw new IcmpException( "Expected echo reply message but received " + responseMessage.GetType().ToString() );

					// stop round-trip timer
					watch.Stop();
					// The time is measured from after the send until a matching reply is parsed,
					// and includes time spent on unrelated messages.
					_responseTime = watch.Elapsed;

					EchoReplyMessage received = (EchoReplyMessage)responseMessage;

					// save TTL
					_responseTimeToLive = received.IpHeader.TimeToLive;

					echoReplyMessage = received;
				}
			}
			catch( IcmpException )
			{
				throw;
			}
			catch( Exception err )
			{
				throw new IcmpException( err.Message, err );
			}

			return echoReplyMessage;
		}
	}

	#region Arguments

	public class EchoCompletedEventArgs : EventArgs
	{
		private IAsyncResult _asyncResult;

		public IAsyncResult AsyncResult
		{
			get { return _asyncResult; }
		}
		
		internal EchoCompletedEventArgs( IAsyncResult asyncResult )
		{
			_asyncResult = asyncResult;
		}
	}

	#endregion Arguments
}
