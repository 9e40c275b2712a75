namespace VALRIVIA.Framework.Net
{
	using System;
	using System.Runtime.Serialization;

	/// <summary>
	/// Represents the exception class that is thrown when a protocol error occurred.
	/// </summary>
	[Serializable()]
	public class ProtocolException : ApplicationException
	{
		/// <summary>
		/// Constructs a new instance of this class.
		/// </summary>
		public ProtocolException() : base() {}

		/// <summary>
		/// Constructs a new instance of this class with a specified error message.
		/// </summary>
		/// <param name="message">Error message to be thrown.</param>
		public ProtocolException(string message) : base(message) { }

		/// <summary>
		/// Constructs a new instance of this class with a specified error message 
		/// and a reference to the inner exception that is the cause of this exception.
		/// </summary>
		/// <param name="message">Error message to be thrown.</param>
		/// <param name="innerException">Inner exception.</param>
		public ProtocolException(string message, Exception innerException) : base(message, innerException) { }

		/// <summary>
		/// Constructs a new instance of this class with serialized data.
		/// </summary>
		/// <param name="info"></param>
		/// <param name="context"></param>
		protected ProtocolException(SerializationInfo info, StreamingContext context) : base(info, context) { }
	}
}
