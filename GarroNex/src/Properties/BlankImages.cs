// Blank placeholder images and icons for the program's missing picture resources
// (Properties.Resources, A.B, Resource1, Util.UIImages and the plug-ins' resource manager).
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Resources;

namespace GarroNex
{
    internal static class BlankImages
    {
        /// <summary>A transparent square bitmap of the given size.</summary>
        internal static Bitmap Bitmap(int size)
        {
            return new Bitmap(size, size);
        }

        /// <summary>A transparent square icon of the given size, built as a one-image .ico stream.</summary>
        internal static Icon Icon(int size)
        {
            int pixelBytes = size * size * 4;
            int maskBytes = ((size + 31) / 32) * 4 * size;
            MemoryStream ms = new MemoryStream();
            BinaryWriter w = new BinaryWriter(ms);
            // ICONDIR
            w.Write((short)0); w.Write((short)1); w.Write((short)1);
            // ICONDIRENTRY
            w.Write((byte)size); w.Write((byte)size); w.Write((byte)0); w.Write((byte)0);
            w.Write((short)1); w.Write((short)32);
            w.Write(40 + pixelBytes + maskBytes); w.Write(22);
            // BITMAPINFOHEADER (height counts the colour and the mask parts)
            w.Write(40); w.Write(size); w.Write(size * 2); w.Write((short)1); w.Write((short)32);
            w.Write(0); w.Write(pixelBytes + maskBytes); w.Write(0); w.Write(0); w.Write(0); w.Write(0);
            w.Write(new byte[pixelBytes]);
            byte[] mask = new byte[maskBytes];
            for (int i = 0; i < mask.Length; i++) mask[i] = 0xFF;
            w.Write(mask);
            w.Flush();
            ms.Position = 0;
            return new Icon(ms);
        }

        /// <summary>
        /// Resource manager that answers every object name with a blank image sized from the
        /// name's trailing 16, 24 or 32 (16 otherwise); names ending in "icon" give an icon.
        /// </summary>
        internal class BlankResourceManager : ResourceManager
        {
            public override object GetObject(string name)
            {
                return GetObject(name, null);
            }

            public override object GetObject(string name, CultureInfo culture)
            {
                if (name == null) throw new ArgumentNullException("name");
                bool icon = name.EndsWith("icon", StringComparison.OrdinalIgnoreCase);
                string n = icon ? name.Substring(0, name.Length - 4) : name;
                int size = n.EndsWith("32") ? 32 : n.EndsWith("24") ? 24 : 16;
                if (icon) return Icon(size);
                return Bitmap(size);
            }

            public override string GetString(string name, CultureInfo culture)
            {
                return null;
            }

            public override string GetString(string name)
            {
                return null;
            }
        }
    }
}
