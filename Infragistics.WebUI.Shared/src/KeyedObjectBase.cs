/*
 * Gives an object a string key and remembers one owning collection. The collection calls the
 * explicit interface methods when it adds or removes the object, and those forward to the
 * protected virtual handlers so subclasses can override them. A handler only sets an owner when
 * none is set, and only clears it when the collection passed in is the current owner, so an object
 * held by several collections keeps its first owner until that one lets it go.
 */
using System;
using System.ComponentModel;

namespace Infragistics.WebUI.Shared
{
    public abstract class KeyedObjectBase : IKeyedObject
    {
        private string key;
        private KeyedObjectCollectionBase primaryCollection;

        public KeyedObjectBase()
        {
        }

        public KeyedObjectBase(string key)
        {
            this.key = key;
        }

        public virtual string Key
        {
            get
            {
                return this.key;
            }
            set
            {
                // The field is written only when the new value differs from the current key under
                // ordinal Equals. Assigning an equal string, or null over null, leaves it
                // untouched.
                if (this.Key == null && value != null || this.Key != null && !this.Key.Equals(value))
                {
                    this.key = value;
                }
            }
        }


        #region ShouldSerialize/Reset Methods

        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public virtual bool ShouldSerializeKey()
        {
            // Reads through the virtual Key so that an override decides what gets serialized. A
            // null or empty key is not serialized, because "" and null both fail this test.
            string key = this.Key;
            return key != null && key.Length > 0;
        }

        public virtual void ResetKey()
        {
            this.Key = null;
        }

        #endregion
        #region Protected

        #region KeyedObjectBase

        protected internal KeyedObjectCollectionBase PrimaryCollection
        {
            get
            {
                return this.primaryCollection;
            }
            set
            {
                this.primaryCollection = value;
            }
        }

        protected virtual void OnRemovedFromCollection(KeyedObjectCollectionBase primaryCollection)
        {
            // Reference comparison: removal from a collection other than the recorded owner leaves
            // the owner in place.
            if (this.primaryCollection == primaryCollection)
            {
                this.primaryCollection = null;
            }
        }

        protected virtual void OnAddedToCollection(KeyedObjectCollectionBase primaryCollection)
        {
            // The first collection wins, and later adds to other collections do not replace it.
            if (this.primaryCollection == null)
            {
                this.primaryCollection = primaryCollection;
            }
        }
        #endregion // KeyedObjectBase

        #endregion // Protected
        #region IKeyedObject Members

        #region OnAddedToCollection

        void IKeyedObject.OnAddedToCollection(KeyedObjectCollectionBase primaryCollection)
        {
            OnAddedToCollection(primaryCollection);
        }

        #endregion // OnAddedToCollection

        #region OnRemovedFromCollection
        void IKeyedObject.OnRemovedFromCollection(KeyedObjectCollectionBase primaryCollection)
        {
            OnRemovedFromCollection(primaryCollection);
        }
        #endregion // OnRemovedFromCollection

        #endregion // IKeyedObject Members
    }
}
