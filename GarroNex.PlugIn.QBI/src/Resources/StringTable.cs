// The plug-in's hidden strings (StringTable.GetString(n)). The encoded table is not part of the
// shipped sources, so nothing is read or decoded: each call answers a placeholder made from its
// number alone, e.g. "[17652]", which keeps two different hidden strings apart.
namespace Resources
{
    internal static class StringTable
    {
        internal static string GetString(int n)
        {
            return "[" + n + "]";
        }
    }
}
