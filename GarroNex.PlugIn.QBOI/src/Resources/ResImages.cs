// Names of the host's button images (Resources.ResImages), written from their callers; the values are
// the keys Util.AyaImage looks up in the host's resource manager.
namespace Resources
{
    internal static class ResImages
    {
        internal const string iCancel = "Cancel";
        internal const string iAccept = "OK";
    }
}
