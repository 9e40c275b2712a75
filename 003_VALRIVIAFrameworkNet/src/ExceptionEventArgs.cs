namespace VALRIVIA.Framework.Net
{
	using System;

	/// <summary>
	/// Raised when unhandled exception occurred while processing the current TCP session.
	/// </summary>
	public class ExceptionEventArgs : EventArgs
	{
		/// <summary>
		/// State and exception are fixed at construction and have no setters; the parameterless
		/// constructor leaves both null, so handlers must check before use.
		/// </summary>
		private object _state;
		private Exception _exception;

		/// <summary>
		/// Get the state associated with the current message.
		/// </summary>
		public object State
		{
			get { return _state; }
		}

		/// <summary>
		/// Gets the caught <see cref="System.Exception">System.Exception</see> object.
		/// </summary>
		public Exception Exception
		{
			get { return _exception; }
		}

		/// <summary>
		/// Constructs a new instance of this class.
		/// </summary>
		public ExceptionEventArgs() : this(null, null) {}

		/// <summary>
		/// Constructs a new instance of this class with a specified message and state attached.
		/// </summary>
		/// <param name="state">State associated with the stream operation.</param>
		/// <param name="exception">Exception that occurred.</param>
		public ExceptionEventArgs(object state, Exception exception)
		{
			// Both values are stored as given, so either may be null.
			_state = state;
			_exception = exception;
		}
	}
}
