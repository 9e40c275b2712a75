using System.IO;
using System.Security.Cryptography;
using System.Text;
using VALRIVIA.Framework.Security.Cryptography;
using Xunit;

namespace VALRIVIA.Tests.Framework
{
	public class RijndaelManagerTests
	{
		private static readonly byte[] Plain = Encoding.UTF8.GetBytes("<Command><Script>upload</Script></Command>");

		private static byte[] Encrypt(string passphrase)
		{
			using (var output = new MemoryStream())
			{
				new RijndaelManager().Encrypt(output, Plain, passphrase);
				return output.ToArray();
			}
		}

		[Fact]
		public void DecryptsWhatItEncrypted()
		{
			byte[] encrypted = Encrypt("pass phrase");
			Assert.NotEqual(Plain, encrypted);
			// A new salt and IV each time, so the same data never encrypts the same way twice.
			Assert.NotEqual(encrypted, Encrypt("pass phrase"));

			using (var decrypted = new MemoryStream())
			{
				new RijndaelManager().Decrypt(decrypted, encrypted, "pass phrase");
				Assert.Equal(Plain, decrypted.ToArray());
			}
		}

		[Fact]
		public void RefusesAWrongPassPhraseOrDamagedData()
		{
			byte[] encrypted = Encrypt("pass phrase");
			using (var decrypted = new MemoryStream())
			{
				Assert.Throws<CryptographicException>(() => new RijndaelManager().Decrypt(decrypted, encrypted, "Pass phrase"));

				encrypted[40] ^= 1;
				Assert.Throws<CryptographicException>(() => new RijndaelManager().Decrypt(decrypted, encrypted, "pass phrase"));

				Assert.Throws<CryptographicException>(() => new RijndaelManager().Decrypt(decrypted, Plain, "pass phrase"));
				Assert.Equal(0, decrypted.Length);
			}
		}
	}
}
