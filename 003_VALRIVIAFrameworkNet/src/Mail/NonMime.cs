/*
 * Holds a non-MIME message body: its text and a list of attachment streams, both null until a
 * caller sets them.
 */
namespace VALRIVIA.Framework.Net.Mail
{
	public class NonMime
	{
		private AttachmentStreams _attachments;
		public AttachmentStreams Attachments
		{
			get { return _attachments; }
			set { _attachments = value; }
		}

		private string _text;
		public string Text
		{
			get { return _text; }
			set { _text = value; }
		}

		public NonMime()
		{
		}
	}
}
