/*
 * Stream subclass that stands for a mail message. It carries headers, sender and recipient lists,
 * body text, MIME boundary, parts and attachments. Position and Length decide whether the stream
 * can read (before the end) or write (at the end), while Seek and SetLength throw
 * NotSupportedException. Store(string) creates or truncates a file and passes it to Store(Stream),
 * and the one-argument Read and Write cover the whole buffer.
 */
using System;
using System.IO;
using System.Text;
using System.Security.Cryptography;

namespace VALRIVIA.Framework.Net.Mail
{
	public class MessageStream : Stream
	{
		private Attachments _attachments;
		public Attachments Attachments { get { return _attachments; } }

		/// <summary>
		/// Defaults to the body name of the process's default encoding, so it differs between
		/// machines.
		/// </summary>
		private string _charset = Encoding.Default.BodyName;
		public string Charset
		{
			get { return _charset; }
			set { _charset = value; }
		}

		private string _contentType = "";
		public string ContentType
		{
			get { return _contentType; }
			set { _contentType = value; }
		}

		private string _date = "";
		public string Date
		{
			get { return _date; }
			set { _date = value; }
		}

		private MailAddresses _bcc;
		public MailAddresses BCC
		{
			get { return _bcc; }
			set { _bcc = value; }
		}

		private MailAddresses _cc;
		public MailAddresses CC
		{
			get { return _cc; }
			set { _cc = value; }
		}

		private bool _encodingError = false;
		public bool EncodingError { get { return _encodingError; } }

		private MailAddress _from;
		public MailAddress From
		{
			get { return _from; }
			set { _from = value; }
		}

		private string _fullcontentType = "";
		public string FullContentType { get { return _fullcontentType; } }

		private MailHeader _header;
		public MailHeader Header
		{
			get { return _header; }
			set { _header = value; }
		}

		/// <summary>
		/// Length and Position are the only inputs to CanRead and CanWrite.
		/// </summary>
		private long _length;
		public override long Length { get { return _length; } }

		private string _mailer = "";
		public string Mailer
		{
			get { return _mailer; }
			set { _mailer = value; }
		}

		private string _mimeBoundary = "";
		public string MimeBoundary
		{
			get { return _mimeBoundary; }
			set { _mimeBoundary = value; }
		}

		private NonMime _nonMime;
		public NonMime NonMime { get { return _nonMime; } }

		private Parts _parts;
		public Parts Parts { get { return _parts; } }

		private long _position;
		public override long Position
		{
			get { return _position; }
			set { _position = value; }
		}

		private MessagePriority _priority = MessagePriority.Normal;
		public MessagePriority Priority
		{
			get { return _priority; }
			set { _priority = value; }
		}

		private MailAddress _replyTo;
		public MailAddress ReplyTo
		{
			get { return _replyTo; }
			set { _replyTo = value; }
		}

		private MailAddress _returnPath;
		public MailAddress ReturnPath { get { return _returnPath; } }

		private string _returnReceiptTo = "";
		public string ReturnReceiptTo
		{
			get { return _returnReceiptTo; }
			set { _returnReceiptTo = value; }
		}

		private string _subject = "";
		public string Subject
		{
			get { return _subject; }
			set { _subject = value; }
		}

		private string _text = "";
		public string Text
		{
			get { return _text; }
			set { _text = value; }
		}

		private MailAddresses _to;
		public MailAddresses To
		{
			get { return _to; }
			set { _to = value; }
		}

		private string _type = "";
		public string Type
		{
			get { return _type; }
			set { _type = value; }
		}

		private bool _utf8Encoded = false;
		public bool Utf8Encoded { get { return _utf8Encoded; } }

		public override bool CanRead
		{
			get
			{
				// For example, with Length 100, Position 40 can read and Position 100 cannot.
				if(Position < Length)
					return true;
				else
					return false;
			}
		}

		public override bool CanSeek { get { return false; } }

		public override bool CanWrite
		{
			get
			{
				// Writing is allowed only when Position equals Length, so data can only be
				// appended. A Position past Length reports that the stream can neither read nor
				// write.
				if(Position == Length)
					return true;
				else
					return false;
			}
		}

		public MessageStream()
		{
		}

		public MessageStream(bool useMemoryStreams)
		{
		}

		public MessageStream(string htmlFileName)
		{
		}

		public MessageStream(Stream message)
		{
		}

		public MessageStream(Stream message, bool useMemoryStreams)
		{
		}

		public MessageStream(Stream html, string baseDirectory)
		{
		}

		/// <summary>
		/// MemberwiseClone is shallow: the clone shares Header, the address lists, Attachments and
		/// Parts with the original, so adding to one list shows in both. Assigning a new list to
		/// one copy does not change the other.
		/// </summary>
		public MessageStream Clone()
		{
			return (MessageStream)this.MemberwiseClone();
		}

		public override void Close()
		{
		}

		public static void CopyStream(Stream source, Stream destination)
		{
		}

		/// <summary>
		/// Hides Stream.Dispose: calls through a MessageStream-typed reference come here. A using
		/// statement or a Stream reference reaches Stream.Dispose, which calls the overridden
		/// Close.
		/// </summary>
		public void Dispose()
		{
		}

		public override void Flush()
		{
		}

		public MessageStream Forward(string text)
		{
			return Forward(text, false);
		}

		public MessageStream Forward(string text, bool attachment)
		{
			return new MessageStream();
		}

		/// <summary>
		/// A null buffer throws NullReferenceException on buffer.Length before Read is called.
		/// </summary>
		public int Read(byte[] buffer)
		{
			return Read(buffer, 0, buffer.Length);
		}

		public override int Read(byte[] buffer, int offset, int count)
		{
			return 0;
		}

		public MessageStream Reply(bool all, string text)
		{
			// Uses ">" as the quote prompt by default.
			return Reply(all, text, ">");
		}

		public MessageStream Reply(bool all, string text, string prompt)
		{
			return new MessageStream();
		}

		/// <summary>
		/// Consistent with CanSeek returning false.
		/// </summary>
		public override long Seek(long offset, SeekOrigin origin)
		{
			throw new NotSupportedException();
		}

		public override void SetLength(long value)
		{
			throw new NotSupportedException();
		}

		public void Store(string fileName)
		{
			// FileMode.Create overwrites an existing file, and using closes it even if Store
			// throws.
			using(FileStream message = new FileStream(fileName, FileMode.Create))
				Store(message);
		}

		public void Store(Stream destination)
		{
		}

		public byte ToArray()
		{
			return 0;
		}

		public override string ToString()
		{
			return "";
		}

		public void Write(byte[] buffer)
		{
			Write(buffer, 0, buffer.Length);
		}

		public override void Write(byte[] buffer, int offset, int count)
		{
		}
	}
}
