namespace VALRIVIA.Framework.Net
{
	using System;
	using System.IO;
	using System.Text;

	/// <summary>
	/// An advanced class stream used as a wrapper of another stream.
	/// Provides easy-to-use methods for read/write data from/to the base stream.
	/// </summary>
	#if NET
	[CLSCompliant(false)]
	#endif
	public class PipeStream : EnhancedStream
	{
		private Stream _stream;
		private MemoryStream _memory;

		/// <summary>
		/// Gets a value indicating whether the base stream supports reading.
		/// </summary>
		public override bool CanRead 
		{
			get { return _stream.CanRead; }
		}

		/// <summary>
		/// Gets a value indicating whether the base stream supports writing.
		/// </summary>
		public override bool CanWrite 
		{
			get { return _stream.CanWrite; }
		}

		/// <summary>
		/// Gets the base stream.
		/// </summary>
		public Stream CoreStream
		{
			get { return _stream; }
		}

		/// <summary>
		/// Gets the length of the base stream.
		/// </summary>
		public override long Length
		{
			get { return _stream.Length; }
		}

		/// <summary>
		/// Gets the read/write position of the base stream.
		/// </summary>
		public override long Position 
		{
			get { return _stream.Position; }
			set { throw new InvalidOperationException(); }
		}

		/// <summary>
		/// Constructs a new instance of this class. Base stream is initialized to a <b>null</b> value.
		/// </summary>
		public PipeStream() : this(null) {}

		/// <summary>
		/// Constructs a new instance of this class with a specified base stream.
		/// </summary>
		/// <param name="coreStream">Base stream.</param>
		public PipeStream(Stream coreStream) : this(coreStream, Encoding.Default) {}

		/// <summary>
		/// Constructs a new instance of this class with a specified base stream and encoding.
		/// </summary>
		/// <param name="coreStream">Base stream.</param>
		/// <param name="encoding">Encoding which will be used in different read and write operations with the base stream.</param>
		public PipeStream(Stream coreStream, Encoding encoding) : base(encoding)
		{
			this._stream = coreStream;
			this._memory = new MemoryStream();
		}

		/// <summary>
		/// Clears buffers for this stream and causes any buffered data to be written to the underlying device and this <see cref="EnhancedStream">EnhancedStream</see> as well.
		/// </summary>
		public override void Flush()
		{
			_stream.Flush();
			_memory.SetLength(0);
		}

		/// <summary>
		/// Reads a sequence of bytes from the base stream and advances the position within the base stream by the number of bytes read.
		/// </summary>
		/// <param name="buffer">An array of bytes. This method copies data from the current stream to buffer.</param>
		/// <param name="offset">The byte offset in buffer at which to begin writing.</param>
		/// <param name="count">The maximum number of bytes to be read from the base stream.</param>
		/// <returns>The total number of bytes read from the base stream.</returns>
		public override int Read(byte[] buffer, int offset, int count)
		{
			int result = 0;

			int bufSize = count;
			if (bufSize < 1) bufSize = 1;

			int pipeLen = Convert.ToInt32(_memory.Length);

			byte[] data = new byte[bufSize]; 
			byte[] memory = null;

			do
			{
				if (pipeLen > 0)
				{
					memory = _memory.ToArray();
					int memoryLen = memory.Length;
					if (memory != null)
					{
						if (memoryLen > 0) // detach old data and retain remaining if any
						{
							MemoryStream _memory2 = new MemoryStream();
							_memory2.Write(_memory.ToArray(), memoryLen, Convert.ToInt32(_memory.Length) - memoryLen);
							_memory = _memory2;
						}
						result = memory.Length;
					}
					else
					{
						if (!_stream.CanRead) return 0; // finished => exit
					}
				}

				if (result == 0) // not finished but theere is no more data
				{
					pipeLen = _stream.Read(data, 0, bufSize);
					_memory.Write(data, 0, pipeLen);
				}
			}
			while (_stream != null && _stream.CanRead && (pipeLen > 0 && result == 0));

			// copy to destination
			for (int i=0; i<=result-1; i++) buffer[offset + i] = memory[i];
			return result;
		}

		/// <summary>
		/// Writes a sequence of bytes in the base stream.
		/// </summary>
		/// <param name="buffer">An array of bytes. This method copies data to the current stream from buffer.</param>
		/// <param name="offset">The byte offset in buffer at which to begin reading.</param>
		/// <param name="count">The maximum number of bytes to be written.</param>
		public override void Write(byte[] buffer, int offset, int count)
		{
			_stream.Write(buffer, offset, count);
		}
	}
}
