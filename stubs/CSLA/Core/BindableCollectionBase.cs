// Stand-in for CSLA.Core.BindableCollectionBase (1.x-style CSLA), written from its callers:
// a CollectionBase that grids bind through IBindingList and that raises ListChanged as its List changes.
using System;
using System.Collections;
using System.ComponentModel;

namespace CSLA.Core
{
    [Serializable()]
    public abstract class BindableCollectionBase : CollectionBase, IBindingList
    {
        [NonSerialized()]
        private ListChangedEventHandler mListChanged;

        protected bool AllowNew;
        protected bool AllowEdit;
        protected bool AllowRemove;
        protected bool AllowSort;
        protected bool AllowFind;

        public event ListChangedEventHandler ListChanged
        {
            add { mListChanged = (ListChangedEventHandler)Delegate.Combine(mListChanged, value); }
            remove { mListChanged = (ListChangedEventHandler)Delegate.Remove(mListChanged, value); }
        }

        protected virtual void OnListChanged(ListChangedEventArgs e)
        {
            if (mListChanged != null) mListChanged(this, e);
        }

        /// <summary>Makes the new item for a bound grid's add row; lists that allow new items override it.</summary>
        protected virtual object OnAddNew() { return null; }

        protected override void OnInsertComplete(int index, object value)
        {
            OnListChanged(new ListChangedEventArgs(ListChangedType.ItemAdded, index));
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            OnListChanged(new ListChangedEventArgs(ListChangedType.ItemDeleted, index));
        }

        protected override void OnClearComplete()
        {
            OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, 0));
        }

        protected override void OnSetComplete(int index, object oldValue, object newValue)
        {
            OnListChanged(new ListChangedEventArgs(ListChangedType.ItemChanged, index));
        }

        #region IBindingList
        bool IBindingList.AllowNew { get { return AllowNew; } }
        bool IBindingList.AllowEdit { get { return AllowEdit; } }
        bool IBindingList.AllowRemove { get { return AllowRemove; } }
        bool IBindingList.SupportsChangeNotification { get { return true; } }
        bool IBindingList.SupportsSearching { get { return AllowFind; } }
        bool IBindingList.SupportsSorting { get { return false; } }
        bool IBindingList.IsSorted { get { return false; } }
        PropertyDescriptor IBindingList.SortProperty { get { return null; } }
        ListSortDirection IBindingList.SortDirection { get { return ListSortDirection.Ascending; } }

        object IBindingList.AddNew()
        {
            if (!AllowNew) throw new NotSupportedException("This list does not allow new items");
            return OnAddNew();
        }

        void IBindingList.AddIndex(PropertyDescriptor property) { }
        void IBindingList.RemoveIndex(PropertyDescriptor property) { }

        void IBindingList.ApplySort(PropertyDescriptor property, ListSortDirection direction)
        {
            throw new NotSupportedException("This list does not sort");
        }

        void IBindingList.RemoveSort()
        {
            throw new NotSupportedException("This list does not sort");
        }

        int IBindingList.Find(PropertyDescriptor property, object key)
        {
            if (!AllowFind) throw new NotSupportedException("This list does not search");
            for (int i = 0; i < InnerList.Count; i++)
            {
                if (object.Equals(property.GetValue(InnerList[i]), key)) return i;
            }
            return -1;
        }
        #endregion
    }

    /// <summary>The bindable base of the editable objects: tells listeners when the object becomes dirty.</summary>
    [Serializable()]
    public abstract class BindableBase
    {
        [NonSerialized()]
        private EventHandler mIsDirtyChanged;

        public event EventHandler IsDirtyChanged
        {
            add { mIsDirtyChanged = (EventHandler)Delegate.Combine(mIsDirtyChanged, value); }
            remove { mIsDirtyChanged = (EventHandler)Delegate.Remove(mIsDirtyChanged, value); }
        }

        protected virtual void OnIsDirtyChanged()
        {
            if (mIsDirtyChanged != null) mIsDirtyChanged(this, EventArgs.Empty);
        }
    }
}
