/*
 * Stream subclass that owns the stream passed to it and closes that stream when it is disposed. It
 * reports that it cannot read, seek or write, with length and position 0. Read and Seek return 0,
 * Write and SetLength do nothing, and both encoding properties return SevenBit.
 */
using System.IO;

namespace VALRIVIA.Framework.Net.Mail
{
	public class CodingStream : Stream
	{
		public override bool CanRead
		{
			get { return false; }
		}

		public override bool CanSeek
		{
			get { return false; }
		}

		public override bool CanWrite
		{
			get { return false; }
		}

		public override void Flush()
		{
		}

		public override long Length
		{
			get { return 0; }
		}

		public override long Position
		{
			get
			{
				return 0;
			}
			set
			{
			}
		}

		public ContentEncoding ContentEncoding
		{
			get { return ContentEncoding.SevenBit; }
			set { }
		}

		public ContentEncoding MimeEncoding
		{
			get { return ContentEncoding.SevenBit; }
			set { }
		}

		private Stream _decodedStream;

		/// <summary>
		/// The passed stream is kept only to be closed with this one; the encoding is not kept.
		/// </summary>
		public CodingStream(Stream decodedStream)
		{
			_decodedStream = decodedStream;
		}

		public CodingStream(Stream decodedStream, ContentEncoding encoding)
		{
			_decodedStream = decodedStream;
		}	

		/// <summary>
		/// Closes the wrapped stream only on an explicit Close or Dispose and not from a finalizer,
		/// skips a null stream, and then lets the base class finish.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && _decodedStream != null)
			{
				_decodedStream.Close();
			}
			base.Dispose(disposing);
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			return 0;
		}

		public override long Seek(long offset, SeekOrigin origin)
		{
			return 0;
		}

		public override void SetLength(long value)
		{
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
		}
	}
}
