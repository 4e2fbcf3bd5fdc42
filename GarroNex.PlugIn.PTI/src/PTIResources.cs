// The plug-in's own pictures, as blank placeholders: the original images are not part of the
// shipped sources, so each entry is an empty image of the size its name gives.
namespace GarroNex.PlugIn.PTI
{
    internal class PTIResources
    {
        internal static System.Drawing.Bitmap PTI16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap PTI32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
    }
}
