/*
 * Wraps a content stream as an attachment with a file name. The path and FileStream constructors
 * open or take a file, name the attachment by FileStream.Name and choose uuencode. The wrapped
 * stream is closed when this one is disposed.
 */
using System.IO;

namespace VALRIVIA.Framework.Net.Mail
{
	public class AttachmentStream : CodingStream
	{
		private string _fileName;
		public string FileName
		{
			get { return _fileName; }
		}

		public Stream Content
		{
			get { return this; }
		}

		public AttachmentStream(string fileName)
			: this(new FileStream(fileName, FileMode.Open, FileAccess.Read))
		{
		}

		public AttachmentStream(FileStream content)
			: this(content, content.Name, ContentEncoding.Uuencode)
		{
		}

		public AttachmentStream(Stream content, string fileName, ContentEncoding encoding)
			: base(content, encoding)
		{
			_fileName = fileName;
		}
	}
}
