namespace VALRIVIA.Framework.Net
{
	using System;
	using System.IO;
	using System.Collections;
	using System.Text;
	using System.Net.Sockets;

	/// <summary>
	/// An advanced memory-based class stream that provides easy-to-use methods for read/write depending on strings and their parts, delimiters and sequences respectively.
	/// All data is read from the base stream into internal memory.
	/// </summary>
	#if NET
	[CLSCompliant(false)]
	#endif
	public class SegmentedStream : PipeStream
	{
		private MemoryStream _memory;
		private byte[] _buffer;

		private SegmentEventHandler _d;

		/// <summary>
		/// Gets a number of bytes available for reading in the stream.
		/// </summary>
		public int Available
		{
			get 
			{
				TcpStream tcp = CoreStream as TcpStream;
				if (tcp != null) return Convert.ToInt32(_memory.Length - _memory.Position) + tcp.Available; // tcp socket has more data to be read
				return Convert.ToInt32(_memory.Length - _memory.Position); // other kinds of streams can not make available unread data
			}
		}

		/// <summary>
		/// Gets a value indicating whether the base stream supports reading.
		/// </summary>
		public override bool CanRead { get { return (CoreStream.CanRead || _memory.Length - _memory.Position > 0); } }

		/// <summary>
		/// Gets a value indicating whether the base stream supports seeking.
		/// </summary>
		public override bool CanSeek { get { return CoreStream.CanSeek; } }

		/// <summary>
		/// Gets a value indicating whether the base stream supports writing.
		/// </summary>
		public override bool CanWrite { get { return CoreStream.CanWrite; } }
		
		/// <summary>
		/// Represents current position within the stream.
		/// </summary>
		public override long Position 
		{
			get { return CoreStream.Position + _buffer.Length; }
			set 
			{ 
				_memory = new MemoryStream();
				CoreStream.Position = value; 
			}
		}

		/// <summary>
		/// Constructs a new instance of this class with a specified base stream.
		/// </summary>
		/// <param name="stream">Base stream.</param>
		public SegmentedStream(Stream stream) : this(stream, Encoding.Default) {}

		/// <summary>
		/// Constructs a new instance of this class with a specified base stream and encoding to be used with.
		/// </summary>
		/// <param name="stream">Base stream.</param>
		/// <param name="encoding">Encodind used in different read and write operations.</param>
		public SegmentedStream(Stream stream, Encoding encoding) : base(stream, encoding)
		{
			_memory = new MemoryStream();
			_buffer = new byte[0];
		}

		/// <summary>
		/// Closes the base stream and releases any resources associated with it.
		/// </summary>
		public override void Close()
		{
			CoreStream.Close();
			_memory = new MemoryStream();
		}
		
		/// <summary>
		/// Clears buffers for the base stream and causes any buffered data to be written to the underlying device.
		/// </summary>
		public override void Flush()
		{
			// flush pending data from the buffer first
			if (_buffer.Length > 0)
			{
				RaiseSegmentChanged(_buffer, 0, _buffer.Length, true, this.Encoding, SocketFlags.None);
				this.CoreStream.Write(_buffer, 0, _buffer.Length);
				_buffer = new byte[0];
			}

			this.CoreStream.Flush();
		}

		/// <summary>
		/// Reads text from the stream until the end of the line is reached.
		/// If end of stream is encountered methods concats and returns whatever there is to the string.
		/// </summary>
		/// <returns>String read from the stream.</returns>
		public string Read()
		{
			return Read(1024);
		}

		/// <summary>
		/// Reads text chunk by chunk until the specified delimiter is reached. Each chunk is up to 1024 bytes long.
		/// If end of stream is encountered methods concats and returns whatever there is to the string.
		/// </summary>
		/// <param name="delimiter">String to break the reading process at.</param>
		/// <returns>String read from the stream.</returns>
		public string Read(string delimiter)
		{
			byte[] buffer = new byte[1024];
			bool found = false;
			string result = "";
			int count = 0;

			do
			{
				count = Read(buffer, Encoding.GetBytes(delimiter), ref found);
				result += Encoding.GetString(buffer, 0, count);
			}
			while (!found && count != 0);

			return (found) ? result : "";
		}

		/// <summary>
		/// Reads text from the stream until the specified length or end of line is reached.
		/// Method CAN block forever in there is no data in the base stream.
		/// If end of stream is encountered methods concats and returns whatever there is to the string.
		/// </summary>
		/// <param name="maxLength">Maximum number of characters to read from the stream.</param>
		/// <returns>String read from the stream.</returns>
		public string Read(int maxLength)
		{
			byte[] buffer = new byte[maxLength];
			int result = this.Read(buffer);

			return Encoding.GetString(buffer, 0, result);
		}

		/// <summary>
		/// Reads a sequence of bytes from the stream, advances the position within the stream by the number of bytes read and specifies to fill in the specified buffer.
		/// </summary>
		/// <param name="buffer">A byte array. When this method returns, this <i>buffer</i> contains the specified byte array with the values between <i>offset</i> and (<i>offset + numBytes - 1</i>) replaced by the bytes read from the stream.</param>
		/// <param name="fill"><b>true</b> to fill the whole buffer; <b>false</b> otherwise.</param>
		/// <returns>The total number of bytes read into the buffer.</returns>
		public int Read(byte[] buffer, bool fill)
		{
			return Read(buffer, 0, buffer.Length, fill);
		}

		/// <summary>
		/// Reads a sequence of bytes from the stream and advances the position within the stream by the number of bytes read.
		/// Method CAN block forever in there is no data in the base stream.
		/// </summary>
		/// <param name="buffer">A byte array. When this method returns, this <i>buffer</i> contains the specified byte array with the values between <i>offset</i> and (<i>offset + numBytes - 1</i>) replaced by the bytes read from the stream.</param>
		/// <param name="offset">The byte offset in array at which the read bytes will be placed.</param>
		/// <param name="count">The maximum number of bytes to read.</param>
		/// <returns>The total number of bytes read into the buffer.</returns>
		public override int Read(byte[] buffer, int offset, int count)
		{
			int matches = _memory.Read(buffer, offset, count);

			if (matches == 0) // no data in the buffer
			{
				matches = CoreStream.Read(buffer, offset, count);
				if (matches > 0) RaiseSegmentChanged(buffer, offset, matches, false, this.Encoding, SocketFlags.None);
			}

			return matches;
		}

		/// <summary>
		/// Reads a sequence of bytes from the stream, advances the position within the stream by the number of bytes read and forces to fill in the specified array of bytes with len of total bytes read if needed.
		/// </summary>
		/// <param name="buffer">A byte array. When this method returns, this <i>buffer</i> contains the specified byte array with the values between <i>offset</i> and (<i>offset + numBytes - 1</i>) replaced by the bytes read from the stream.</param>
		/// <param name="offset">The byte offset in array at which the read bytes will be placed.</param>
		/// <param name="count">The maximum number of bytes to read.</param>
		/// <param name="fill"><b>true</b> to fill the whole buffer; <b>false</b> otherwise.</param>
		/// <returns>The total number of bytes read into the buffer.</returns>
		public int Read(byte[] buffer, int offset, int count, bool fill)
		{
			int actualRead = 0;

			while (actualRead < count)
			{
				int read = Read(buffer, offset + actualRead, count - actualRead);
				if (!fill) return read;
				if (read == 0)
				{
					// put data recieved back if the whole read buffer was not filled because of EndOfStreamException will.
					_memory = new MemoryStream(buffer, offset, actualRead);

					throw new EndOfStreamException();
				}
				actualRead += read;
			}

			return actualRead;
		}

		/// <summary>
		/// Reads text from the stream until the specified delimiter or maximum length is reached.
		/// Method CAN block forever in there is no data in the base stream.
		/// </summary>
		/// <param name="delimiter">Text used as a delimiter. If this text is encountered the read operation will end immediately.</param>
		/// <param name="maxLength">Maximum number of characters to read. If <i>maxLength</i> is reached the read operation will also end immediately.</param>
		/// <param name="found">Is <b>true</b> if the delimiter was encountered; Is <b>false</b> otherwise.</param>
		/// <returns>String read from the stream.</returns>
		/// <remarks>If the delimiter was found then the <i>found</i> will be set to <b>true</b> otherwise it will be marked with <b>false</b> value.</remarks>
		public string Read(string delimiter, int maxLength, ref bool found)
		{
			byte[] buffer = new byte[maxLength];
			int count = this.Read(buffer, Encoding.GetBytes(delimiter), ref found);

			return Encoding.GetString(buffer, 0, count);
		}

		/// <summary>
		/// Reads a sequence of bytes from the stream and advances the position within the stream until a specified delimiter is encountered.
		/// Method CAN block forever in there is no data in the base stream.
		/// </summary>
		/// <param name="buffer">A byte array. When this method returns, this <i>buffer</i> contains the specified byte array with the values between <i>offset</i> and (<i>offset + numBytes - 1</i>) replaced by the bytes read from the stream.</param>
		/// <param name="delimiter">Sequence of one or more bytes presenting a delimiter. If this sequence is encountered then reading terminates.</param>
		/// <param name="found">Is <b>true</b> if the delimiter was encountered; Is <b>false</b> otherwise.</param>
		/// <returns>Total number of bytes read into the buffer.</returns>
		/// <remarks>If the delimiter was found then the <i>found</i> will be set to <b>true</b> otherwise it will be marked with <b>false</b> value.</remarks>
		public int Read(byte[] buffer, byte[] delimiter, ref bool found)
		{
			return Read(buffer, delimiter, 0, buffer.Length, ref found);
		}

		/// <summary>
		/// Reads a sequence of bytes from the stream and advances the position within the stream until a specified delimiter is encountered.
		/// Method CAN block forever in there is no data in the base stream.
		/// </summary>
		/// <param name="buffer">A byte array. When this method returns, this <i>buffer</i> contains the specified byte array with the values between <i>offset</i> and (<i>offset + numBytes - 1</i>) replaced by the bytes read from the stream.</param>
		/// <param name="delimiter">Sequence of one or more bytes presenting a delimiter. If this sequence is encountered then reading terminates.</param>
		/// <param name="offset">The byte offset in array at which the read bytes will be placed.</param>
		/// <param name="count">The maximum number of bytes to read.</param>
		/// <param name="found">Is <b>true</b> if the delimiter was encountered; Is <b>false</b> otherwise.</param>
		/// <returns>Total number of bytes read into the buffer.</returns>
		/// <remarks>If the delimiter was found then the <i>found</i> will be set to <b>true</b> otherwise it will be marked with <b>false</b> value.</remarks>
		public int Read(byte[] buffer, byte[] delimiter, int offset, int count, ref bool found)
		{
			ArrayList delimiters = new ArrayList(1);
			delimiters.Add(delimiter);
			return Read(buffer, delimiters, offset, count, ref found);
		}

		/// <summary>
		/// Reads a sequence of bytes from the stream and advances the position within the stream until one of the specified list of delimiters is encountered.
		/// Method CAN block forever in there is no data in the base stream.
		/// </summary>
		/// <param name="buffer">A byte array. When this method returns, this <i>buffer</i> contains the specified byte array with the values between <i>offset</i> and (<i>offset + numBytes - 1</i>) replaced by the bytes read from the stream.</param>
		/// <param name="delimiters">List of byte array objects containing one or more bytes presenting a delimiter. If one of this sequences is encountered then reading terminates.</param>
		/// <param name="offset">The byte offset in array at which the read bytes will be placed.</param>
		/// <param name="count">The maximum number of bytes to read.</param>
		/// <param name="found">Is <b>true</b> if the delimiter was encountered; Is <b>false</b> otherwise.</param>
		/// <returns>Total number of bytes read into the buffer.</returns>
		/// <remarks>If the delimiter was found then the <i>found</i> will be set to <b>true</b> otherwise it will be marked with <b>false</b> value.</remarks>
		public int Read(byte[] buffer, ArrayList delimiters, int offset, int count, ref bool found)
		{
			int matches = 0;
			
			// get the length of the longest delimiter in the list
			int largestDelimiterLength = 0;
			foreach (byte[] delimiter in delimiters)
			{
				if (delimiter.Length == 0) throw new ArgumentException("Delimiters must not include empty byte arrays", "delimiters");
				largestDelimiterLength = Math.Max(largestDelimiterLength, delimiter.Length);
			}
			
			if (count < largestDelimiterLength)
				throw new ArgumentException("Not enough space provided to return largest delimiter", "count");

			int i = 0;
			found = false;
			try
			{
				while (i < count) // read from memory/file/stream/socket and write to the destination stream
				{
					int b = _memory.ReadByte();
					if (b == -1) // no data in buffer
					{
						byte[] temp = new byte[count];
						int count2 = Read(temp, 0, count);
						_memory = new MemoryStream(temp, 0, count2, false);
						
						b = _memory.ReadByte(); // read from buffer after filling it
						if (b == -1) return i; // no data available from the base stream => exit and return what we have
					}
					buffer[offset + i] = Convert.ToByte(b);
					++i;
					foreach (byte[] delimiter in delimiters)
					{
						if (i >= delimiter.Length)
						{
							//check for the match with the delimiter
							int j; // index in the delimiter array
							for (j = 0; buffer[Convert.ToInt32(offset + i + j - delimiter.Length)] == delimiter[j]; j++)
							{
								if (j + 1 == delimiter.Length) // found!
								{
									found = true;
									return i;
								}
							}
						}
					}
				}

				if (i > 0 && largestDelimiterLength > 1) // drop number of delimiter chars
				{
					// put remaining data back
					MemoryStream _memory2 = new MemoryStream(Convert.ToInt32(largestDelimiterLength - 1 + _memory.Length - _memory.Position));
					_memory2.Write(buffer, offset + i - largestDelimiterLength + 1, largestDelimiterLength - 1);
					i -= largestDelimiterLength - 1;
						
					// give data back in the right order
					byte[] bytesLeft = new byte[Convert.ToInt32(_memory.Length - _memory.Position - 1) + 1];
					int c = _memory.Read(bytesLeft, 0, bytesLeft.Length);
					_memory2.Write(bytesLeft, 0, c);

					// reset buffer
					_memory2.Position = 0;
					_memory = _memory2;
				}
				matches = i;
			}
			catch (SocketException ex)
			{
				if (ex.ErrorCode == 10060)
					_memory = new MemoryStream(buffer, offset, i);

				throw;
			}

			return matches;
		}

		/// <summary>
		/// Sets the position within the current stream.
		/// </summary>
		/// <param name="offset">An offset point in bytes relative to a specified origin.</param>
		/// <param name="origin">Initial point to calculate the new position of the current stream.
		/// <list type="">
		///		<item><see cref="SeekOrigin.Begin">SeekOrigin.Begin</see> stands for the beginning of the stream.</item>
		///		<item><see cref="SeekOrigin.Current">SeekOrigin.Current</see> stands for current position within the stream.</item>
		///		<item><see cref="SeekOrigin.End">SeekOrigin.End</see> stands for the end of the stream.</item>
		/// </list>
		/// </param>
		/// <returns>A value indicating the new position within the current stream.</returns>
		public override long Seek(long offset, SeekOrigin origin)
		{
			_memory = new MemoryStream();
			return CoreStream.Seek(offset, origin);
		}

		/// <summary>
		/// Sets the length of the current stream.
		/// </summary>
		/// <param name="value">The new length of the stream.</param>
		public override void SetLength(long value)
		{
			CoreStream.SetLength(value);
		}

		/// <summary>
		/// Writes data a buffer data into the underlying stream.
		/// </summary>
		/// <param name="buffer">Data to be written.</param>
		public void Write(string buffer)
		{
			Write(Encoding.GetBytes(buffer));
		}

		/// <summary>
		/// Writes a sequence of bytes in the current stream.
		/// </summary>
		/// <param name="buffer">A byte array. This method copies data from the current stream to buffer.</param>
		/// <param name="offset">The byte offset in array at which to begin writing.</param>
		/// <param name="count">The maximum number of bytes to write.</param>
		public override void Write(byte[] buffer, int offset, int count)
		{
			// write all buffered bytes first
			if (_buffer.Length > 0) 
			{
				RaiseSegmentChanged(_buffer, 0, _buffer.Length, true, this.Encoding, SocketFlags.None);
				CoreStream.Write(_buffer, 0, _buffer.Length);
				_buffer = new byte[0];
			}

			// write current buffer
			RaiseSegmentChanged(buffer, offset, count, true, this.Encoding, SocketFlags.None);
			CoreStream.Write(buffer, offset, count);
		}

		/// <summary>
		/// Writes a sequence of bytes from a specified buffer until a delimiter is encountered or the specified number of bytes is written.
		/// This is a fast method to send byte data to the destination without buffering.
		/// </summary>
		/// <param name="buffer">Buffer containing data to be written.</param>
		/// <param name="delimiter">A sequence of bytes that marks the end of writing. If the delimiter is encountered then the method will terminate.</param>
		/// <param name="offset">The zero-based byte offset in <i>buffer</i> at which to begin writing from.</param>
		/// <param name="count">The maximum number of bytes to write.</param>
		/// <returns>Is <b>true</b> if the delimiter is encountered; Is <b>false</b> otherwise.</returns>
		public bool Write(byte[] buffer, byte[] delimiter, ref int offset, ref int count)
		{
			if (delimiter.Length < 1) // no delimiter specified
			{
				// write everything
				Write(buffer, offset, count);
				offset += count;
				count = 0;

				// the edn of stream is reached
				return true;
			}

			// write what we have in the buffer first then write down the rest of the stream ourselves
			// then reset the buffer
			byte[] tempBuffer = _buffer;
			int length = _buffer.Length;
			_buffer = new byte[0];
			
			// search in the buffer first and write from it then from argument stream
			for (int i = 0; i <= length - 1; i++) // search for the first delimiter char
			{
				// make sure there are enough characters in list
				int j;
				for (j = 0; i + j < length && j < delimiter.Length - 1; j++)
				{
					if (tempBuffer[j + i] != delimiter[j]) break;
				}

				// found a match in the buffer => write data down where delimiter starts
				if (i + j >= length)
				{
					// found a match between the sequence chunk and the delimiter arg
					for (; i + j - length < count && j < delimiter.Length; j++)
					{
						// compare with every byte in the sequence
						if (buffer[j + i + offset - length] != delimiter[j]) break;
					}

					// found a match in both sources
					if (j == delimiter.Length)
					{
						// write from the current StringBuffer to stop before the delimiter
						Write(tempBuffer, 0, i);

						int delimiterLength = delimiter.Length + i - tempBuffer.Length;
						if (delimiterLength > 0) // delimiter was partially found in the buffer => overlaping with argument buffer
						{
							offset += delimiterLength;
							count -= delimiterLength;
						}
						else // delimiter is completely in the buffer
						{
							// save the part left to be written with the next call (right after the delimiter) 
							_buffer = new byte[delimiterLength];
							Array.Copy(tempBuffer, i + delimiter.Length, _buffer, 0, delimiterLength);
						}

						// stop sending data
						return true;
					}
				}
			}

			//
			// the buffer did not contain the delimiter => write from together from the buffer and from the argument buffer
			//
			if (count >= delimiter.Length) // data can contain the delimiter
			{
				if (tempBuffer.Length > 0) Write(tempBuffer, 0, tempBuffer.Length); // write all buffered chars
			}
			else // data and buffer contain less than 1 delimiter
			{
				// join tempBuffer with the argument buffer
				if (count + tempBuffer.Length >= delimiter.Length)
				{
					int writeIndex = tempBuffer.Length + count - delimiter.Length + 1;
					Write(tempBuffer, 0, writeIndex); // write all but last 'delimiter.Length - 1'

					_buffer = new byte[delimiter.Length - 1];
					Array.Copy(tempBuffer, writeIndex, _buffer, 0, tempBuffer.Length - writeIndex);
					Array.Copy(buffer, offset, _buffer, tempBuffer.Length - writeIndex, count);

					offset += count;
					count = 0;

					return false;
				}
				else
				{
					_buffer = new byte[tempBuffer.Length + count];
					Array.Copy(tempBuffer, 0, _buffer, 0, tempBuffer.Length);
					Array.Copy(buffer, offset, _buffer, tempBuffer.Length, count);

					offset += count;
					count = 0;

					return false;
				}
			}

			//
			// search in the new data and write chars one by one
			//
			int num; // argument position search
			for (num = 0; num <= count - delimiter.Length; num++)
			{
				// compare length of the delimter with the corresponding chars from the arg buffer
				int count2;
				for (count2 = 0; buffer[offset + num + count2] == delimiter[count2]; count2++)
				{
					if (count2 + 1 == delimiter.Length) // found a match => stop sending data
					{
						Write(buffer, offset, num);
						offset += num + delimiter.Length;

						_buffer = new byte[0];
						count -= num + delimiter.Length;
						
						// the delimiter was found
						return true;
					}
				}
			}

			//
			// the buffer did not contain the delimiter or matches were partially found at the end of the stream
			// write the whole stream and store what matches we have in the buffer
			//

			// the maximum possible match possible to copy into the buffer
			int matches = delimiter.Length - 1;

			// send the whole data first
			Write(buffer, offset, count - matches);

			// buffer matches with the delimiter
			_buffer = new byte[matches];
			offset += count;
			count = 0;
			Array.Copy(buffer, offset - matches, _buffer, 0, matches);

			return false;
		}

		/// <summary>
		/// Stream-optimized method for replacing pieces of bytes with another piece of bytes.
		/// </summary>
		/// <param name="buffer">Buffer to be written.</param>
		/// <param name="originalSequence">Original sequence of bytes to be replaced.</param>
		/// <param name="replacementSequence">New substitution bytes for the original one.</param>
		/// <param name="offset">The zero-based byte offset in <i>buffer</i> at which to begin writing from.</param>
		/// <param name="count">The maximum number of bytes to write.</param>
		public void Write(byte[] buffer, byte[] originalSequence, byte[] replacementSequence, int offset, int count) 
		{
			while (this.Write(buffer, originalSequence, ref offset, ref count)) 
			{ 
				Write(replacementSequence); 
			}
		}

		private void RaiseSegmentChanged(byte[] buffer, int offset, int count, bool sent, Encoding encoding, SocketFlags socketFlags) 
		{
			if (_d != null) 
			{
				SegmentEventArgs e = new SegmentEventArgs(new Segment(buffer, offset, count, sent, encoding, socketFlags), null, null);
				_d(this, e);
			}
		}
	}

	/// <summary>
	/// Necessary information about segments sent or to be sent via a particular segmented stream into a socket or another <see cref="SegmentedStream">SegmentedStream</see>.
	/// </summary>
	public class SegmentEventArgs : EventArgs
	{
		private Segment _segment;
		private object _state;
		private Exception _exception;

		/// <summary>
		/// Gets the current <see cref="Segment">Segment</see>.
		/// </summary>
		public Segment Segment
		{
			get { return _segment; }
		}

		/// <summary>
		/// Gets the custom state attached.
		/// </summary>
		public object State
		{
			get { return _state; }
		}

		/// <summary>
		/// Gets the exception happened.
		/// </summary>
		public Exception Exception
		{
			get { return _exception; }
		}

		internal SegmentEventArgs(Segment segment, object state) : this(segment, null, state) 
		{}

		internal SegmentEventArgs(Segment segment, System.Exception exception, object state)
		{
			_segment = segment;
			_state = state;
			_exception = exception;
		}
	}
}
