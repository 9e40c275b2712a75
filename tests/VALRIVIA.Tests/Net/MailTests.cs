/*
 * Checks MailHeader, which stores whole header lines and finds them by label, and MailAddress,
 * which splits an address into friendly name, user and domain from quoted, bare or bracketed text.
 * The last test only checks that the attachment streams release a file they opened.
 */
using System;
using System.IO;
using VALRIVIA.Framework.Net.Mail;
using Xunit;

namespace VALRIVIA.Tests.Net
{
	/// <summary>
	/// The parts of the mail classes that hold logic: header lines by label and address parsing.
	/// Message streams, parts, attachments and coding streams are empty shells in the first commit.
	/// </summary>
	public class MailTests
	{
		[Fact]
		public void HeaderLinesAreFoundByTheirLabelAndAddressesParsed()
		{
			MailHeader header = new MailHeader();
			header.Add(HeaderLabelType.Subject, "Report\r\n");
			header.Add(HeaderLabelType.ContentTransferEncoding, "base64\r\n");
			// A raw line added without a label is kept and appears in ToString in insertion order.
			header.Add("To: <service@example.com>\r\n");

			Assert.Equal("Subject: Report\r\n", header[HeaderLabelType.Subject]);
			Assert.Equal("Content-Transfer-Encoding: base64\r\n", header[HeaderLabelType.ContentTransferEncoding]);
			// A label never added gives null rather than an exception.
			Assert.Null(header[HeaderLabelType.From]);
			Assert.Equal("Subject: Report\r\nContent-Transfer-Encoding: base64\r\nTo: <service@example.com>\r\n", header.ToString());

			MailAddress address = new MailAddress("\"Service\"service@example.com");
			Assert.Equal(new[] { "Service", "service", "example.com" }, new[] { address.Friendly, address.User, address.Domain });
			// ToString writes the user, not the friendly name, inside the quotes.
			Assert.Equal("\"service\" <service@example.com>", address.ToString());
			// Addresses with different friendly names compare equal when user and domain match.
			Assert.Equal(0, address.CompareTo(new MailAddress("Other", "service", "example.com")));
		}

		[Fact]
		public void PlainAndBracketedAddressesAreParsed()
		{
			MailAddress plain = new MailAddress("service@example.com");
			Assert.Equal(new[] { "", "service", "example.com" }, new[] { plain.Friendly, plain.User, plain.Domain });

			MailAddress bracketed = new MailAddress("\"Service\" <service@example.com>");
			Assert.Equal(new[] { "Service", "service", "example.com" }, new[] { bracketed.Friendly, bracketed.User, bracketed.Domain });
		}

		[Fact]
		public void AnAttachmentFromAFileReleasesTheFileWhenClosed()
		{
			string path = Path.GetTempFileName();
			try
			{
				new AttachmentStream(path).Close();
				new MimeAttachmentStream(path).Close();

				// Opening with FileShare.None throws if either stream still holds the file.
				new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close();
			}
			finally
			{
				File.Delete(path);
			}
		}
	}
}
