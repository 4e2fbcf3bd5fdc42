// Stand-in for CSLA.BusinessCollectionBase (1.x-style CSLA), written from its callers: an editable
// collection of child BusinessBase objects; removed children wait in deletedList until the list's
// own DataPortal_Update deletes them; edits cascade to the children for n-level undo.
using System;
using System.Collections;
using CSLA.Core;

namespace CSLA
{
    [Serializable()]
    public abstract class BusinessCollectionBase : BindableCollectionBase, IUndoableObject, ICloneable
    {
        /// <summary>Children removed from the list, kept so that the update deletes them.</summary>
        [Serializable()]
        public class DeletedCollection : CollectionBase
        {
            public BusinessBase this[int index] { get { return (BusinessBase)List[index]; } }
            public void Add(BusinessBase child) { List.Add(child); }
            public void Remove(BusinessBase child) { List.Remove(child); }
            public bool Contains(BusinessBase child) { return List.Contains(child); }
        }

        protected DeletedCollection deletedList = new DeletedCollection();

        private bool mIsChild;
        private int mEditLevel;

        #region State

        public bool IsChild { get { return mIsChild; } }

        protected void MarkAsChild() { mIsChild = true; }

        /// <summary>True when a child is dirty or waits to be deleted.</summary>
        public virtual bool IsDirty
        {
            get
            {
                if (deletedList.Count > 0) return true;
                foreach (BusinessBase child in List)
                {
                    if (child.IsDirty) return true;
                }
                return false;
            }
        }

        public virtual bool IsValid
        {
            get
            {
                foreach (BusinessBase child in List)
                {
                    if (!child.IsValid) return false;
                }
                return true;
            }
        }

        public virtual bool IsSavable { get { return IsDirty && IsValid; } }

        public bool Contains(BusinessBase item) { return List.Contains(item); }

        public bool ContainsDeleted(BusinessBase item) { return deletedList.Contains(item); }

        /// <summary>The id of the user logged in on this thread.</summary>
        public Guid CurrentUserID { get { return CSLA.Security.BusinessPrincipal.CurrentID; } }

        #endregion

        #region Insert and remove

        protected override void OnInsert(int index, object value)
        {
            BusinessBase child = value as BusinessBase;
            if (child != null) child.EditLevelAdded = mEditLevel;
            base.OnInsert(index, value);
        }

        protected override void OnRemove(int index, object value)
        {
            BusinessBase child = value as BusinessBase;
            if (child != null)
            {
                child.DeleteChild();
                deletedList.Add(child);
            }
            base.OnRemove(index, value);
        }

        protected override void OnClear()
        {
            foreach (object value in InnerList)
            {
                BusinessBase child = value as BusinessBase;
                if (child != null)
                {
                    child.DeleteChild();
                    deletedList.Add(child);
                }
            }
            base.OnClear();
        }

        #endregion

        #region Edit

        public void BeginEdit()
        {
            if (IsChild) throw new NotSupportedException("BeginEdit is not valid on a child collection");
            CopyState();
        }

        public void CancelEdit()
        {
            if (IsChild) throw new NotSupportedException("CancelEdit is not valid on a child collection");
            UndoChanges();
        }

        public void ApplyEdit()
        {
            if (IsChild) throw new NotSupportedException("ApplyEdit is not valid on a child collection");
            AcceptChanges();
        }

        void IUndoableObject.CopyState() { CopyState(); }
        void IUndoableObject.UndoChanges() { UndoChanges(); }
        void IUndoableObject.AcceptChanges() { AcceptChanges(); }

        protected internal void CopyState()
        {
            mEditLevel++;
            foreach (BusinessBase child in InnerList) child.CopyState();
            foreach (BusinessBase child in deletedList) child.CopyState();
        }

        protected internal void UndoChanges()
        {
            if (mEditLevel == 0) return;
            mEditLevel--;
            for (int i = InnerList.Count - 1; i >= 0; i--)
            {
                BusinessBase child = (BusinessBase)InnerList[i];
                child.UndoChanges();
                // a child added during the undone edit goes away
                if (child.EditLevelAdded > mEditLevel) InnerList.RemoveAt(i);
            }
            for (int i = deletedList.Count - 1; i >= 0; i--)
            {
                BusinessBase child = deletedList[i];
                child.UndoChanges();
                if (child.EditLevelAdded > mEditLevel)
                    deletedList.Remove(child);      // added and removed during the undone edit
                else if (!child.IsDeleted)
                {
                    deletedList.Remove(child);      // removed during the undone edit: it comes back
                    InnerList.Add(child);
                }
            }
            OnListChanged(new System.ComponentModel.ListChangedEventArgs(System.ComponentModel.ListChangedType.Reset, 0));
        }

        protected internal void AcceptChanges()
        {
            if (mEditLevel == 0) return;
            mEditLevel--;
            foreach (BusinessBase child in InnerList)
            {
                child.AcceptChanges();
                if (child.EditLevelAdded > mEditLevel) child.EditLevelAdded = mEditLevel;
            }
            for (int i = deletedList.Count - 1; i >= 0; i--)
            {
                BusinessBase child = deletedList[i];
                child.AcceptChanges();
                if (child.EditLevelAdded > mEditLevel) child.EditLevelAdded = mEditLevel;
            }
        }

        #endregion

        #region Save

        /// <summary>Saves a dirty root collection through the DataPortal and returns the saved list.</summary>
        public virtual BusinessCollectionBase Save()
        {
            if (IsChild) throw new NotSupportedException("Can not directly save a child list");
            if (mEditLevel > 0) throw new Exception("List is still being edited and can not be saved");
            if (!IsValid) throw new Exception("List is not valid and can not be saved");
            if (IsDirty) return (BusinessCollectionBase)DataPortal.Update(this);
            return this;
        }

        public virtual object Clone()
        {
            return ObjectCloner.Clone(this);
        }

        #endregion

        #region Data access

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

        #endregion
    }
}
