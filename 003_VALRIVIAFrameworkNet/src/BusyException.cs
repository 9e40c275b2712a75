namespace VALRIVIA.Framework.Net
{
	using System;
	using System.Runtime.Serialization;

	/// <summary>
	/// Represents the exception which indicates that a socket is busy.
	/// </summary>
	public class BusyException : ApplicationException
	{
		/// <summary>
		/// Constructs a new instance of this class.
		/// </summary>
		public BusyException() : base() {}

		/// <summary>
		/// Constructs a new instance of this class with a specified error message.
		/// </summary>
		/// <param name="message"></param>
		public BusyException(string message) : base(message) { }

		/// <summary>
		/// Constructs a new instance of this class with a specified error message 
		/// and a reference to the inner exception that is the cause of this exception.
		/// </summary>
		/// <param name="message"></param>
		/// <param name="innerException"></param>
		public BusyException(string message, Exception innerException) : base(message, innerException) { }

		/// <summary>
		/// Constructs a new instance of this class with serialized data.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected BusyException(SerializationInfo info, StreamingContext context) : base(info, context) { }
	}
}
