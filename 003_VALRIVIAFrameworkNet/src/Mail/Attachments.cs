/*
 * ArrayList of attachments whose indexer is read-only and casts each item to AttachmentStream. An
 * item of another type makes reads throw InvalidCastException.
 */
using System.Collections;
using System.IO;

namespace VALRIVIA.Framework.Net.Mail
{
	public class Attachments : ArrayList
	{
		public new AttachmentStream this[int index]
		{
			get { return (AttachmentStream)base[index]; }
		}

		public int Add(MimeAttachmentStream attachment)
		{
			return 0;
		}

		public int Add(string fileName)
		{
			return 0;
		}

		public int Add(Stream attachment, string fileName)
		{
			return 0;
		}
	}
}
