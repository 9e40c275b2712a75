/*
 * ArrayList of attachment streams. Its indexer casts on read, so an item of another type added
 * through the base Add(object) makes it throw InvalidCastException.
 */
using System.Collections;

namespace VALRIVIA.Framework.Net.Mail
{
	public class AttachmentStreams : ArrayList
	{
		public new AttachmentStream this[int index]
		{
			get 
			{
				return (AttachmentStream) base[index]; 
			}
			set
			{
				base[index] = value;
			}
		}

		public AttachmentStreams()
		{
		}

		public int Add(AttachmentStream value)
		{
			return base.Add(value);
		}
	}
}
