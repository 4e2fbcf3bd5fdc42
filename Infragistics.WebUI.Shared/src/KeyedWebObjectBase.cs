using System;
using System.Collections;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Base class for classes that have properties inaccessible directly 
	/// through normal member access. View Stateful properties exist in a 
	/// protected collection, and are accessed through 'get' and 'set' methods.
	/// Since these properties exist in a collection, they are stateful, meaning
	/// you can save their state and restore them at another time.
	/// </summary>
	public abstract class KeyedWebObjectBase : WebObjectBase, IKeyedStateObject
	{
		/// <summary>
		/// The key used to access the Key property of the IKeyedStateObject.
		/// </summary>
		public const string KeyId		= "Key";

		#region Constructors

		/// <summary>
		/// Constructor.
		/// </summary>
		public KeyedWebObjectBase() : base( true ) { }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="trackViewState"></param>
		public KeyedWebObjectBase( bool trackViewState ) : base( trackViewState ) { }

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="key"></param>
		/// <param name="trackViewState"></param>
		public KeyedWebObjectBase( string key, bool trackViewState ) : base( trackViewState )
		{
			Key = key;
		}

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="key"></param>
		public KeyedWebObjectBase( string key ) : base( true ) 
		{
			Key = key;
		}

		#endregion // Constructors

		#region Key

		/// <summary>
		/// Returns or sets the key for the object.
		/// </summary>
		public virtual string Key
		{
			get { return GetValue( KeyId, string.Empty ); }
			set { SetValue( KeyId, value ); }
		}

		#endregion // Key

		#region ResetKey

		/// <summary>
		/// Resets the Key property to the default value.
		/// </summary>
		public virtual void ResetKey()
		{
			Key = null;
		}

		#endregion // ResetKey

		#region Owner

		/// <summary>
		/// Returns the collection that contains this object.
		/// </summary>
		protected internal KeyedWebObjectsCollectionBase Owner
		{
			get { return base.Owner as KeyedWebObjectsCollectionBase; }
			set	{ base.Owner = value; }
		}

		#endregion // Owner
	}

	#region KeyedWebObjectsCollectionBase

	/// <summary>
	/// A collection of keyed objects.
	/// </summary>
	public abstract class KeyedWebObjectsCollectionBase : WebObjectsCollectionBase
	{
		public KeyedWebObjectsCollectionBase() { }

		protected KeyedWebObjectsCollectionBase( object owner ) : base( owner ) { }

		/// <summary>
		/// Returns the index of the keyed object in the collection.
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		public virtual int IndexOf( string key )
		{
			if ( key == null || key.Length < 1 )
			{
				return -1;
			}
			
			for (int i = 0; i < this.List.Count; i++)
			{
				IKeyedStateObject item = (IKeyedStateObject)this.GetItem( i );
				
				if ( string.Compare( item.Key, key, true, System.Globalization.CultureInfo.CurrentCulture) == 0)
				{
					return i;
				}
			}
			return -1;
		}

		/// <summary>
		/// Returns the keyed object in the collection with the specified key.
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		protected virtual IKeyedStateObject GetItem( string key )
		{
			int index = IndexOf( key );
			if ( index < 0 )
			{
				throw new ArgumentException( SR.GetString( "LE_ArgumentException_10" ), SR.GetString( "LE_ArgumentException_11" ) );
			}
			return (IKeyedStateObject)List[ index ];
		}

		/// <summary>
		/// Indicates whether the given key already exists in the collection.
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		public bool ContainsKey( string key )
		{
			foreach ( IKeyedStateObject obj in this.List )
			{
				if ( obj.Key == key )
					return true;
			}
			
			return false;
		}
	}

	/// <summary>
	/// Enumerates the keyed objects in a collection.
	/// </summary>
	public class KeyedWebObjectsEnumeratorBase : IEnumerator
	{
		private KeyedWebObjectsCollectionBase	objects;
		private int								position = -1;

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="objects"></param>
		public KeyedWebObjectsEnumeratorBase( KeyedWebObjectsCollectionBase objects )
		{
			this.objects = objects;
		}

		/// <summary>
		/// Moves to the next object in the enumeration.
		/// </summary>
		/// <returns></returns>
		public bool MoveNext()
		{
			if ( position < objects.Count - 1 )
			{
				position++;
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Resets the enumeration.
		/// </summary>
		public void Reset()
		{
			this.position = -1;
		}

		/// <summary>
		/// Returns the current object.
		/// </summary>
		object IEnumerator.Current
		{
			get { return objects.GetItem( position ); }
		}
	}

	#endregion // KeyedWebObjectsCollectionBase
}
