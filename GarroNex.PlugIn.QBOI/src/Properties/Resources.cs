// The plug-in's resources (Properties.Resources), written from their callers; the images are not part
// of the shipped sources, so each is a blank placeholder.
using System.Drawing;

namespace GarroNex.PlugIn.QBOI.Properties
{
    internal static class Resources
    {
        internal static Bitmap Link24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static Icon QBI16icon { get { return global::A.NB.QBI16icon; } }
    }
}
