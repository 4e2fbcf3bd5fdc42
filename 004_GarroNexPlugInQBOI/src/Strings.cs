// The host's line-break constants (GarroNex.Util.Strings) that the plug-in's address code uses;
// the host's CopyableMessageBox comes from the host program (001), as in plug-ins 002 and 003.
namespace GarroNex.Util
{
    /// <summary>The host's line-break constants.</summary>
    internal static class Strings
    {
        internal const string crlf = "\r\n";
        internal const string _linebreak_ = "\n";
    }
}
