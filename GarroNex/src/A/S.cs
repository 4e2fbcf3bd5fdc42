// Hidden-string accessor A.S, as its caller uses it: new A.S(form).A(A.S.R.B). Nothing is read or
// decoded; the call answers a placeholder made from its argument alone.
namespace A
{
    internal class S
    {
        internal enum R
        {
            A,
            B
        }

        private readonly object _owner;

        internal S(object owner)
        {
            _owner = owner;
        }

        internal string A(R r)
        {
            return "[" + r + "]";
        }
    }
}
