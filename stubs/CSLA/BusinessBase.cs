// Stand-in for CSLA.BusinessBase (1.x-style CSLA), written from its callers: an editable business
// object that tracks new/dirty/deleted/child state and its broken rules, undoes edits and saves
// itself through the DataPortal, which runs the object's own DataPortal_* methods.
using System;
using System.ComponentModel;
using CSLA.Core;
using CSLA.Validation;

namespace CSLA
{
    [Serializable()]
    public abstract class BusinessBase : UndoableBase, IEditableObject, ICloneable
    {
        private bool mIsNew = true;
        private bool mIsDeleted;
        private bool mIsDirty = true;
        private bool mIsChild;
        private bool mBindingEdit;
        private int mEditLevelAdded;
        private BrokenRules mBrokenRules = new BrokenRules();

        #region State

        public bool IsNew { get { return mIsNew; } }

        public bool IsDeleted { get { return mIsDeleted; } }

        public virtual bool IsDirty { get { return mIsDirty; } }

        public virtual bool IsValid { get { return mBrokenRules.IsValid; } }

        public virtual bool IsSavable { get { return IsDirty && IsValid; } }

        public bool IsChild { get { return mIsChild; } }

        /// <summary>True while an edit (BeginEdit) is open on the object.</summary>
        public bool IsEditing { get { return EditLevel > 0; } }

        protected void MarkNew()
        {
            mIsNew = true;
            mIsDeleted = false;
            MarkDirty();
        }

        protected void MarkOld()
        {
            mIsNew = false;
            MarkClean();
        }

        protected void MarkDeleted()
        {
            mIsDeleted = true;
            MarkDirty();
        }

        protected void MarkDirty()
        {
            mIsDirty = true;
            OnIsDirtyChanged();
        }

        protected void MarkClean()
        {
            mIsDirty = false;
            OnIsDirtyChanged();
        }

        protected void MarkAsChild()
        {
            mIsChild = true;
        }

        internal int EditLevelAdded
        {
            get { return mEditLevelAdded; }
            set { mEditLevelAdded = value; }
        }

        /// <summary>Called by the parent collection when this child is removed from it.</summary>
        internal void DeleteChild()
        {
            if (!IsChild) throw new NotSupportedException("Can not delete a root object as a child");
            MarkDeleted();
        }

        /// <summary>The id of the user logged in on this thread.</summary>
        public Guid CurrentUserID { get { return CSLA.Security.BusinessPrincipal.CurrentID; } }

        #endregion

        #region Broken rules

        protected BrokenRules BrokenRules { get { return mBrokenRules; } }

        public BrokenRules.RulesCollection GetBrokenRulesCollection() { return mBrokenRules.GetBrokenRules(); }

        public string GetBrokenRulesString() { return mBrokenRules.ToString(); }

        public string BrokenRulesText { get { return mBrokenRules.ToString(); } }

        #endregion

        #region Edit

        public void BeginEdit()
        {
            CopyState();
        }

        public void CancelEdit()
        {
            UndoChanges();
        }

        public void ApplyEdit()
        {
            AcceptChanges();
        }

        internal override object GetBaseState()
        {
            return new object[] { mIsNew, mIsDeleted, mIsDirty, mBrokenRules.Snapshot() };
        }

        internal override void SetBaseState(object state)
        {
            object[] s = (object[])state;
            mIsNew = (bool)s[0];
            mIsDeleted = (bool)s[1];
            mIsDirty = (bool)s[2];
            mBrokenRules.Restore((BrokenRules.Rule[])s[3]);
        }

        void IEditableObject.BeginEdit()
        {
            if (mBindingEdit) return;
            mBindingEdit = true;
            BeginEdit();
        }

        void IEditableObject.CancelEdit()
        {
            if (!mBindingEdit) return;
            mBindingEdit = false;
            CancelEdit();
        }

        void IEditableObject.EndEdit()
        {
            if (!mBindingEdit) return;
            mBindingEdit = false;
            ApplyEdit();
        }

        #endregion

        #region Save and delete

        /// <summary>Marks a root object for deletion at the next Save.</summary>
        public virtual void Delete()
        {
            if (IsChild) throw new NotSupportedException("Can not directly mark a child object for deletion - use its parent collection");
            MarkDeleted();
        }

        /// <summary>Saves a dirty root object through the DataPortal and returns the saved object.</summary>
        public virtual BusinessBase Save()
        {
            if (IsChild) throw new NotSupportedException("Can not directly save a child object");
            if (EditLevel > 0) throw new Exception("Object is still being edited and can not be saved");
            if (!IsValid) throw new Exception("Object is not valid and can not be saved");
            if (IsDirty) return (BusinessBase)DataPortal.Update(this);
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
