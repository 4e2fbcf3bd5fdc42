/*
 * Keeps a list of WebObjectBase items and, as an IStateManager, saves them to view state and
 * rebuilds them from it. SaveViewState writes either every item (after SetDirty) as a Pair, or
 * only the items that return state as a Triplet carrying their list positions. LoadViewState tells
 * the two formats apart by the Triplet type. Items are recreated from a type index: an index below
 * the GetObjectTypes count goes to the subclass's CreateObjectType, and a higher one names a
 * custom type by assembly-qualified name that Activator creates. Adds and inserts go through
 * InternalInsert, which calls the OnInsert and OnInsertComplete hooks around the list change.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Web.UI;

namespace Infragistics.WebUI.Shared
{
    /// <summary>
    /// A collection of web objects whose items are saved to and restored from view state.
    /// </summary>
    public abstract class WebObjectsCollectionBase : CollectionBase, IStateManager
    {
        /// <summary>
        /// Set only by SetDirty. Once it is true, every later save writes the full format.
        /// </summary>
        private bool _saveAll;
        /// <summary>
        /// Set by TrackViewState and read by InternalInsert through IsTrackingViewState.
        /// </summary>
        private bool _tracking;
        private object owner;
        private bool enableViewState = true;

        /// <summary>
        /// Creates an item of the object type at the given index of the known object types.
        /// </summary>
        public abstract WebObjectBase CreateObjectType(int index);

        protected WebObjectsCollectionBase()
        {
        }

        protected WebObjectsCollectionBase(object owner)
        {
            this.owner = owner;
        }

        protected object Owner
        {
            get { return this.owner; }
            set { this.owner = value; }
        }

        public virtual WebObjectBase GetItem(int index)
        {
            return (WebObjectBase)this.List[index];
        }

        /// <summary>
        /// Returns zero when GetObjectTypes returns null, as the default does, which makes every
        /// item's type a custom type saved by name.
        /// </summary>
        private int GetObjectTypeCount()
        {
            Type[] types = this.GetObjectTypes();

            if (types == null)
                return 0;

            return types.Length;
        }

        protected virtual Type[] GetObjectTypes()
        {
            return null;
        }

        public void SetDirty()
        {
            this._saveAll = true;
        }

        public virtual bool IsReadOnly
        {
            get { return false; }
        }

        public virtual int IndexOf(WebObjectBase webObject)
        {
            return this.List.IndexOf(webObject);
        }

        public bool Contains(WebObjectBase value)
        {
            return this.List.Contains(value);
        }

        protected int InternalAdd(WebObjectBase webObject)
        {
            return this.InternalInsert(-1, webObject);
        }

        /// <summary>
        /// An index of -1 appends, and any other value inserts at that position. A null item throws
        /// before any hook runs.
        /// </summary>
        protected int InternalInsert(int index, WebObjectBase webObject)
        {
            if (webObject == null)
                throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_16"));

            this.OnInsert(index, webObject);

            // While the collection tracks, a new item starts tracking and goes through
            // SetDirtyObject before it enters the list, so later saves see it as changed.
            if (((IStateManager)this).IsTrackingViewState)
            {
                ((IStateManager)webObject).TrackViewState();
                this.SetDirtyObject(webObject);
            }

            if (index == -1)
                this.List.Add(webObject);
            else
                this.List.Insert(index, webObject);

            webObject.OnAddedToCollection(this);
            this.OnInsertComplete(index, webObject);

            // The index argument is returned unchanged, so an append returns -1.
            return index;
        }

        protected void InternalClear()
        {
            this.List.Clear();
        }

        protected void InternalRemove(WebObjectBase webObject)
        {
            // The item is told it left only after List.Remove succeeds.
            this.List.Remove(webObject);
            webObject.OnRemovedFromCollection(this);
        }

        protected void InternalRemove(int index)
        {
            this.List.RemoveAt(index);
        }

        public virtual void CopyTo(Array array, int index)
        {
            this.List.CopyTo(array, index);
        }

        protected virtual void OnInsert(int index, WebObjectBase value)
        {
        }

        protected virtual void OnInsertComplete(int index, WebObjectBase value)
        {
        }

        protected virtual void OnStateRestored(int index, WebObjectBase value)
        {
        }

        protected virtual void OnValidate(WebObjectBase value)
        {
            if (value == null)
                throw new ArgumentNullException("value");
        }

        protected bool EnableViewState
        {
            get { return this.enableViewState; }
            set { this.enableViewState = value; }
        }

        /// <summary>
        /// Walks every item in list order and calls SetDirtyObject on each before its
        /// SaveViewState. It records each item's type index next to its state, so the load can
        /// rebuild the same types in the same order.
        /// </summary>
        private object SaveAllItemsToViewState()
        {
            if (!this.EnableViewState)
                return null;

            bool hasState = false;
            int count = this.List.Count;
            object[] states = new object[count];
            int[] typeIndexes = new int[count];
            ArrayList customTypeNames = null;
            IDictionary customTypeIndexes = null;
            int knownTypeCount = this.GetObjectTypeCount();

            for (int i = 0; i < count; i++)
            {
                WebObjectBase item = this.List[i] as WebObjectBase;
                this.SetDirtyObject(item);

                states[i] = ((IStateManager)item).SaveViewState();
                if (states[i] != null)
                    hasState = true;

                Type itemType = item.GetType();
                int typeIndex = -1;

                // GetObjectTypes is searched for the exact runtime type, so a subclass of a known
                // type is treated as custom.
                if (knownTypeCount != 0)
                    typeIndex = ((IList)this.GetObjectTypes()).IndexOf(itemType);

                if (typeIndex != -1)
                {
                    typeIndexes[i] = typeIndex;
                }
                else
                {
                    if (customTypeNames == null)
                    {
                        customTypeNames = new ArrayList();
                        customTypeIndexes = new HybridDictionary();
                    }

                    object customIndex = customTypeIndexes[itemType];
                    if (customIndex == null)
                    {
                        customTypeNames.Add(itemType.AssemblyQualifiedName);
                        // Custom indexes continue after the known ones. With two known types, the
                        // first custom type is stored at customTypeNames[0] with index 2 and the
                        // next new type gets 3. The dictionary makes later items of the same type
                        // reuse their index.
                        customIndex = customTypeNames.Count + knownTypeCount - 1;
                        customTypeIndexes[itemType] = customIndex;
                    }

                    typeIndexes[i] = (int)customIndex;
                }
            }

            // When no item returned state, nothing is saved, and a later load leaves the
            // collection as it is.
            if (!hasState)
                return null;

            // When any custom type is present, the shape is Pair(states, Pair(typeIndexes,
            // customTypeNames)).
            if (customTypeNames != null)
                return new Pair(states, new Pair(typeIndexes, customTypeNames));

            // With exactly one known type and no custom type, every index is 0, so the array is
            // dropped, and the loader reads a null array as type 0.
            if (knownTypeCount == 1)
                typeIndexes = null;

            return new Pair(states, typeIndexes);
        }

        /// <summary>
        /// Writes only items whose SaveViewState returns non-null, together with their list
        /// positions, so items without state add nothing. The shape is Triplet(indexes, states,
        /// typeIndexes), and a Pair takes the third slot when a custom type is present.
        /// </summary>
        private object SaveChangedItemsToViewState()
        {
            if (!this.EnableViewState)
                return null;

            bool hasState = false;
            int count = this.List.Count;
            ArrayList indexes = new ArrayList();
            ArrayList states = new ArrayList();
            ArrayList typeIndexes = new ArrayList();
            ArrayList customTypeNames = null;
            IDictionary customTypeIndexes = null;
            int knownTypeCount = this.GetObjectTypeCount();

            for (int i = 0; i < count; i++)
            {
                object item = this.List[i];
                object state = ((IStateManager)item).SaveViewState();

                if (state == null)
                    continue;

                hasState = true;
                indexes.Add(i);
                states.Add(state);

                Type itemType = item.GetType();
                int typeIndex = -1;

                if (knownTypeCount != 0)
                {
                    Type[] knownTypes = this.GetObjectTypes();
                    typeIndex = ((IList)knownTypes).IndexOf(itemType);
                }

                if (typeIndex != -1)
                {
                    typeIndexes.Add(typeIndex);
                }
                else
                {
                    if (customTypeNames == null)
                    {
                        customTypeNames = new ArrayList();
                        customTypeIndexes = new HybridDictionary();
                    }

                    object customIndex = customTypeIndexes[itemType];
                    if (customIndex == null)
                    {
                        customTypeNames.Add(itemType.AssemblyQualifiedName);
                        customIndex = customTypeNames.Count + knownTypeCount - 1;
                        customTypeIndexes[itemType] = customIndex;
                    }

                    typeIndexes.Add(customIndex);
                }
            }

            if (!hasState)
                return null;

            if (customTypeNames != null)
                return new Triplet(indexes, states, new Pair(typeIndexes, customTypeNames));

            if (knownTypeCount == 1)
                typeIndexes = null;

            return new Triplet(indexes, states, typeIndexes);
        }

        private void LoadAllItemsFromViewState(object savedState)
        {
            // This is the full format. The second slot holds either a Pair with custom type names
            // or a plain int[] of type indexes, which is null when there is a single known type.
            // Both branches clear the list and rebuild it from scratch.
            Pair pair = (Pair)savedState;

            if (pair.Second is Pair)
            {
                Pair typeInfo = (Pair)pair.Second;
                object[] states = (object[])pair.First;
                int[] typeIndexes = (int[])typeInfo.First;
                ArrayList customTypeNames = (ArrayList)typeInfo.Second;

                this.Clear();

                for (int i = 0; i < states.Length; i++)
                {
                    WebObjectBase item;

                    if (typeIndexes == null)
                    {
                        item = this.CreateObjectType(0);
                    }
                    else
                    {
                        int typeIndex = typeIndexes[i];

                        // Example: with two known types, index 1 calls CreateObjectType(1), and
                        // index 3 reads customTypeNames[1].
                        if (typeIndex < this.GetObjectTypeCount())
                        {
                            item = this.CreateObjectType(typeIndex);
                        }
                        else
                        {
                            string typeName = (string)customTypeNames[typeIndex - this.GetObjectTypeCount()];
                            Type itemType = Type.GetType(typeName);
                            // The saved type must resolve by name and have a public parameterless
                            // constructor.
                            item = Activator.CreateInstance(itemType) as WebObjectBase;
                        }
                    }

                    ((IStateManager)item).TrackViewState();
                    ((IStateManager)item).LoadViewState(states[i]);

                    // Each item starts tracking and loads its state before InternalAdd appends it,
                    // and OnStateRestored then runs with the value InternalAdd returned.
                    int index = this.InternalAdd(item);
                    this.OnStateRestored(index, item);
                }

                return;
            }

            object[] itemStates = (object[])pair.First;
            int[] itemTypeIndexes = (int[])pair.Second;

            this.Clear();

            for (int i = 0; i < itemStates.Length; i++)
            {
                int typeIndex = 0;
                if (itemTypeIndexes != null)
                    typeIndex = itemTypeIndexes[i];

                WebObjectBase item = this.CreateObjectType(typeIndex);
                ((IStateManager)item).TrackViewState();
                ((IStateManager)item).LoadViewState(itemStates[i]);

                int index = this.InternalAdd(item);
                this.OnStateRestored(index, item);
            }
        }

        /// <summary>
        /// This is the changed-items format. A saved position below Count updates the existing item
        /// in place, and a position at or beyond Count creates a new item and appends it. Example:
        /// with Count 2 and saved positions [0, 2, 3], item 0 is updated, and new items for 2 and 3
        /// are appended at positions 2 and 3. Positions were saved in ascending order, which keeps
        /// the appends in order.
        /// </summary>
        private void LoadChangedItemsFromViewState(object savedState)
        {
            Triplet triplet = (Triplet)savedState;

            if (triplet.Third is Pair)
            {
                Pair typeInfo = (Pair)triplet.Third;
                ArrayList indexes = (ArrayList)triplet.First;
                ArrayList states = (ArrayList)triplet.Second;
                ArrayList typeIndexes = (ArrayList)typeInfo.First;
                ArrayList customTypeNames = (ArrayList)typeInfo.Second;

                for (int i = 0; i < indexes.Count; i++)
                {
                    int itemIndex = (int)indexes[i];

                    if (itemIndex < this.Count)
                    {
                        ((IStateManager)this.List[itemIndex]).LoadViewState(states[i]);
                        continue;
                    }

                    WebObjectBase item;

                    if (typeIndexes == null)
                    {
                        item = this.CreateObjectType(0);
                    }
                    else
                    {
                        int typeIndex = (int)typeIndexes[i];

                        if (typeIndex < this.GetObjectTypeCount())
                        {
                            item = this.CreateObjectType(typeIndex);
                        }
                        else
                        {
                            string typeName = (string)customTypeNames[typeIndex - this.GetObjectTypeCount()];
                            Type itemType = Type.GetType(typeName);
                            item = Activator.CreateInstance(itemType) as WebObjectBase;
                        }
                    }

                    ((IStateManager)item).TrackViewState();
                    ((IStateManager)item).LoadViewState(states[i]);

                    int index = this.InternalAdd(item);
                    this.OnStateRestored(index, item);
                }

                return;
            }

            // This branch has no custom types, so every new item comes from CreateObjectType, and
            // a null type list means index 0.
            ArrayList changedIndexes = (ArrayList)triplet.First;
            ArrayList changedStates = (ArrayList)triplet.Second;
            ArrayList changedTypeIndexes = (ArrayList)triplet.Third;

            for (int i = 0; i < changedIndexes.Count; i++)
            {
                int itemIndex = (int)changedIndexes[i];

                if (itemIndex < this.Count)
                {
                    ((IStateManager)this.List[itemIndex]).LoadViewState(changedStates[i]);
                }
                else
                {
                    int typeIndex = 0;
                    if (changedTypeIndexes != null)
                        typeIndex = (int)changedTypeIndexes[i];

                    WebObjectBase item = this.CreateObjectType(typeIndex);
                    ((IStateManager)item).TrackViewState();
                    ((IStateManager)item).LoadViewState(changedStates[i]);

                    int index = this.InternalAdd(item);
                    this.OnStateRestored(index, item);
                }
            }
        }

        protected virtual void SetDirtyObject(WebObjectBase webObject)
        {
            webObject.SetViewStateDirty();
        }

        #region IStateManager Members

        void IStateManager.LoadViewState(object savedState)
        {
            // A null state means nothing was saved, and the collection is left as it is.
            if (savedState == null)
                return;

            // A Triplet comes only from SaveChangedItemsToViewState, and any other non-null state
            // is treated as the full-format Pair.
            if (savedState is Triplet)
                this.LoadChangedItemsFromViewState(savedState);
            else
                this.LoadAllItemsFromViewState(savedState);
        }

        object IStateManager.SaveViewState()
        {
            if (!this.EnableViewState)
                return null;

            // After SetDirty, the full format is written on every save, so the load clears and
            // rebuilds the list.
            if (this._saveAll)
                return this.SaveAllItemsToViewState();

            return this.SaveChangedItemsToViewState();
        }

        void IStateManager.TrackViewState()
        {
            // With view state disabled, tracking never starts, so IsTrackingViewState stays false
            // and InternalInsert does not track new items.
            if (!this.EnableViewState)
                return;

            this._tracking = true;

            // Items already in the list start tracking too, and later inserts are tracked by
            // InternalInsert.
            foreach (IStateManager item in this.List)
            {
                item.TrackViewState();
            }
        }

        bool IStateManager.IsTrackingViewState
        {
            get { return this._tracking; }
        }

        #endregion // IStateManager Members
    }
}
