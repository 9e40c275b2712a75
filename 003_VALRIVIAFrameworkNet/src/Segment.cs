namespace VALRIVIA.Framework.Net
{
	using System;
	using System.Text;
	using System.Net.Sockets;

	/// <summary>
	/// Segment class represents a piece of data sent or to be sent into a <see cref="SegmentedStream">SegmentedStream</see> object.
	/// A new instance of this class can not be constructed out of <see cref="SegmentedStream">SegmentedStream</see> class.
	/// </summary>
	public class Segment
	{
		/// <summary>
		/// Holds a reference to the caller's array, not a copy; if that array is reused for a later
		/// read, this segment's bytes change too.
		/// </summary>
		private byte[] _buffer;
		private int _offset;
		private int _count;
		/// <summary>
		/// Set true for data written to the base stream and false for data read from it.
		/// </summary>
		private bool _sent;
		private System.Text.Encoding _encoding;
		private SocketFlags _socketFlags;

		/// <summary>
		/// Gets the array of bytes involved in the current operation.
		/// </summary>
		public byte[] Buffer
		{
			get { return _buffer; }
		}

		/// <summary>
		/// Gets the start index to retrieve the segment from within the buffer.
		/// </summary>
		public int Offset
		{
			get { return _offset; }
		}

		/// <summary>
		/// Gets the length of the segment.
		/// </summary>
		public int Count
		{
			get { return _count; }
		}

		/// <summary>
		/// Gets a value indicating whether the current segment has been already sent. 
		/// </summary>
		public bool Sent
		{
			get { return _sent; }
		}

		/// <summary>
		/// Gets value indicating the send/receive behavior of the segment.
		/// </summary>
		public SocketFlags SocketFlags
		{
			get { return _socketFlags; }
		}

		/// <summary>
		/// Leaves the encoding null, so ToString on such an instance throws.
		/// </summary>
		internal Segment() {}

		internal Segment(byte[] buffer, int offset, int count, bool sent, Encoding encoding, SocketFlags socketFlags)
		{
			_buffer = buffer;
			// Offset and count are not checked against the buffer length here.
			_offset = offset;
			_count = count;

			_sent = sent;
			_encoding = encoding;
			_socketFlags = socketFlags;
		}

		/// <summary>
		/// Get the <see cref="Segment">Segment</see> as a string.
		/// </summary>
		/// <returns>String representation of the current segment.</returns>
		public override string ToString()
		{
			// Decodes only the Offset..Offset+Count window, using the encoding the stream had when
			// the segment was raised.
			return _encoding.GetString(_buffer, _offset, _count);
		}
	}
}
