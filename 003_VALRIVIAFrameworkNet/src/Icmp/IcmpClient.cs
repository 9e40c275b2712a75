namespace VALRIVIA.Framework.Net.Icmp
{
	using System;
	using System.Net;
	using System.Net.Sockets;

	/// <summary>
	/// Sends and receives ICMP messages with timeout support and intuitive use.
	/// </summary>
	public class IcmpClient : IDisposable
	{
		/// <summary>
		/// Timeout in milliseconds applied to the socket when Send creates it.
		/// </summary>
		private int _receiveTimeout = 30000;
		private byte _timeToLive = 32;
		private System.ComponentModel.ISynchronizeInvoke _synchronizingObject;
		private System.Net.IPEndPoint _serverAddress;
		private SendCompletedEventHandler _sendCompleted;
		private ReceiveCompletedEventHandler _receiveCompleted;

		private Socket _socket;

		public int ReceiveTimeout
		{
			set { _receiveTimeout = value; }
			get { return _receiveTimeout; }
		}
		   
		public byte TimeToLive
		{
			set { _timeToLive = value; }
			get { return _timeToLive; }
		}

		public System.ComponentModel.ISynchronizeInvoke SynchronizingObject
		{
			get{ return _synchronizingObject; }
			set{ _synchronizingObject = value; }
		}

		public IcmpClient( System.Net.IPAddress serverAddress ) : this( new System.Net.IPEndPoint( serverAddress, 0 ) )
		{
		}

		public IcmpClient( System.Net.IPEndPoint serverAddress )
		{
			_serverAddress = serverAddress;
		}

		/// <summary>
		/// A string that is not an IP literal is resolved by DNS and the first returned IPv4 address
		/// is used, or the first address when there is none.
		/// </summary>
		public IcmpClient( string serverAddress )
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
		}
		
		/// <summary>Fires when the Send operation has completed.</summary>
		public event SendCompletedEventHandler SendCompleted
		{
			add { _sendCompleted += value; }
			remove { _sendCompleted -= value; }
		}

		/// <summary>Fires when the Receive operation has completed.</summary>
		public event ReceiveCompletedEventHandler ReceiveCompleted
		{
			add { _receiveCompleted += value; }
			remove { _receiveCompleted -= value; }
		}

		/// <summary>
		/// Begins an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the IcmpClient constructor.
		/// </summary>
		public IAsyncResult BeginSend( IcmpMessage icmpMessage )
		{
			return BeginSend( icmpMessage, null );
		}

		/// <summary>
		/// Begins an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the IcmpClient constructor.
		/// </summary>
		public IAsyncResult BeginSend( IcmpMessage icmpMessage, object stateObject )
		{
			// Uses OnSendCompleted as the callback so SendCompleted is raised when the send
			// finishes.
			return BeginSend( icmpMessage, stateObject, new AsyncCallback( OnSendCompleted ) );
		}

		/// <summary>
		/// Begins an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the IcmpClient constructor.
		/// </summary>
		public IAsyncResult BeginSend( IcmpMessage icmpMessage, object stateObject, AsyncCallback asyncCallback )
		{
			SendCallback sendCallback = new SendCallback( Send );
			// Runs Send on a thread-pool thread through the delegate's asynchronous invocation.
			return sendCallback.BeginInvoke( icmpMessage, asyncCallback, stateObject );
		}

		/// <summary>
		/// Completes an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the IcmpClient constructor.
		/// </summary>
		private void OnSendCompleted( IAsyncResult asyncResult )
		{
			if( _sendCompleted != null )
			{
				if( _synchronizingObject != null )
				{
					// Marshals the event onto the synchronizing object's thread, for example a UI
					// control.
					_synchronizingObject.BeginInvoke( _sendCompleted, new object[]{ this, new SendCompletedEventArgs( asyncResult ) } );
				}
				else
				{
					_sendCompleted( this, new SendCompletedEventArgs( asyncResult ) );	
				}
			}
		}

		/// <summary>
		/// Completes an asynchronous operation to send an ICMP echo request message to the 
		/// host specified in the call to the IcmpClient constructor.
		/// </summary>
		public void EndSend( IAsyncResult asyncResult )
		{
			// The IAsyncResult must come from BeginSend; any other result fails the cast.
			SendCallback sendCallback = (SendCallback)( (System.Runtime.Remoting.Messaging.AsyncResult)asyncResult ).AsyncDelegate;
			sendCallback.EndInvoke( asyncResult );
		}

		private delegate void SendCallback( IcmpMessage icmpMessage );

		/// <summary>
		/// Sends an ICMP echo request message to the host specified in the call to the IcmpClient constructor.
		/// If no exceptions are thrown, send operation has completed successfully and the host sent an
		/// ICMP echo reply message.
		/// </summary>
		public void Send( IcmpMessage icmpMessage )
		{
			try
			{
				// send data
				_socket = new System.Net.Sockets.Socket( AddressFamily.InterNetwork, SocketType.Raw, ProtocolType.Icmp );
				// ReceiveFrom in Receive blocks at most this many milliseconds.
				_socket.SetSocketOption( SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, _receiveTimeout );
				_socket.SetSocketOption( SocketOptionLevel.IP, SocketOptionName.ReuseAddress, Convert.ToInt32( _timeToLive ) );
				byte[] requestBytes = icmpMessage.ToByteArray();
				_socket.SendTo( requestBytes, _serverAddress );
			}
			catch( IcmpException )
			{
				throw;
			}
			catch( Exception err )
			{
				throw new IcmpException( err.Message, err );
			}
		}

		/// <summary>
		/// Begins an asynchronous operation to receive an ICMP message from the host specified in the call to the IcmpClient constructor.
		/// </summary>
		public IAsyncResult BeginReceive()
		{
			return BeginReceive( null );
		}
		
		public IAsyncResult BeginReceive( object stateObject )
		{
			return BeginReceive( stateObject, new AsyncCallback( OnReceiveCompleted ) );
		}

		public IAsyncResult BeginReceive( object stateObject, AsyncCallback asyncCallback )
		{
			ReceiveCallback receiveCallback = new ReceiveCallback( Receive );
			return receiveCallback.BeginInvoke( asyncCallback, stateObject );
		}

		private void OnReceiveCompleted( IAsyncResult asyncResult )
		{
			if( _receiveCompleted != null )
			{
				if( _synchronizingObject != null )
				{
					_synchronizingObject.BeginInvoke( _receiveCompleted, new object[]{ this, new ReceiveCompletedEventArgs( asyncResult ) } );
				}
				else
				{
					_receiveCompleted( this, new ReceiveCompletedEventArgs( asyncResult ) );
				}
			}
		}

		public IcmpMessage EndReceive( IAsyncResult asyncResult )
		{
			ReceiveCallback receiveCallback = (ReceiveCallback)((System.Runtime.Remoting.Messaging.AsyncResult)asyncResult).AsyncDelegate;
			return receiveCallback.EndInvoke( asyncResult );
		}

		private delegate IcmpMessage ReceiveCallback();

		/// <summary>
		/// Receive an ICMP message from the host specified in the call to the IcmpClient constructor.
		/// </summary>
		public IcmpMessage Receive()
		{
			try
			{
				// receive response
				byte[] responseBuffer = new byte[ 0x8000 ];

				// Required by ReceiveFrom; the sender address is not examined.
				EndPoint dummyEndPoint = new IPEndPoint( IPAddress.Any, 0 );
				int bytesReceived = _socket.ReceiveFrom( responseBuffer, ref dummyEndPoint );

				int responseIndex = 0;
				return Icmp.IcmpMessage.Create( responseBuffer, ref responseIndex, ref bytesReceived );
			}
			catch( IcmpException )
			{
				throw;
			}
			catch( Exception err )
			{
				throw new IcmpException( err.Message, err );
			}
		}

		/// <summary>
		/// Check to see if a request ICMP message matches the response message.
		/// </summary>
		public bool IsReply( IcmpMessage request, IcmpMessage response )
		{
			return request.IsReply( response );
		}

		/// <summary>
		/// Closes the socket created by the last Send; a second call does nothing.
		/// </summary>
		public void Dispose()
		{
			if( _socket != null )
			{
				_socket.Close();
				_socket = null;
			}
		}
	}
}
