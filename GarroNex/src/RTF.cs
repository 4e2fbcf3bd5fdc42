using System;
using System.Drawing;
namespace GarroNex
{
   /**
   * Underline Style
   * @this is_a_enum
   */
      public enum UnderlineStyle : int
   {
      /* no underline */ None = 0x00,
      /* normal */ Normal = 0x01,
      /* one(1) time for each word */ Word = 0x02,
      /* two(2) line underline */ Double = 0x03,
      /* dot underline */ Dotted = 0x04,
      /* dash underline */ Dash = 0x05,
      /* dot dash underline */ DashDot = 0x06,
      /* dot dot dash underline */ DashDotDot = 0x07,
      /* wave line underline */ Wave = 0x08,
      /* thick underline */ Thick = 0x09,
      /* hairline underline */ HairLine = 0x0A,
      /* double wave line underline */ DoubleWave = 0x0B,
      /* heavy weight wave line underline */ HeavyWave = 0x0C,
      /* long dotted underline(for korean) */ LongDash = 0x0D
   };

   /**
   * Underline Color
   * @this is_a_enum
   */
   public enum UnderlineColor : int
   {
      /* black color */ Black = 0x0000,
      /* black color */ None = 0x0000,
      /* blue color */ Blue = 0x0010,
      /* cyan color */ Cyan = 0x0020,
      /* lime green color */ LimeGreen = 0x0030,
      /* magenta color */ Magenta = 0x0040,
      /* red color */ Red = 0x0050,
      /* yellow color */ Yellow = 0x0060,
      /* white color */ White = 0x0070,
      /* dark blue color */ DarkBlue = 0x0080,
      /* dark cyan color */ DarkCyan = 0x0090,
      /* green color */ Green = 0x00A0,
      /* dark magenta color */ DarkMagenta = 0x00B0,
      /* brown color */ Brown = 0x00C0,
      /* dark olive green color */ OliveGreen = 0x00D0,
      /* dark gray color */ DarkGray = 0x00E0,
      /* gray color */ Gray = 0x00F0
   };

   /**
   * Rtf Color Value
   * @this is_a_enum
   */
   public enum RtfColor : int
   {
      /* black color */ Black = 0x0000,
      /* maroon color */ Maroon = 0x0001,
      /* green color */ Green = 0x0002,
      /* olive color */ Olive = 0x0003,
      /* navy color */ Navy = 0x0004,
      /* purple color */ Purple = 0x0005,
      /* teal color */ Teal = 0x0006,
      /* gray color */ Gray = 0x0007,
      /* silver color */ Silver = 0x0008,
      /* red color */ Red = 0x0009,
      /* lime color */ Lime = 0x000A,
      /* yellow color */ Yellow = 0x000B,
      /* blue color */ Blue = 0x000C,
      /* fuchsia color */ Fuchsia = 0x000D,
      /* aqua color */ Aqua = 0x000E,
      /* white color */ White = 0x000F
   };
}
