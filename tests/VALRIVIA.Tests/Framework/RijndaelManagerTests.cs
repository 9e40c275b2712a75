/*
 * Encrypts a UTF-8 command string and decrypts it again with two separate RijndaelManager
 * instances that share only the pass phrase. The test expects the ciphertext to differ from the
 * input and the decrypted bytes to match it.
 */
using System.IO;
using System.Text;
using VALRIVIA.Framework.Security.Cryptography;
using Xunit;

namespace VALRIVIA.Tests.Framework
{
	public class RijndaelManagerTests
	{
		[Fact]
		public void DecryptsWhatItEncrypted()
		{
			byte[] plain = Encoding.UTF8.GetBytes("<Command><Script>upload</Script></Command>");
			using (var encrypted = new MemoryStream())
			using (var decrypted = new MemoryStream())
			{
				new RijndaelManager().Encrypt(encrypted, plain, "pass phrase");
				Assert.NotEqual(plain, encrypted.ToArray());
				new RijndaelManager().Decrypt(decrypted, encrypted.ToArray(), "pass phrase");
				Assert.Equal(plain, decrypted.ToArray());
			}
		}
	}
}
