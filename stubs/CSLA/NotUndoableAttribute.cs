// Stand-in for CSLA.NotUndoableAttribute (1.x-style CSLA): a field so marked is left out of n-level undo.
using System;

namespace CSLA
{
    [AttributeUsage(AttributeTargets.Field)]
    public sealed class NotUndoableAttribute : Attribute
    {
    }
}
