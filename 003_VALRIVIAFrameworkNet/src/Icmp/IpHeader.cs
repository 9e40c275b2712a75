namespace VALRIVIA.Framework.Net.Icmp
{
	using System;

	/// <summary>
	/// The IPv4 header (RFC 791) in front of a received ICMP message.
	/// </summary>
	public class IpHeader
	{
		private byte _timeToLive;
		private long _sourceAddress;

		/// <summary>
		/// Gets the time to live left when the datagram arrived.
		/// </summary>
		public byte TimeToLive
		{
			get { return _timeToLive; }
		}

		/// <summary>
		/// Gets the source address in the form that IPAddress(long) takes: the first byte on the
		/// wire is the lowest byte of the value.
		/// </summary>
		public long SourceAddress
		{
			get { return _sourceAddress; }
		}

		/// <summary>
		/// Parses the header at index, then moves index past it and reduces count by its length.
		/// </summary>
		public IpHeader( byte[] bytes, ref int index, ref int count )
		{
			int length = GetHeaderLengthInBytes( bytes, index, count );
			if( length < 20 || count < length )
				throw new IcmpException( "The IP header is too small." );

			_timeToLive = bytes[ index + 8 ];
			_sourceAddress =
				( (long)bytes[ index + 12 ] ) |
				( (long)bytes[ index + 13 ] << 8 ) |
				( (long)bytes[ index + 14 ] << 16 ) |
				( (long)bytes[ index + 15 ] << 24 );

			index += length;
			count -= length;
		}

		/// <summary>
		/// Reads the header length field (low nibble of the first byte, in 32-bit words) and
		/// returns it in bytes.
		/// </summary>
		public static int GetHeaderLengthInBytes( byte[] bytes, int index, int count )
		{
			if( count < 1 )
				throw new IcmpException( "The message is too small to have an IP header." );

			return ( bytes[ index ] & 0x0F ) * 4;
		}
	}
}
