/*
 * Turns a stream into bytes: its first byte is a flag set where bit 1 selects DES decryption and
 * bit 2 selects Deflate decompression, applied in that order, and any unflagged step is skipped.
 */
using System;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Resources;
using System.Windows.Forms;

namespace A
{
	internal class V
	{
		public V() {}

		internal static byte[] A(Stream source)
		{
			// After the flag byte come an 8-byte IV, an 8-byte key, then ciphertext from offset
			// 16.
			byte flags = (byte)source.ReadByte();
			byte[] data = new byte[source.Length - 1];
			int bytesRead = source.Read(data, 0, data.Length);

			if((flags & 1) != 0)
			{
				DESCryptoServiceProvider des = new DESCryptoServiceProvider();
				byte[] iv = new byte[8];
				Buffer.BlockCopy(data, 0, iv, 0, 8);
				des.IV = iv;

				byte[] key = new byte[8];
				Buffer.BlockCopy(data, 8, key, 0, 8);

				bool keyIsEmpty = true;

				foreach(byte b in key)
				{
					if(b != 0)
					{
						keyIsEmpty = false;
						break;
					}
				}

				// When every key byte is zero, the assembly's public key token is used as the key.
				if(keyIsEmpty)
					key = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();

				des.Key = key;
				data = des.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16);
			}

			if((flags & 2) != 0)
			{
				// If inflating throws, data keeps its bytes from before this step.
				try
				{
					MemoryStream input = new MemoryStream(data);
					System.IO.Compression.DeflateStream inflater = new System.IO.Compression.DeflateStream(input, System.IO.Compression.CompressionMode.Decompress);
					MemoryStream output = new MemoryStream((int)input.Length * 2);

					int buffer = 1000;
					byte[] chunk = new byte[buffer];
					int size;

					while(true)
					{
						size = inflater.Read(chunk, 0, buffer);

						if(size > 0)
							output.Write(chunk, 0, size);

						// A short read ends the loop: reads of 1000, 1000, then 437 bytes stop
						// after the third chunk.
						if(size != buffer)
							break;
					}

					data = output.ToArray();
				}
				catch(Exception) {}
			}

			return data;
		}
	}
}
