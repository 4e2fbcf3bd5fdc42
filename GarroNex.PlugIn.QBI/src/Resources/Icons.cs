// The plug-in's images and icons, as blank placeholders: the original pictures are not part of the
// shipped sources, so every entry is an empty image (or icon) of the size its name gives.
using System.Drawing;

namespace Resources
{
    internal static class Icons
    {
        internal static Bitmap QBI16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static Bitmap QBI32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static Bitmap Link24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static Icon QBI16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
    }
}
