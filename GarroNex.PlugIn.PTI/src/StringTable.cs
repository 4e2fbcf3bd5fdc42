// Accessor for the plug-in's hidden strings (StringTable.Get(n)). The encoded string table is not
// part of the shipped sources, so nothing is read or decoded: each call answers a placeholder made
// from its number alone, e.g. "[9794]".
namespace GarroNex.PlugIn.PTI
{
    internal class StringTable
    {
        internal static string Get(int n)
        {
            return "[" + n + "]";
        }
    }
}
