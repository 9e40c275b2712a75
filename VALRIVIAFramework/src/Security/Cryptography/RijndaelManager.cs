using System;
using System.IO;
using System.Security.Cryptography;

namespace VALRIVIA.Framework.Security.Cryptography
{
	/// <summary>
	/// パスフレーズから作った鍵で、データを Rijndael（AES、256 ビット鍵、CBC、PKCS7）で暗号化および復号します。
	/// </summary>
	/// <remarks>
	/// The encrypted form is: salt (16 bytes), IV (16 bytes), cipher text, HMAC-SHA256 (32 bytes) of
	/// everything before it. The cipher key and the HMAC key come from the pass phrase and the salt
	/// through PBKDF2 (RFC 2898), so each encryption of the same data differs, and a wrong pass
	/// phrase or altered data is refused before anything is decrypted.
	/// </remarks>
	public class RijndaelManager
	{
		private const int SaltSize = 16;
		private const int BlockSize = 16;
		private const int KeySize = 32;
		private const int MacSize = 32;
		private const int Iterations = 10000;

		/// <summary>
		/// データを暗号化してストリームに書き込みます。
		/// </summary>
		/// <param name="output">暗号化したデータを書き込むストリーム（閉じられません）</param>
		/// <param name="input">暗号化するデータ</param>
		/// <param name="passphrase">パスフレーズ</param>
		public void Encrypt(Stream output, byte[] input, string passphrase)
		{
			if (output == null) throw new ArgumentNullException("output");
			if (input == null) throw new ArgumentNullException("input");
			if (passphrase == null) throw new ArgumentNullException("passphrase");

			byte[] salt = new byte[SaltSize];
			using (var random = new RNGCryptoServiceProvider())
			{
				random.GetBytes(salt);
			}

			byte[] key;
			byte[] macKey;
			DeriveKeys(passphrase, salt, out key, out macKey);

			using (var rijndael = CreateRijndael(key))
			{
				rijndael.GenerateIV();
				byte[] cipher;
				using (ICryptoTransform encryptor = rijndael.CreateEncryptor())
				{
					cipher = encryptor.TransformFinalBlock(input, 0, input.Length);
				}

				byte[] body = new byte[SaltSize + BlockSize + cipher.Length];
				Buffer.BlockCopy(salt, 0, body, 0, SaltSize);
				Buffer.BlockCopy(rijndael.IV, 0, body, SaltSize, BlockSize);
				Buffer.BlockCopy(cipher, 0, body, SaltSize + BlockSize, cipher.Length);

				byte[] mac;
				using (var hmac = new HMACSHA256(macKey))
				{
					mac = hmac.ComputeHash(body);
				}
				output.Write(body, 0, body.Length);
				output.Write(mac, 0, mac.Length);
			}
		}

		/// <summary>
		/// <see cref="Encrypt"/> で暗号化したデータを復号してストリームに書き込みます。
		/// </summary>
		/// <param name="output">復号したデータを書き込むストリーム（閉じられません）</param>
		/// <param name="input">暗号化されたデータ</param>
		/// <param name="passphrase">暗号化に使ったパスフレーズ</param>
		/// <exception cref="CryptographicException">パスフレーズが違う場合、またはデータが壊れている場合。ストリームには何も書き込まれません。</exception>
		public void Decrypt(Stream output, byte[] input, string passphrase)
		{
			if (output == null) throw new ArgumentNullException("output");
			if (input == null) throw new ArgumentNullException("input");
			if (passphrase == null) throw new ArgumentNullException("passphrase");

			int cipherLength = input.Length - SaltSize - BlockSize - MacSize;
			if (cipherLength <= 0 || cipherLength % BlockSize != 0)
			{
				throw new CryptographicException("The data is not in the encrypted format.");
			}

			byte[] salt = new byte[SaltSize];
			Buffer.BlockCopy(input, 0, salt, 0, SaltSize);
			byte[] key;
			byte[] macKey;
			DeriveKeys(passphrase, salt, out key, out macKey);

			byte[] expected;
			using (var hmac = new HMACSHA256(macKey))
			{
				expected = hmac.ComputeHash(input, 0, input.Length - MacSize);
			}
			// Compared in constant time, so the comparison tells nothing about the key.
			int difference = 0;
			for (int i = 0; i < MacSize; i++)
			{
				difference |= expected[i] ^ input[input.Length - MacSize + i];
			}
			if (difference != 0)
			{
				throw new CryptographicException("The pass phrase is wrong or the data is damaged.");
			}

			using (var rijndael = CreateRijndael(key))
			{
				byte[] iv = new byte[BlockSize];
				Buffer.BlockCopy(input, SaltSize, iv, 0, BlockSize);
				rijndael.IV = iv;
				using (ICryptoTransform decryptor = rijndael.CreateDecryptor())
				{
					byte[] plain = decryptor.TransformFinalBlock(input, SaltSize + BlockSize, cipherLength);
					output.Write(plain, 0, plain.Length);
				}
			}
		}

		private static RijndaelManaged CreateRijndael(byte[] key)
		{
			return new RijndaelManaged
			{
				BlockSize = BlockSize * 8,
				KeySize = KeySize * 8,
				Mode = CipherMode.CBC,
				Padding = PaddingMode.PKCS7,
				Key = key
			};
		}

		private static void DeriveKeys(string passphrase, byte[] salt, out byte[] key, out byte[] macKey)
		{
			using (var derive = new Rfc2898DeriveBytes(passphrase, salt, Iterations))
			{
				key = derive.GetBytes(KeySize);
				macKey = derive.GetBytes(KeySize);
			}
		}
	}
}
