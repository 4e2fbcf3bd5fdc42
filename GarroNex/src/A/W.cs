// Accessor for the program's hidden strings (A.W.A(n)). The encoded string table is not part of
// the shipped sources, so nothing is read or decoded: each call answers a placeholder made from
// its number alone, e.g. "[55499]", which keeps two different hidden strings apart.
namespace A
{
    internal class W
    {
        internal static string A(int n)
        {
            return "[" + n + "]";
        }
    }
}
