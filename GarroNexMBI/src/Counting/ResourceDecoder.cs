/*
 * Decodes an embedded resource into plain bytes. A leading flag byte says whether the rest is
 * DES-encrypted (bit 1) and Deflate-compressed (bit 2), and decryption runs before decompression.
 * StringTable loads its data through this method.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Security.Cryptography;

namespace Counting {
internal class ResourceDecoder {

  internal static byte[] DecodeResource(Stream stream)
  {
    byte flags = (byte)stream.ReadByte();
    // Sizing from stream.Length needs a seekable stream, and the flag byte already read is left
    // out.
    byte[] data = new byte[stream.Length - 1L];
    stream.Read(data, 0, data.Length);

    //Encrypted
    if ((flags & 1) != 0)
    {
      DESCryptoServiceProvider des = new DESCryptoServiceProvider();
      byte[] iv = new byte[8];
      // Encrypted layout: bytes 0-7 are the IV, bytes 8-15 are the key, and the ciphertext starts
      // at 16.
      Buffer.BlockCopy(data, 0, iv, 0, 8);
      des.IV = iv;
      byte[] key = new byte[8];
      Buffer.BlockCopy(data, 8, key, 0, 8);
      bool allZero = true;
      foreach (byte b in key)
      {
        if (b != 0)
        {
          allZero = false;
          break;
        }
      }
      if (allZero)
      {
        key = Assembly.GetExecutingAssembly().GetName().GetPublicKeyToken();
      }
      des.Key = key;
      // With 100 data bytes, the 84 bytes from offset 16 are decrypted and replace data.
      data = des.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16);
    }

    //Compressed
    if ((flags & 2) != 0)
    {
      // If decompression throws, data keeps its decrypted but still compressed bytes.
      try
      {
        MemoryStream input = new MemoryStream(data);
        DeflateStream deflate = new DeflateStream(input, CompressionMode.Decompress);
        MemoryStream output = new MemoryStream((int)input.Length * 2);
        int size = 1000;
        byte[] buffer = new byte[size];
        int read;
        do
        {
          read = deflate.Read(buffer, 0, size);
          if (read > 0) output.Write(buffer, 0, read);
        } while (read >= size);
        data = output.ToArray();
      }
      catch (Exception)
      {
      }
    }
    return data;
  }
}
}
