// The program's image resources, as blank placeholders: the original pictures are not part of
// the shipped sources, so every entry is an empty image (or icon) of the size its name gives.
namespace GarroNex
{
    internal class Resource1
    {
        internal static System.Drawing.Icon ClientNotes16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Delete16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Delete32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon Memo16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap MemoForwarded16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap MemoForwarded32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap MemoRepliedTo16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap MemoRepliedTo32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Print16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Print32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
    }
}
