namespace VALRIVIA.Framework.Net.Icmp
{
	using System;
	using System.IO;

	#region Error Messages

	/// <summary>
	/// An ICMP error message (RFC 792): a 32-bit field after the checksum, then the IP header and
	/// the first bytes of the datagram that caused the error.
	/// </summary>
	public abstract class IcmpErrorMessage : IcmpMessage
	{
		private int _field;
		private byte[] _data;

		/// <summary>
		/// Gets or sets the IP header and leading bytes of the offending datagram.
		/// </summary>
		public byte[] Data
		{
			set { _data = value; }
			get { return _data; }
		}

		/// <summary>
		/// Gets or sets the 32-bit field after the checksum (unused, gateway address or pointer).
		/// </summary>
		protected int Field
		{
			set { _field = value; }
			get { return _field; }
		}

		protected IcmpErrorMessage( MessageTypes type )
		{
			MessageType = (byte)type;
		}

		protected IcmpErrorMessage( byte[] bytes, ref int index, ref int count, MessageTypes type, string name ) : base( bytes, ref index, ref count )
		{
			if( MessageType != (byte)type )
				throw new IcmpException( "The message is not a " + name + " message." );

			if( count < 4 )
				throw new IcmpException( "The " + name + " message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					_field = Bits.Read32( reader );
					if( count > 4 )
						_data = reader.ReadBytes( count - 4 );
				}
			}
			index += count;
			count = 0;

			// the sum over the whole message, received checksum included, folds to zero
			if( CalculateChecksum() != 0 )
				throw new IcmpException( "The " + name + " message checksum is invalid." );
		}

		private int CalculateChecksum()
		{
			int sum =
				( MessageType << 8 | Code ) +
				Checksum +
				Bits.To16( _field >> 16 ) + ( _field & 0xFFFF ) +
				AddBytes( _data );

			return IcmpMessage.CalculateChecksum( sum );
		}

		public override byte[] ToByteArray()
		{
			Checksum = 0;
			Checksum = CalculateChecksum();

			byte[] bytes = base.ToByteArray();
			byte[] buffer = new byte[ bytes.Length + 4 + ( _data != null ? _data.Length : 0 ) ];

			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( bytes );
					Bits.Write32( writer, _field );
					if( _data != null )
						writer.Write( _data );
				}
			}
			return buffer;
		}
	}

	/// <summary>
	/// Sent by a router that has no buffer space left for a datagram.
	/// </summary>
	public class SourceQuenchMessage : IcmpErrorMessage
	{
		public SourceQuenchMessage() : base( MessageTypes.SourceQuench )
		{
		}

		public SourceQuenchMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count, MessageTypes.SourceQuench, "source quench" )
		{
		}
	}

	/// <summary>
	/// Tells the host a better gateway for the destination.
	/// </summary>
	public class RedirectMessage : IcmpErrorMessage
	{
		public RedirectMessage() : base( MessageTypes.Redirect )
		{
		}

		public RedirectMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count, MessageTypes.Redirect, "redirect" )
		{
		}
	}

	/// <summary>
	/// Sent when the time to live of a datagram ran out on the way.
	/// </summary>
	public class TimeExceededMessage : IcmpErrorMessage
	{
		public TimeExceededMessage() : base( MessageTypes.TimeExceeded )
		{
		}

		public TimeExceededMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count, MessageTypes.TimeExceeded, "time exceeded" )
		{
		}
	}

	/// <summary>
	/// Sent for a bad value in the IP header of a datagram.
	/// </summary>
	public class ParameterProblemMessage : IcmpErrorMessage
	{
		public ParameterProblemMessage() : base( MessageTypes.ParameterProblem )
		{
		}

		public ParameterProblemMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count, MessageTypes.ParameterProblem, "parameter problem" )
		{
		}
	}

	#endregion Error Messages

	#region Timestamp Messages

	/// <summary>
	/// A timestamp request or reply (RFC 792): identifier, sequence number and the originate,
	/// receive and transmit times in milliseconds since midnight UT.
	/// </summary>
	public abstract class IcmpTimestampMessage : IcmpMessage
	{
		private int _identifier;
		private int _sequenceNumber;
		private int _originateTimestamp;
		private int _receiveTimestamp;
		private int _transmitTimestamp;

		public int Identifier
		{
			set { _identifier = value; }
			get { return _identifier; }
		}

		public int SequenceNumber
		{
			set { _sequenceNumber = value; }
			get { return _sequenceNumber; }
		}

		public int OriginateTimestamp
		{
			set { _originateTimestamp = value; }
			get { return _originateTimestamp; }
		}

		public int ReceiveTimestamp
		{
			set { _receiveTimestamp = value; }
			get { return _receiveTimestamp; }
		}

		public int TransmitTimestamp
		{
			set { _transmitTimestamp = value; }
			get { return _transmitTimestamp; }
		}

		protected IcmpTimestampMessage( MessageTypes type )
		{
			MessageType = (byte)type;
		}

		protected IcmpTimestampMessage( byte[] bytes, ref int index, ref int count, MessageTypes type, string name ) : base( bytes, ref index, ref count )
		{
			if( MessageType != (byte)type )
				throw new IcmpException( "The message is not a " + name + " message." );

			if( count < 16 )
				throw new IcmpException( "The " + name + " message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					_identifier = Bits.Read16( reader );
					_sequenceNumber = Bits.Read16( reader );
					_originateTimestamp = Bits.Read32( reader );
					_receiveTimestamp = Bits.Read32( reader );
					_transmitTimestamp = Bits.Read32( reader );
				}
			}
			index += count;
			count = 0;

			if( CalculateChecksum() != 0 )
				throw new IcmpException( "The " + name + " message checksum is invalid." );
		}

		private static int Split( int value )
		{
			return Bits.To16( value >> 16 ) + ( value & 0xFFFF );
		}

		private int CalculateChecksum()
		{
			int sum =
				( MessageType << 8 | Code ) +
				Checksum +
				_identifier +
				_sequenceNumber +
				Split( _originateTimestamp ) +
				Split( _receiveTimestamp ) +
				Split( _transmitTimestamp );

			return IcmpMessage.CalculateChecksum( sum );
		}

		public override byte[] ToByteArray()
		{
			Checksum = 0;
			Checksum = CalculateChecksum();

			byte[] bytes = base.ToByteArray();
			byte[] buffer = new byte[ bytes.Length + 16 ];

			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( bytes );
					Bits.Write16( writer, _identifier );
					Bits.Write16( writer, _sequenceNumber );
					Bits.Write32( writer, _originateTimestamp );
					Bits.Write32( writer, _receiveTimestamp );
					Bits.Write32( writer, _transmitTimestamp );
				}
			}
			return buffer;
		}
	}

	/// <summary>
	/// A timestamp request.
	/// </summary>
	public class TimestampMessage : IcmpTimestampMessage
	{
		public TimestampMessage() : base( MessageTypes.Timestamp )
		{
		}

		public TimestampMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count, MessageTypes.Timestamp, "timestamp" )
		{
		}

		/// <summary>
		/// A reply matches when identifier and sequence number equal those of this request.
		/// </summary>
		public override bool IsReply( TimestampReplyMessage response )
		{
			return Identifier == response.Identifier && SequenceNumber == response.SequenceNumber;
		}
	}

	/// <summary>
	/// A timestamp reply.
	/// </summary>
	public class TimestampReplyMessage : IcmpTimestampMessage
	{
		public TimestampReplyMessage() : base( MessageTypes.TimestampReply )
		{
		}

		public TimestampReplyMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count, MessageTypes.TimestampReply, "timestamp reply" )
		{
		}
	}

	#endregion Timestamp Messages
}
