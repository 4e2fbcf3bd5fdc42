// Hidden-string and icon accessors of the plug-in (A.QB.A(n), A.NB), written from their callers. The
// encoded strings and images are not part of the shipped sources: nothing is decoded, each string is a
// placeholder made from its number and each icon a blank placeholder.
using System.Drawing;

namespace A
{
    internal static class QB
    {
        internal static string A(int n)
        {
            return "[" + n.ToString() + "]";
        }
    }

    internal static class NB
    {
        internal static Image QBI16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static Image QBI32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static Icon QBI16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
    }
}
