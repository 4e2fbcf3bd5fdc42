// The host's line-break constants (GarroNex.Util.Strings) that the plug-in's address code uses;
// the host's CopyableMessageBox comes from the host program (GarroNex), as in plug-ins GarroNex.PlugIn.PTI and GarroNex.PlugIn.QBI.
namespace GarroNex.Util
{
    /// <summary>The host's line-break constants.</summary>
    internal static class Strings
    {
        internal const string crlf = "\r\n";
        internal const string _linebreak_ = "\n";
    }
}
