namespace VALRIVIA.Framework.Net.Icmp
{
	using System;

	/// <summary>
	/// Represents the method that handles the end of an asynchronous send of an <see cref="IcmpClient"/>.
	/// </summary>
	public delegate void SendCompletedEventHandler( object sender, SendCompletedEventArgs e );

	/// <summary>
	/// Represents the method that handles the end of an asynchronous receive of an <see cref="IcmpClient"/>.
	/// </summary>
	public delegate void ReceiveCompletedEventHandler( object sender, ReceiveCompletedEventArgs e );

	/// <summary>
	/// Represents the method that handles the end of an asynchronous echo of an <see cref="EchoClient"/>.
	/// </summary>
	public delegate void EchoCompletedEventHandler( object sender, EchoCompletedEventArgs e );

	/// <summary>
	/// Carries the IAsyncResult to pass to EndSend.
	/// </summary>
	public class SendCompletedEventArgs : EventArgs
	{
		private IAsyncResult _asyncResult;

		public IAsyncResult AsyncResult
		{
			get { return _asyncResult; }
		}

		internal SendCompletedEventArgs( IAsyncResult asyncResult )
		{
			_asyncResult = asyncResult;
		}
	}

	/// <summary>
	/// Carries the IAsyncResult to pass to EndReceive.
	/// </summary>
	public class ReceiveCompletedEventArgs : EventArgs
	{
		private IAsyncResult _asyncResult;

		public IAsyncResult AsyncResult
		{
			get { return _asyncResult; }
		}

		internal ReceiveCompletedEventArgs( IAsyncResult asyncResult )
		{
			_asyncResult = asyncResult;
		}
	}
}
