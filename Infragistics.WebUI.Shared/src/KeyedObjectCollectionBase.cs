/*
 * Holds keyed objects in a CollectionBase list and finds them by key, ignoring case under the
 * current culture. The protected Internal methods are the add, insert, clear and remove paths.
 * Each one changes the list and tells each affected item that it joined or left, so items can
 * track their primary collection. Key lookups scan the list from the start, so their cost grows
 * with the item count. An owner object can be attached with SetOwner and read back through Owner,
 * and nothing else here uses it.
 */
using System.Collections;
using System;
using System.ComponentModel;
using System.Globalization;

namespace Infragistics.WebUI.Shared
{

    public abstract class KeyedObjectCollectionBase : CollectionBase
    {
        object owner;

        #region Methods

        #region Public



        #region IKeyedObjectCollection Implementation
        public virtual IKeyedObject GetItem(int index)
        {
            return (IKeyedObject)List[index];
        }

        #endregion // IKeyedObjectCollection Implementation

        #region IndexOf

        public virtual int IndexOf(string key)
        {
            // A null or empty key never matches and returns -1 before any scan.
            if (key == null || key.Length < 1)
            {
                return -1;
            }

            for (int i = 0; i < List.Count; i++)
            {
                IKeyedObject item = this.GetItem(i);

                // The first match wins. With items keyed "Row" and "ROW", IndexOf("row") returns
                // 0.
                if (string.Compare(item.Key, key, true, CultureInfo.CurrentCulture) == 0)
                {
                    return i;
                }
            }

            return -1;
        }

		protected virtual IKeyedObject GetItem(string key)
		{
			int index = this.IndexOf(key);
			if (index < 0)
			{
                // Throws ArgumentException when no item has the key, instead of returning null.
                throw new ArgumentException(SR.GetString("LE_V2_Exception_0"), SR.GetString("LE_V2_Exception_1"));
			}
			return (IKeyedObject)List[index];

		}
		#endregion // IndexOf
        #endregion // Public

        #region Internal

        #region Exists
        public bool Exists(string key)
        {
            return (0 <= this.IndexOf(key));
        }
        #endregion // Exists

        #region ValidateKeyDoesNotExist

        public void ValidateKeyDoesNotExist(string key)
        {
            this.ValidateKeyDoesNotExist(key, null);
        }

        public void ValidateKeyDoesNotExist(string key, IKeyedObject ignoreObject)
        {
            int existingIndex = this.IndexOf(key);
            // Passes when no item has the key, or when the first item with that key is
            // ignoreObject itself, so an item can keep or re-case its own key. Example: the item
            // at index 2 has key "A", and ValidateKeyDoesNotExist("a", thatItem) gives
            // existingIndex 2, which equals IndexOf(thatItem), so it returns.
            if (existingIndex < 0 ||
                ignoreObject != null && existingIndex == this.IndexOf(ignoreObject))
            {
                return;
            }
            throw new ArgumentException(SR.GetString("LE_V2_Exception_2"), SR.GetString("LE_V2_Exception_1"));

        }
        #endregion // ValidateKeyDoesNotExist

        #endregion // Internal

        #endregion // Methods

        #region Properties

        #region Protected



        #region All

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public object[] All
        {
            get
            {
                // CreateArray returns an IKeyedObject array sized to Count, so the cast succeeds
                // and CopyTo fills it. An empty collection yields a zero-length array.
                IKeyedObject[] array = this.CreateArray() as IKeyedObject[];

                if (this.Count > 0)
                {
                    this.List.CopyTo(array, 0);
                }

                return array;
            }
            set
            {
                if (this.IsReadOnly)
                {
                    throw new NotSupportedException();
                }

                // Replaces the contents. A null or empty array leaves the collection empty, and a
                // null element throws from InternalAdd after the earlier elements have already
                // been added.
                this.List.Clear();

                if (value != null && value.Length > 0)
                {
                    foreach (IKeyedObject obj in value)
                    {
                        // don't call Add since that will raise an event bypassing parsing of the
                        // collection items
                        this.InternalAdd(obj);
                    }
                }
            }
        }

        #endregion // All


        #region CreateArray

        protected object[] CreateArray()
        {
            return new IKeyedObject[this.Count];
        }

        #endregion // CreateArray

		#endregion // Protected

        #region CopyTo

        public void CopyTo(IKeyedObject[] array, int index)
        {
            this.List.CopyTo(array, index);
        }

        #endregion // CopyTo

        #region Contains

        public bool Contains(IKeyedObject value)
        {
            return this.List.Contains(value);
        }

        #endregion // Contains

        #region IndexOf

        public int IndexOf(IKeyedObject value)
        {
            return this.List.IndexOf(value);
        }

        #endregion // IndexOf

        #region Internal

        #region InternalAdd

        protected int InternalAdd(IKeyedObject obj)
        {
            if (null == obj)
                throw new System.ArgumentNullException(SR.GetString("LE_V2_Exception_3"));

            // The cast requires every item to derive from KeyedObjectBase. The primary collection
            // is assigned directly before the item's own hook runs.
            int retValue = this.List.Add(obj);
            ((KeyedObjectBase)obj).PrimaryCollection = this;
            obj.OnAddedToCollection(this);

            return retValue;
        }

        #endregion // InternalAdd

        #region InternalInsert
        protected void InternalInsert(int index, IKeyedObject value)
        {
            this.List.Insert(index, value);
            ((KeyedObjectBase)value).PrimaryCollection = this;
            value.OnAddedToCollection(this);
        }
        #endregion // InternalInsert

        #region InternalClear
        protected void InternalClear()
        {
            // Each item is notified while GetItem can still reach it, before the list is emptied.
            for (int i = 0; i < this.Count; i++)
            {
                this.GetItem(i).OnRemovedFromCollection(this);
            }

            this.List.Clear();
        }
        #endregion // InternalClear

        #region InternalRemove
        protected void InternalRemove(IKeyedObject value)
        {
            // The item is notified while it is still in the list, then removed.
            value.OnRemovedFromCollection(this);
            this.List.Remove(value);
        }
        #endregion // InternalRemove

        #region InternalRemoveAt
        protected void InternalRemoveAt(int index)
        {
            // GetItem throws for an out-of-range index, before any item is notified.
            this.GetItem(index).OnRemovedFromCollection(this);
            this.List.RemoveAt(index);
        }
        #endregion // InternalRemoveAt

        #endregion // Internal

        #endregion // Properties

        public KeyedObjectCollectionBase()
        {

        }

        public abstract bool IsReadOnly { get; }

        public object Owner
        {
            get
            {
                return this.owner;
            }
        }

        public void SetOwner(object owner)
        {
            this.owner = owner;
        }
    }
}
