// Stand-in for CSLA.ReadOnlyBase (1.x-style CSLA, and the generic form the newer files use),
// written from its callers: a read-only object filled by its own DataPortal_Fetch.
using System;

namespace CSLA
{
    [Serializable()]
    public abstract class ReadOnlyBase : ICloneable
    {
        /// <summary>The id of the user logged in on this thread.</summary>
        public Guid CurrentUserID { get { return CSLA.Security.BusinessPrincipal.CurrentID; } }

        public virtual object Clone()
        {
            return ObjectCloner.Clone(this);
        }

        protected virtual void DataPortal_Create(object criteria)
        {
            throw new NotSupportedException("Invalid operation - create not allowed");
        }

        protected virtual void DataPortal_Fetch(object criteria)
        {
            throw new NotSupportedException("Invalid operation - fetch not allowed");
        }

        protected virtual void DataPortal_Update()
        {
            throw new NotSupportedException("Invalid operation - update not allowed");
        }

        protected virtual void DataPortal_Delete(object criteria)
        {
            throw new NotSupportedException("Invalid operation - delete not allowed");
        }
    }

    [Serializable()]
    public abstract class ReadOnlyBase<T> : ReadOnlyBase where T : ReadOnlyBase<T>
    {
        public new T Clone()
        {
            return (T)base.Clone();
        }
    }
}
