namespace VALRIVIA.Framework.Net.Icmp
{
	using System;
	using System.IO;

	/* Exceptions */

	/// <summary>
	/// This exception is thrown to indicate an error in the use of the Icmp library.
	/// </summary>
	public class IcmpException : System.ApplicationException
	{
		internal IcmpException( string message ) : base( message ) { }
		internal IcmpException( string message, Exception innerException ) : base( message, innerException ) { }
	}

	/* Helpers */

	internal class Bits
	{
		/// <summary>
		/// Reads a big-endian 16-bit value; bytes 0x01 0x02 give 258.
		/// </summary>
		public static int Read16( BinaryReader reader )
		{
			return ( reader.ReadByte() << 8 ) + reader.ReadByte();
		}

		/// <summary>
		/// Reads a big-endian 32-bit value into a signed int, so a first byte of 0x80 or more gives
		/// a negative result.
		/// </summary>
		public static int Read32( BinaryReader reader )
		{
			return
				( reader.ReadByte() << 24 ) +
				( reader.ReadByte() << 16 ) +
				( reader.ReadByte() << 8 ) +
				( reader.ReadByte() );
		}			
		
		// treat the least significant 16 bits of value as unsigned.
		public static int To16( int value )
		{
			return value & 0xFFFF;
		}

		/// <summary>
		/// Writes only the low 16 bits, high byte first; 258 is written as 0x01 0x02.
		/// </summary>
		public static void Write16( BinaryWriter writer, int value )
		{
			writer.Write( Convert.ToByte((( value >> 8 ) & 0xFF ) ) );
			writer.Write( Convert.ToByte((( value >> 0 ) & 0xFF ) ) );
		}

		/// <summary>
		/// Writes all 32 bits high byte first, the inverse of Read32.
		/// </summary>
		public static void Write32( BinaryWriter writer, int value )
		{
			writer.Write( Convert.ToByte( (( value >> 24 ) & 0xFF ) ) );
			writer.Write( Convert.ToByte( (( value >> 16 ) & 0xFF ) ) );
			writer.Write( Convert.ToByte( (( value >> 8 ) & 0xFF ) ) );
			writer.Write( Convert.ToByte( (( value >> 0 ) & 0xFF ) ) );
		}
	}

	/* Messages */

	/// <summary>
	/// This class represents an ICMP message. For more information see RFC 792.
	/// </summary>
	public abstract class IcmpMessage
	{
		private IpHeader _ipHeader;
		private byte _messageType;
		private byte _code;
		private int _checksum;
		
		public IpHeader IpHeader
		{
			get { return _ipHeader; }
		}

		public byte MessageType
		{
			set { _messageType = value; }
			get { return _messageType; }
		}

		public byte Code
		{
			set { _code = value; } 
			get { return _code; }
		}

		public int Checksum
		{
			set { _checksum = value; }
			get { return _checksum; }
		}

		public IcmpMessage()
		{
		}

		/// <summary>
		/// Parses the IP header and the 4-byte ICMP header, then moves index past them and reduces
		/// count by the bytes consumed, so subclasses read from the body.
		/// </summary>
		public IcmpMessage( byte[] bytes, ref int index, ref int count )
		{
			// parse IP header
			_ipHeader = new IpHeader( bytes, ref index, ref count );

			// parse ICMP type, code and checksum
			if( count < 4 )
				throw new IcmpException( "The ICMP message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					_messageType = reader.ReadByte();
					_code = reader.ReadByte();
					_checksum = Bits.Read16( reader );
				}
			}

			// Advances past type, code and checksum so derived constructors start at the
			// type-specific fields.
			index += 4;
			count -= 4;
		}

		/// <summary>
		/// Sums the array as big-endian 16-bit words; an odd last byte counts as a high byte padded
		/// with zero, so { 0x01, 0x02, 0x03 } gives 0x0102 + 0x0300 = 0x0402. A null array sums to
		/// 0.
		/// </summary>
		internal static int AddBytes( byte[] bytes )
		{
			int sum = 0;

			if( bytes != null )
			{
				int count = Convert.ToInt32( Math.Floor( bytes.Length / 2.0 ) * 2.0 );
				for( int i = 0; i < count; i += 2 )
				{
					sum = sum + ( ( bytes[ i + 0 ] << 8 ) | bytes[ i + 1 ] );
				}

				if( bytes.Length % 2 != 0 )
				{
					sum = sum + ( bytes[ bytes.Length - 1 ] << 8 );
				}
			}
			return sum;
		}

		/// <summary>
		/// Folds carries above bit 16 back into the low bits, then returns the one's complement in
		/// 16 bits; 0x1FFFF folds to 0x10000, then to 0x0001, giving 0xFFFE.
		/// </summary>
		internal static int CalculateChecksum( int sum )
		{
			while( ( sum >> 16 ) > 0 )
				sum = ( sum & 0xFFFF ) + ( sum >> 16 );

			return Bits.To16( ~sum );
		}

		/// <summary>
		/// Create an IcmpMessage object of the correct type.
		/// </summary>
		public static IcmpMessage Create( byte[] bytes, ref int index, ref int count )
		{
			// Read IP header length to know where the ICMP message starts
			int ipHeaderLength = VALRIVIA.Framework.Net.Icmp.IpHeader.GetHeaderLengthInBytes( bytes, index, count );
			// The ICMP type byte is read directly after the IP header, so at least the header plus
			// four ICMP bytes must be present.
			if( count < ipHeaderLength + 4 )
				throw new IcmpException( "The message is too small to have a type field" );

			// Read ICMP message type (first byte in ICMP message header)
			int messageType = bytes[ index + ipHeaderLength ];

			// Create correct IcmpMessage instance depending on message type.
			switch( (MessageTypes)messageType )
			{
				case MessageTypes.EchoReply:
					// Echo reply is used to reply to an echo request, issued by the ping command, for instance.
					return new EchoReplyMessage( bytes, ref index, ref count );

				case MessageTypes.DestinationUnreachable:
					// If a router cannot route a datagram because it does not know what to do with it, for instance
					// if the requested network or host is unknown, it will send a Destination Unreachable message.
					return new DestinationUnreachableMessage( bytes, ref index, ref count );

				case MessageTypes.SourceQuench:
					// If a router cannot forward a datagram due to lack of buffer space, it will send back a 
					// Source Quench message.
					return new SourceQuenchMessage( bytes, ref index, ref count );
					
				case MessageTypes.Redirect:
					// If a router knows of a better path for datagrams from a certain host it can send a redirect message
					// that will tell the host to change the destination address of future messages to that router.
					return new RedirectMessage( bytes, ref index, ref count );

				case MessageTypes.Echo:
					// Echo is used to see if a host is alive. The ping command, for instance, sends echo messages.
					return new EchoMessage( bytes, ref index, ref count );

				case MessageTypes.TimeExceeded:
					// If a datagram spends a long time in the Internet, it will be discarded at some point by a
					// Time Exceeded message.
					return new TimeExceededMessage( bytes, ref index, ref count );

				case MessageTypes.ParameterProblem:
					// A Parameter Problem message is sent as a result of a bad value in the IP header. 
					return new ParameterProblemMessage( bytes, ref index, ref count );

				case MessageTypes.Timestamp:
					// Timestamp is used for time synchronization.
					return new TimestampMessage( bytes, ref index, ref count );

				case MessageTypes.TimestampReply:
					// Timestamp replies are sent to Timestamp messages.
					return new TimestampReplyMessage( bytes, ref index, ref count );

				case MessageTypes.InformationRequest:
					// Information requests was intended to be used at startup to learn the IP address of the host
					// (that is, to get its address configured).
					return new InformationRequestMessage( bytes, ref index, ref count );

				case MessageTypes.InformationReply:
					// Information replies was intended to be used at startup to learn the IP address of the host
					// (that is, to get its address configured).
					return new InformationReplyMessage( bytes, ref index, ref count );

				// Types with no message class here, such as unlisted codes, stop parsing rather
				// than being skipped.
				default:
					throw new IcmpException( "Unknown message type " + messageType );
			} // switch( (MessageTypes)messageType )
		}

		internal static bool IsEqual( byte[] a, byte[] b )
		{
			// Same reference, including both null, counts as equal; a single null argument throws
			// on Length.
			if( a == b )
				return true;
			if( a.Length != b.Length )
				return false;

			return IsEqual( a, 0, b, 0, a.Length );
		}

		/// <summary>
		/// The caller must ensure both ranges hold count bytes; out-of-range indexes throw.
		/// </summary>
		internal static bool IsEqual( byte[] a, int indexA, byte[] b, int indexB, int count )
		{
			for( int i = 0; i <= count - 1; i++ )
			{
				if( a[ indexA + i ] != b[ indexB + i ] )
					return false;
			}
			return true;
		}

		/// <summary>
		/// Only requests of type Echo, Timestamp or InformationRequest can have replies; the
		/// response is dispatched to the overload for its runtime type so subclasses can override
		/// per reply type.
		/// </summary>
		public virtual bool IsReply( IcmpMessage response )
		{
			// check message type
			switch( (MessageTypes)System.Convert.ToInt32( _messageType ) )
			{
				case MessageTypes.Echo:
				case MessageTypes.Timestamp:
				case MessageTypes.InformationRequest:
					switch( (MessageTypes)System.Convert.ToInt32( response.MessageType ) )
					{
						case MessageTypes.EchoReply:
							return IsReply( (EchoReplyMessage)response );
						case MessageTypes.DestinationUnreachable:
							return IsReply( (DestinationUnreachableMessage)response );
						case MessageTypes.SourceQuench:
							return IsReply( (SourceQuenchMessage)response );
						case MessageTypes.Redirect:
							return IsReply( (RedirectMessage)response );
						case MessageTypes.TimeExceeded:
							return IsReply( (TimeExceededMessage)response );
						case MessageTypes.ParameterProblem:
							return IsReply( (ParameterProblemMessage)response );
						case MessageTypes.TimestampReply:
							return IsReply( (TimestampReplyMessage)response );
						case MessageTypes.InformationReply:
							return IsReply( (InformationReplyMessage)response );
						default:
							return false;
					}
				default:
					return false;
			}
		}

		public virtual bool IsReply( EchoReplyMessage response )
		{
			return false;
		}

		public virtual bool IsReply( DestinationUnreachableMessage response )
		{
			return IsReply( response.Data );
		}

		public virtual bool IsReply( SourceQuenchMessage response )
		{
			return IsReply( response.Data );
		}

		public virtual bool IsReply( RedirectMessage response )
		{
			return IsReply( response.Data );
		}

		public virtual bool IsReply( TimeExceededMessage response )
		{
			return IsReply( response.Data );
		}

		public virtual bool IsReply( ParameterProblemMessage response )
		{
			return IsReply( response.Data );
		}

		public virtual bool IsReply( TimestampReplyMessage response )
		{
			return false;
		}

		public virtual bool IsReply( InformationReplyMessage response )
		{
			return false;
		}

		/// <summary>
		/// Error messages carry the IP header and leading bytes of the offending datagram; this
		/// checks that the embedded datagram began with this request's ICMP header.
		/// </summary>
		private bool IsReply( byte[] responseBytes )
		{
			// data must be available unless we are in the middle of sending/receiving
			if( responseBytes == null )
				return false;

			// we must be able to read in the size of the IP header 
			if( responseBytes.Length < 20 )
				return false;

			// ICMP header, message type and code must fit in the data
			int ipHeaderLength = VALRIVIA.Framework.Net.Icmp.IpHeader.GetHeaderLengthInBytes( responseBytes, 0, responseBytes.Length );
			// The embedded data must hold the IP header and the first 8 ICMP bytes, which include
			// identifier and sequence number.
			if( responseBytes.Length < ipHeaderLength + 8 )
				return false;

			// ICMP header, message type and code must match
			byte[] requestBytes = ToByteArray();
			// Compares type and code of this request with the ICMP header quoted inside the error
			// message.
			if( requestBytes[ 0 ] != responseBytes[ ipHeaderLength + 0 ] || requestBytes[ 1 ] != responseBytes[ ipHeaderLength + 1 ] )
				return false;

			// ICMP identifier and sequence number must match (last two fields of 8 byte ICMP header)
			if( !IsEqual( requestBytes, 4, responseBytes, ipHeaderLength + 4, 4 ) )
				return false;

			// this looks like a valid response
			return true;
		}

		/// <summary>
		/// Returns only the 4-byte common header; subclasses append their fields after it.
		/// </summary>
		public virtual byte[] ToByteArray()
		{
			byte[] buffer = new byte[ 4 ];
			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( _messageType );
					writer.Write( _code );
					Bits.Write16( writer, _checksum );
				}
			}
			return buffer;
		}
	}

	#region Destination Unreachable Message

	/// <summary>
	/// Represents a Destination Unreachable message.
	/// </summary>
	public class DestinationUnreachableMessage : IcmpMessage
	{
		// Section 3.2.2.1 of RFC 1812
		private byte[] _data;
		private int _unused;

		public byte[] Data
		{
			set { _data = value; }
			get { return _data; }
		}

		public DestinationUnreachableMessage()
		{
			MessageType = 3;
		}

		public DestinationUnreachableMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count )
		{
			// check message type
			if( MessageType != 3 )
				throw new IcmpException( "The message is not a destination unreachable message." );

			// is the size of the message OK?
			if( count < 4 )
				throw new IcmpException( "The destination unreachable message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					// parse unused field (unused 32-bit field)
					_unused = Bits.Read32( reader );

					// parse rest of message as data
					if( count > 4 )
						_data = reader.ReadBytes( count - 4 );
				}
			}
			// The whole remaining body is consumed, so count is zero for any caller that continues
			// parsing.
			index += count;
			count = 0;

			// ICMP checksum must be OK
			if( CalculateChecksum() != 0 )
				throw new IcmpException( "The destination unreachable message checksum is invalid." );
		}

		/// <summary>
		/// Sums every 16-bit word of the message including the received checksum, so a correct
		/// message folds to zero.
		/// </summary>
		private int CalculateChecksum()
		{
			int sum =
				( MessageType << 8 | Code ) +
				Checksum +
				( _unused >> 16 ) + ( _unused & 0xFFFF ) +
				AddBytes( _data );

			return IcmpMessage.CalculateChecksum( sum );
		}

		public override byte[] ToByteArray()
		{
			// The checksum is recomputed before every serialization, so changes to fields are
			// reflected in the bytes sent.
			Checksum = CalculateChecksum();

			byte[] bytes = base.ToByteArray();

			int count = bytes.Length + 4;
			if( _data != null )
				count += _data.Length;

			byte[] buffer = new byte[ count ];

			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( bytes );
					Bits.Write32( writer, _unused );
					if( _data != null )
						writer.Write( _data );
				}
			}

			return buffer;
		}
	}

	#endregion Destination Unreachable Message

	#region Echo Message

	/// <summary>
	/// Represents an ICMP echo message. See RFC 792.
	/// </summary>
	public class EchoMessage : IcmpMessage
	{
		private static System.Random _random = new System.Random();

		private int _identifier;
		private int _sequenceNumber;
		private byte[] _data;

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

		public byte[] Data
		{
			set { _data = value; }
			get { return _data; }
		}

		/// <summary>
		/// The cast selects the byte[] constructor over the parsing constructor.
		/// </summary>
		public EchoMessage() : this( (byte[])null )
		{
		}

		public EchoMessage( byte[] data )
		{
			MessageType = (byte)MessageTypes.Echo;			
			// Each new echo request gets a random 16-bit identifier so its replies can be told
			// apart from other processes' traffic.
			_identifier = CreateRandomIdentifier();
			_sequenceNumber = 1;
			_data = data;
		}

		public EchoMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count )
		{
			// check message type
			if( MessageType != 8 )
				throw new IcmpException( "The message is not an echo message." );

			// is the size of the message OK?
			if( count < 4 )
				throw new IcmpException( "The echo message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					// parse identifier (16-bit identifier)
					_identifier = Bits.Read16( reader );

					// parse sequence number (16-bit identifier)
					_sequenceNumber = Bits.Read16( reader );

					// parse rest of message as data
					if( count > 4 )
						_data = reader.ReadBytes( count - 4 );
				}
			}
			index += count;
			count = 0;

			// ICMP checksum must be OK; the sum below leaves the field out, so it must equal it
			if( CalculateChecksum() != Checksum )
				throw new IcmpException( "The echo message checksum is invalid." );
		}

		/// <summary>
		/// The Checksum field is left out of the sum, so the result is the value to store when
		/// sending.
		/// </summary>
		private int CalculateChecksum()
		{
			int sum =
				( MessageType << 8 | Code ) +
				_identifier +
				_sequenceNumber +
				AddBytes( _data );

			return IcmpMessage.CalculateChecksum( sum );
		}

		/// <summary>
		/// Create random 16-bit identifier.
		/// </summary>
		public static int CreateRandomIdentifier()
		{
			// Keeps the low 16 bits so the identifier fits its 16-bit field.
			return Bits.To16( _random.Next() );
		}

		/// <summary>
		/// Increment sequence number.
		/// </summary>
		/// <returns>New sequence number.</returns>
		public int IncrementSequenceNumber()
		{
			// Not wrapped to 16 bits; only the low 16 bits are written to the wire.
			_sequenceNumber++;
			return _sequenceNumber;
		}

		/// <summary>
		/// A reply matches only when identifier, sequence number and data all equal those of this
		/// request.
		/// </summary>
		public override bool IsReply( EchoReplyMessage response )
		{
			// match identifier
			if( _identifier != response.Identifier )
				return false;

			// match sequence number
			if( _sequenceNumber != response.SequenceNumber )
				return false;

			// match data
			if( !IcmpMessage.IsEqual( _data, response.Data ) )
				return false;

			return true;
		}

		public override byte[] ToByteArray()
		{
			Checksum = CalculateChecksum();

			byte[] bytes = base.ToByteArray();

			int count = bytes.Length + 4;
			if( _data != null )
				count += _data.Length;

			byte[] buffer = new byte[ count ];

			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( bytes );
					Bits.Write16( writer, _identifier );
					Bits.Write16( writer, _sequenceNumber );
					if( _data != null )
						writer.Write( _data );
				}
			}

			return buffer;
		}
	}

	#endregion Echo Message

	#region Echo Reply Message

	/// <summary>
	/// Represents an ICMP echo reply message. See RFC 792.
	/// </summary>
	public class EchoReplyMessage : IcmpMessage
	{
		private int _identifier;
		private int _sequenceNumber;
		private byte[] _data;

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

		public byte[] Data
		{
			set { _data = value; }
			get { return _data; }
		}

		public EchoReplyMessage()
		{
			MessageType = (byte)MessageTypes.EchoReply;
		}

		public EchoReplyMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count )
		{
			// check message type
			if( MessageType != 0 )
				throw new IcmpException( "The message is not an echo reply message." );

			// is the size of the message OK?
			if( count < 4 )
				throw new IcmpException( "The echo reply message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					// parse identifier (16-bit identifier)
					_identifier = Bits.Read16( reader );

					// parse sequence number (16-bit identifier)
					_sequenceNumber = Bits.Read16( reader );

					// parse rest of message as data
					if( count > 4 )
						_data = reader.ReadBytes( count - 4 );
				}
			}
			index += count;
			count = 0;

			// ICMP checksum must be OK
			if( CalculateChecksum() != 0 )
				throw new IcmpException( "The echo reply message checksum is invalid." );
		}

		/// <summary>
		/// Includes the received checksum, so a valid message folds to zero on parse.
		/// </summary>
		private int CalculateChecksum()
		{
			int sum =
				( MessageType << 8 | Code ) +
				Checksum +
				_identifier +
				_sequenceNumber +
				AddBytes( _data );

			return IcmpMessage.CalculateChecksum( sum );
		}

		public override byte[] ToByteArray()
		{
			Checksum = CalculateChecksum();

			byte[] bytes = base.ToByteArray();

			int count = bytes.Length + 4;
			if( _data != null )
				count += _data.Length;

			byte[] buffer = new byte[ count ];

			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( bytes );
					Bits.Write16( writer, _identifier );
					Bits.Write16( writer, _sequenceNumber );
					if( _data != null )
						writer.Write( _data );
				}
			}

			return buffer;
		}
	}

	#endregion Echo Reply Message

	#region Information Request Messages

	/// <summary>
	/// Used to obtain our 32-bit IP address.
	/// </summary>
	public class InformationRequestMessage : IcmpMessage
	{
		private int _identifier;
		private int _sequenceNumber;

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

		public InformationRequestMessage()
		{
			MessageType = (byte)15;
		}

		public InformationRequestMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count )
		{
			// check message type
			if( MessageType != 15 )
				throw new IcmpException( "The message is not an information request message." );

			// is the size of the message OK?
			if( count < 4 )
				throw new IcmpException( "The information request message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					// parse identifier (16-bit identifier)
					_identifier = Bits.Read16( reader );

					// parse sequence number (16-bit identifier)
					_sequenceNumber = Bits.Read16( reader );
				}
			}
			index += count;
			count = 0;

			// ICMP checksum must be OK
			if( CalculateChecksum() != 0 )
				throw new IcmpException( "The information request message checksum is invalid." );
		}

		/// <summary>
		/// Includes the stored checksum in the sum.
		/// </summary>
		private int CalculateChecksum()
		{
			int sum =
				( MessageType << 8 | Code ) +
				Checksum +
				_identifier +
				_sequenceNumber;

			return IcmpMessage.CalculateChecksum( sum );
		}

		public override bool IsReply( InformationReplyMessage response )
		{
			// match identifier
			if( _identifier != response.Identifier )
				return false;

			// match sequence number
			if( _sequenceNumber != response.SequenceNumber )
				return false;

			return true;
		}

		public override byte[] ToByteArray()
		{
			Checksum = CalculateChecksum();

			byte[] bytes = base.ToByteArray();

			int length = bytes.Length + 4;

			byte[] buffer = new byte[ length ];

			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( bytes );
					Bits.Write16( writer, _identifier );
					Bits.Write16( writer, _sequenceNumber );
				}
			}

			return buffer;
		}
	}

	/// <summary>
	/// Used to obtain our 32-bit IP address.
	/// </summary>
	public class InformationReplyMessage : IcmpMessage
	{
		private int _identifier;
		private int _sequenceNumber;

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

		public InformationReplyMessage()
		{
			MessageType = 16;
		}

		public InformationReplyMessage( byte[] bytes, ref int index, ref int count ) : base( bytes, ref index, ref count )
		{
			// check message type
			if( MessageType != 16 )
				throw new IcmpException( "The message is not an information reply message." );

			// is the size of the message OK?
			if( count < 4 )
				throw new IcmpException( "The information reply message is too small." );

			using( MemoryStream stream = new MemoryStream( bytes, index, count ) )
			{
				using( BinaryReader reader = new BinaryReader( stream ) )
				{
					// parse identifier (16-bit identifier)
					_identifier = Bits.Read16( reader );

					// parse sequence number (16-bit identifier)
					_sequenceNumber = Bits.Read16( reader );
				}
			}
			index += count;
			count = 0;

			// ICMP checksum must be OK
			if( CalculateChecksum() != 0 )
				throw new IcmpException( "The information reply message checksum is invalid." );
		}

		private int CalculateChecksum()
		{
			int sum =
				( MessageType << 8 | Code ) +
				Checksum +
				_identifier +
				_sequenceNumber;

			return IcmpMessage.CalculateChecksum( sum );
		}

		public override byte[] ToByteArray()
		{
			Checksum = CalculateChecksum();

			byte[] bytes = base.ToByteArray();

			int length = bytes.Length + 4;

			byte[] buffer = new byte[ length ];

			using( MemoryStream stream = new MemoryStream( buffer ) )
			{
				using( BinaryWriter writer = new BinaryWriter( stream ) )
				{
					writer.Write( bytes );
					Bits.Write16( writer, _identifier );
					Bits.Write16( writer, _sequenceNumber );
				}
			}

			return buffer;
		}
    }

	#endregion Information Request Messages
}
