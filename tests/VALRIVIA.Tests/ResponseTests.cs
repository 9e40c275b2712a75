/*
 * Checks that Response splits a reply into its leading numeric code and its text without the line
 * break, and gives 0 and empty text when no code leads.
 */
using VALRIVIA.Framework.Net;
using Xunit;

namespace VALRIVIA.Tests
{
	public class ResponseTests
	{
		[Fact]
		public void ParsesCodeAndTextOfAServerReply()
		{
			var response = new Response("550 No such file.\r\n");
			Assert.Equal(550, response.Code);
			Assert.Equal("No such file.", response.Text);

			var bare = new Response("ok");
			Assert.Equal(0, bare.Code);
			Assert.Equal(string.Empty, bare.Text);
		}
	}
}
