// The plug-in's own pictures, as blank placeholders: the original images are not part of the
// shipped sources, so each entry is an empty image (or icon) of the size its name gives.
namespace GarroNex.PlugIn.PTI.Properties
{
    internal class Resources
    {
        internal static System.Drawing.Icon PTI16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Link24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
    }
}
