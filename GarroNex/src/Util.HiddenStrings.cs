// Hidden-string accessor Util.A.L(s). The encoded strings are not part of the shipped sources, so
// nothing is decoded: each call answers the string it is given.
namespace GarroNex
{
    public partial class Util
    {
        internal class A
        {
            internal static string L(string s)
            {
                return s;
            }
        }
    }
}
