// The program's image resources, as blank placeholders: the original pictures are not part of
// the shipped sources, so every entry is an empty image (or icon) of the size its name gives.
namespace GarroNex
{
    public partial class Util
    {
        /// <summary>
        /// Images come in pairs by size: names ending in 16 ask BlankImages for size 16, and names
        /// ending in 32 ask for size 32. The class holds no fields, so each property read calls
        /// BlankImages again and nothing is cached at this level.
        /// </summary>
        internal class UIImages
        {
            internal static System.Drawing.Bitmap Delete16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap Delete32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
            internal static System.Drawing.Bitmap PartRequest16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap PartRequest32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
            internal static System.Drawing.Bitmap PartRestockList16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap PartRestockList32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
            internal static System.Drawing.Bitmap Print16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap Print32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
            /// <summary>
            /// This is the only member typed as Icon rather than Bitmap, and the only name with no
            /// 32 counterpart, so code that needs a Bitmap cannot use it directly.
            /// </summary>
            internal static System.Drawing.Icon PurchaseOrder16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
            internal static System.Drawing.Bitmap RecordHistory16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap RecordHistory32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
            internal static System.Drawing.Bitmap SaveExit16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap SaveExit32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
            internal static System.Drawing.Bitmap SaveNew16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap SaveNew32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
            /// <summary>
            /// The size comes only from the argument and nothing checks it against the name's
            /// suffix, so a new entry must keep the two in step by hand.
            /// </summary>
            internal static System.Drawing.Bitmap Wiki16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
            internal static System.Drawing.Bitmap Wiki32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        }
    }
}
