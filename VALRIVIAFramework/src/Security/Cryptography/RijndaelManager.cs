/*
 * Encrypts or decrypts a whole byte array in one step with Rijndael, both directions going through
 * one Transform routine that builds the key and IV from the passphrase alone, so Decrypt with the
 * same passphrase reverses Encrypt.
 */
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace VALRIVIA.Framework.Security.Cryptography
{
	/// <summary>
	/// パスフレーズから作った鍵と IV で、データを Rijndael（AES）で暗号化および復号します。
	/// </summary>
	public class RijndaelManager
	{
		/// <summary>
		/// データを暗号化してストリームに書き込みます。
		/// </summary>
		public void Encrypt(Stream output, byte[] input, string passphrase)
		{
			Transform(output, input, passphrase, true);
		}

		/// <summary>
		/// <see cref="Encrypt"/> で暗号化したデータを復号してストリームに書き込みます。
		/// </summary>
		public void Decrypt(Stream output, byte[] input, string passphrase)
		{
			Transform(output, input, passphrase, false);
		}

		private static void Transform(Stream output, byte[] input, string passphrase, bool encrypt)
		{
			byte[] phrase = Encoding.UTF8.GetBytes(passphrase);
			using (var rijndael = new RijndaelManaged())
			{
				// The 32-byte SHA-256 hash is used as a 256-bit key and the 16-byte MD5 hash fills
				// the 128-bit block IV.
				rijndael.Key = SHA256.Create().ComputeHash(phrase);
				rijndael.IV = MD5.Create().ComputeHash(phrase);
				using (ICryptoTransform transform = encrypt ? rijndael.CreateEncryptor() : rijndael.CreateDecryptor())
				{
					byte[] result = transform.TransformFinalBlock(input, 0, input.Length);
					output.Write(result, 0, result.Length);
				}
			}
		}
	}
}
