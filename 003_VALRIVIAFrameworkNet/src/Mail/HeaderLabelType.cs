using VALRIVIA.Framework.Attribute;

namespace VALRIVIA.Framework.Net.Mail
{
	/// <summary>
	/// Header fields of a message; each member's <see cref="ValueAttribute"/> holds the label as
	/// it starts a header line.
	/// </summary>
	public enum HeaderLabelType
	{
		[Value("From:")]
		From,
		[Value("To:")]
		To,
		[Value("Cc:")]
		Cc,
		[Value("Bcc:")]
		Bcc,
		[Value("Reply-To:")]
		ReplyTo,
		[Value("Return-Path:")]
		ReturnPath,
		[Value("Return-Receipt-To:")]
		ReturnReceiptTo,
		[Value("Subject:")]
		Subject,
		[Value("Date:")]
		Date,
		[Value("X-Mailer:")]
		Mailer,
		[Value("X-Priority:")]
		Priority,
		[Value("MIME-Version:")]
		MimeVersion,
		[Value("Content-Type:")]
		ContentType,
		[Value("Content-Transfer-Encoding:")]
		ContentTransferEncoding,
	}
}
