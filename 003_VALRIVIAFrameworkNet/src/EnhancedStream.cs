namespace VALRIVIA.Framework.Net
{
	using System;
	using System.IO;
	using System.Text;

	/// <summary>
	/// Advanced stream class that extends <see cref="System.IO.Stream">System.IO.Stream</see> with a unified implementation of already known and new methods and properties.
	/// This class must be inherited.
	/// </summary>
	#if NET
	[CLSCompliant(false)]
	#endif
	public abstract class EnhancedStream : Stream, IDisposable
	{
		private Encoding _encoding;

		/// <summary>
		/// Reads a sequence of bytes from the current stream into the specified buffer.
		/// </summary>
		public abstract override int Read(byte[] buffer, int offset, int count);

		/// <summary>
		/// Writes a sequence of bytes from the specified buffer into the current stream.
		/// </summary>
		public abstract override void Write(byte[] buffer, int offset, int count);

		/// <summary>
		/// Gets a value indicating whether the current stream supports reading.
		/// </summary>
		public override bool CanRead
		{
			get { return true; }
		}

		/// <summary>
		/// Gets a value indicating whether the current stream supports seeking.
		/// </summary>
		public override bool CanSeek
		{
			get { return false; }
		}

		/// <summary>
		/// Gets a value indicating whether the current stream supports writing.
		/// </summary>
		public override bool CanWrite
		{
			get { return true; }
		}

		/// <summary>
		/// Gets or sets the charset of the current stream.
		/// </summary>
		public string Charset
		{
			get { return _encoding.WebName; }
			set { _encoding = Encoding.GetEncoding(value); }
		}

		/// <summary>
		/// Gets or sets the encoding of the current stream.
		/// </summary>
		public Encoding Encoding
		{
			get { return _encoding; }
			set { _encoding = value; }
		}

		/// <summary>
		/// This operation is not supported by current <see cref="Stream">Stream</see>.
		/// </summary>
		public override long Length
		{
			get { throw new NotSupportedException(); }
		}

		/// <summary>
		/// This operation is not supported by current <see cref="Stream">Stream</see>.
		/// </summary>
		public override long Position
		{
			get { throw new NotSupportedException(); }
			set { throw new NotSupportedException(); }
		}

		/// <summary>
		/// Constructs a new instance of this class using the default encoding.
		/// </summary>
		protected EnhancedStream() : this(Encoding.Default) {}

		/// <summary>
		/// Constructs a new instance of this class with a specified encoding.
		/// </summary>
		/// <param name="encoding">Encoding which will be used in different operations with the stream.</param>
		protected EnhancedStream(Encoding encoding)
		{
			_encoding = encoding; ;
		}

		/// <summary>
		/// Reserved. Does nothing.
		/// </summary>
		public override void Flush() {}

		/// <summary>
		/// Reads a sequence of bytes from the current stream and writes into specified <i>buffer</i>.
		/// </summary>
		/// <param name="buffer">A buffer to read into.</param>
		/// <returns>The number of bytes read into the buffer.</returns>
		public int Read(byte[] buffer)
		{
			return Read(buffer, 0, buffer.Length);
		}
		
		/// <summary>
		/// Saves the current stream to a specified file.
		/// </summary>
		/// <param name="fileName">File name to save to.</param>
		public virtual void Save(string fileName)
		{
			Save(fileName, false);
		}

		/// <summary>
		/// Saves the current stream to a specified file and overrides to the existing file or not.
		/// </summary>
		/// <param name="fileName">File name to save to.</param>
		/// <param name="overwrite"><b>true</b> to override an existing file; <b>false</b> otherwise.</param>
		public virtual void Save(string fileName, bool overwrite)
		{
			FileMode mode = FileMode.CreateNew;
			if (overwrite) mode = FileMode.Create;
			using (FileStream fs = new FileStream(fileName, mode))
			{
				this.WriteTo(fs);
				fs.Flush();
				fs.Close();
			}
		}

		/// <summary>
		/// This operation is not supported by current <see cref="Stream">Stream</see>.
		/// </summary>
		public override long Seek(long offset, SeekOrigin origin)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// This operation is not supported by current <see cref="Stream">Stream</see>.
		/// </summary>
		public override void SetLength(long value)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// Converts the current stream to a byte array.
		/// </summary>
		/// <returns>Array of bytes contained in the stream.</returns>
		public virtual byte[] ToArray()
		{
			using (MemoryStream stream = new MemoryStream())
			{
				WriteTo(stream, false);
				return stream.ToArray();
			}
		}

		/// <summary>
		/// Converts the current stream to a string object.
		/// </summary>
		/// <returns>String presentation of the stream.</returns>
		public override string ToString()
		{
			return _encoding.GetString(this.ToArray());
		}

		/// <summary>
		/// Writes a sequence of bytes in the current stream.
		/// </summary>
		/// <param name="buffer">A buffer to be written into the stream.</param>
		public void Write(byte[] buffer)
		{
			Write(buffer, 0, buffer.Length);
		}
		
		/// <summary>
		/// Write all bytes read from the current stream to another stream in the same order.
		/// </summary>
		/// <param name="destination">Stream to write to.</param>
		public void WriteTo(Stream destination) // supporting nested streams
		{
			WriteTo(destination, true);
		}

		/// <summary>
		/// Write all bytes read from the current stream to another stream in the same order
		/// and resets the current stream position if needed.
		/// </summary>
		/// <param name="destination">Stream to write to.</param>
		/// <param name="resetPosition"><b>true</b> to reset the start position of the data to be read; <b>false</b> otherwise.</param>
		public void WriteTo(Stream destination, bool resetPosition) // supporting nested streams
		{
			// Only a seekable stream has a position to restore; the others throw on Position.
			long position = CanSeek ? Position : 0;

			// reset for consistency
			if (resetPosition && CanSeek && destination.CanSeek)
			{
				Position = 0;
				destination.Position = 0;
			}

			// read from memory/file/stream/socket and write to the destination stream
			byte[] buffer = new byte[64 * 1024];
			int read = 0;
			do
			{
				read = Read(buffer);			
				destination.Write(buffer, 0, read);
			}
			while (CanRead && read > 0);

			// reset for consistency
			if (resetPosition && CanSeek && destination.CanSeek)
			{
				Position = position;
				destination.Position = 0;
			}
		}
	}
}
