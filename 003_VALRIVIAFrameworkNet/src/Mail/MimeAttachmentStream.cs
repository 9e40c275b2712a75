/*
 * AttachmentStream variant whose constructors default to Base64 and the body name of the default
 * encoding, and all lead to the five-argument one, which passes content, file name and encoding to
 * AttachmentStream. The parameterless and bool constructors wrap a new MemoryStream with an empty
 * name. The path constructors open the file read-only with FileMode.Open, so a missing file throws
 * FileNotFoundException before any state is set.
 */
using System;
using System.IO;
using System.Text;

namespace VALRIVIA.Framework.Net.Mail
{
	public class MimeAttachmentStream : AttachmentStream
	{
		private string _type;
		public string Type
		{
			get { return _type; }
			set { _type = value; }
		}

		public MimeAttachmentStream() : this(true)
		{
		}

		public MimeAttachmentStream(bool useMemoryStream)
			: this(new MemoryStream(), string.Empty, ContentType.None, 
			ContentEncoding.Base64, Encoding.Default.BodyName)
		{
		}

		public MimeAttachmentStream(string fileName)
			: this(fileName, Encoding.Default.BodyName)
		{
		}

		public MimeAttachmentStream(string fileName, string charset)
			: this(new FileStream(fileName, FileMode.Open, FileAccess.Read), 
				fileName, ContentType.None, ContentEncoding.Base64, charset)
		{
		}

		/// <summary>
		/// The attachment is named by FileStream.Name.
		/// </summary>
		public MimeAttachmentStream(FileStream content)
			: this(content, content.Name, ContentType.None, 
				ContentEncoding.Base64, Encoding.Default.BodyName)
		{
		}

		public MimeAttachmentStream(Stream content, string fileName, 
			ContentType type, ContentEncoding encoding, string charset)
			: base(content, fileName, encoding)
		{
		}

		/// <summary>
		/// Reads into the whole buffer through the three-argument Read.
		/// </summary>
		public int Read(byte[] buffer)
		{
			return base.Read(buffer, 0, buffer.Length);
		}
	}
}
