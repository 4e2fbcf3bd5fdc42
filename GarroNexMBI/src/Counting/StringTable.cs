/*
 * Loads one decoded byte blob from the assembly's own manifest resource once, then serves interned
 * strings stored in it at fixed byte offsets. The pages get their text this way.
 */
using System.IO;
using System.Reflection;
using System.Text;

namespace Counting {
internal class StringTable {
  internal static readonly byte[] StringData;

  static StringTable()
  {
    if (StringData != null) return;
    Assembly assembly = Assembly.GetExecutingAssembly();
    // The resource name is the assembly name written twice.
    Stream stream = assembly.GetManifestResourceStream(assembly.GetName().Name + assembly.GetName().Name);
    StringData = ResourceDecoder.DecodeResource(stream);
  }

  /// <summary>
  /// Reads a length prefix and then that many bytes of UTF-16 text. High bit clear gives a 1-byte
  /// length, bits 10 give a 14-bit length in 2 bytes, and bits 11 give a 30-bit length in 4 bytes.
  /// For example, 0x81 0x02 gives 258 bytes, which is 129 chars.
  /// </summary>
  internal static string GetString(int offset)
  {
    int length = 0;
    if ((StringData[offset] & 0x80) == 0)
    {
      length = StringData[offset];
      offset++;
    }
    else if ((StringData[offset] & 0x40) == 0)
    {
      length = (StringData[offset] & ~0x80) << 8;
      length |= StringData[offset + 1];
      offset += 2;
    }
    else
    {
      length = (StringData[offset] & ~0xC0) << 24;
      length |= StringData[offset + 1] << 16;
      length |= StringData[offset + 2] << 8;
      length |= StringData[offset + 3];
      offset += 4;
    }
    if (length < 1) return string.Empty;
    string text = Encoding.Unicode.GetString(StringData, offset, length);
    return string.Intern(text);
  }
}
}
