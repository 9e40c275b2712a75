namespace VALRIVIA.Framework.Net.Mail
{
	/// <summary>
	/// Transfer encoding of a message part or attachment.
	/// </summary>
	public enum ContentEncoding
	{
		/// <summary>7-bit text.</summary>
		SevenBit = 0,
		/// <summary>Base64 (RFC 2045).</summary>
		Base64,
		/// <summary>Uuencode, for attachments of non-MIME messages.</summary>
		Uuencode,
	}
}
