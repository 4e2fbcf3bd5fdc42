// Stand-in for CSLA.ReadOnlyCollectionBase (1.x-style CSLA), written from its callers:
// a bindable list filled by its own DataPortal_Fetch, offering no new, edit or remove to the UI.
using System;
using CSLA.Core;

namespace CSLA
{
    [Serializable()]
    public abstract class ReadOnlyCollectionBase : BindableCollectionBase, ICloneable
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
}
