// Accessor for the plug-in's hidden strings (A.HB.A(n)). The encoded string table is not part of
// the shipped sources, so nothing is read or decoded: each call answers a placeholder made from
// its number alone, e.g. "[930]", which keeps two different hidden strings apart.
namespace A
{
    internal class HB
    {
        internal static string A(int n)
        {
            return "[" + n + "]";
        }
    }
}
