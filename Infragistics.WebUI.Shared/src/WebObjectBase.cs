using System;
using System.Collections;
using System.Web.UI;

namespace Infragistics.WebUI.Shared
{
	/// <summary>
	/// Base class for the view-stateful objects of the web controls. Property values live in a
	/// state bag read through GetValue and written through SetValue; sub-objects (styles, images,
	/// collections) are kept by id and their view state travels with the owner's.
	/// </summary>
	public abstract class WebObjectBase : IStateManager
	{
		private StateBag		viewState;
		private Hashtable		subObjects;
		private bool			tracking;
		private bool			enableViewState = true;
		private object			owner;

		protected WebObjectBase() : this( true ) { }

		protected WebObjectBase( bool trackViewState )
		{
			this.viewState = new StateBag( true );
			if ( trackViewState )
				((IStateManager)this).TrackViewState();
		}

		#region Values

		/// <summary>
		/// Returns the value stored under id, or defaultValue when none is stored.
		/// </summary>
		protected internal T GetValue<T>( string id, T defaultValue )
		{
			object value = this.viewState[id];
			if ( value == null )
				return defaultValue;
			if ( value is T )
				return (T)value;
			if ( typeof(T).IsEnum )
				return (T)Enum.ToObject( typeof(T), value );
			return (T)Convert.ChangeType( value, typeof(T), System.Globalization.CultureInfo.InvariantCulture );
		}

		/// <summary>
		/// Returns the value stored under id, or defaultValue when none is stored.
		/// </summary>
		protected internal object GetValue( string id, object defaultValue )
		{
			object value = this.viewState[id];
			return value == null ? defaultValue : value;
		}

		/// <summary>
		/// Indicates whether the value under id was set since view state tracking began.
		/// </summary>
		protected internal bool IsDirty( string id )
		{
			return this.viewState.IsItemDirty( id );
		}

		/// <summary>
		/// Stores value under id; null removes the value so the default applies again.
		/// </summary>
		protected internal void SetValue( string id, object value )
		{
			if ( value == null )
				this.viewState.Remove( id );
			else
				this.viewState[id] = value;
		}

		/// <summary>
		/// Indicates whether a value is stored under id.
		/// </summary>
		protected internal bool HasValue( string id )
		{
			return this.viewState[id] != null;
		}

		protected internal object GetSubObject( string id )
		{
			return this.subObjects == null ? null : this.subObjects[id];
		}

		protected internal void SetSubObject( string id, IStateManager value )
		{
			if ( this.subObjects == null )
				this.subObjects = new Hashtable();
			if ( value == null )
			{
				this.subObjects.Remove( id );
				return;
			}
			this.subObjects[id] = value;
			if ( this.tracking && !value.IsTrackingViewState )
				value.TrackViewState();
		}

		/// <summary>
		/// Creates the sub-object with the given id when its saved state is loaded.
		/// </summary>
		protected virtual IStateManager CreateSubObject( string id )
		{
			return null;
		}

		#endregion Values

		#region Owner / collection

		protected internal object Owner
		{
			get { return this.owner; }
			set { this.owner = value; }
		}

		protected internal virtual void OnAddedToCollection( WebObjectsCollectionBase collection )
		{
			if ( this.owner == null )
				this.owner = collection;
		}

		protected internal virtual void OnRemovedFromCollection( WebObjectsCollectionBase collection )
		{
			if ( this.owner == collection )
				this.owner = null;
		}

		#endregion Owner / collection

		#region View state

		/// <summary>
		/// Gets or sets whether the object saves its state in the view state.
		/// </summary>
		public bool EnableViewState
		{
			get { return this.enableViewState; }
			set { this.enableViewState = value; }
		}

		protected bool IsTrackingViewState
		{
			get { return this.tracking; }
		}

		/// <summary>
		/// Marks every stored value clean: the values are the object's original ones.
		/// </summary>
		protected internal void ClearViewStateDirty()
		{
			this.viewState.SetDirty( false );
		}

		/// <summary>
		/// Marks every stored value dirty so the whole state is saved.
		/// </summary>
		public void SetViewStateDirty()
		{
			this.viewState.SetDirty( true );
			if ( this.subObjects != null )
				foreach ( object sub in this.subObjects.Values )
				{
					if ( sub is WebObjectBase )
						((WebObjectBase)sub).SetViewStateDirty();
					else if ( sub is StateBag )
						((StateBag)sub).SetDirty( true );
					else if ( sub is System.Web.UI.WebControls.Style )
						((System.Web.UI.WebControls.Style)sub).SetDirty();
				}
		}

		protected virtual object SaveViewState()
		{
			if ( !this.enableViewState )
				return null;
			object own = ((IStateManager)this.viewState).SaveViewState();
			Hashtable subs = null;
			if ( this.subObjects != null )
				foreach ( DictionaryEntry e in this.subObjects )
				{
					object state = ((IStateManager)e.Value).SaveViewState();
					if ( state == null )
						continue;
					if ( subs == null )
						subs = new Hashtable();
					subs[e.Key] = state;
				}
			if ( own == null && subs == null )
				return null;
			return new Pair( own, subs );
		}

		protected virtual void LoadViewState( object savedState )
		{
			Pair pair = savedState as Pair;
			if ( pair == null )
				return;
			if ( pair.First != null )
				((IStateManager)this.viewState).LoadViewState( pair.First );
			Hashtable subs = pair.Second as Hashtable;
			if ( subs == null )
				return;
			foreach ( DictionaryEntry e in subs )
			{
				string id = (string)e.Key;
				IStateManager sub = this.GetSubObject( id ) as IStateManager;
				if ( sub == null )
					sub = this.CreateSubObject( id );
				if ( sub == null )
					continue;
				if ( this.GetSubObject( id ) == null )
					this.SetSubObject( id, sub );
				sub.LoadViewState( e.Value );
			}
		}

		protected virtual void TrackViewState()
		{
			this.tracking = true;
			((IStateManager)this.viewState).TrackViewState();
			if ( this.subObjects != null )
				foreach ( IStateManager sub in this.subObjects.Values )
					sub.TrackViewState();
		}

		bool IStateManager.IsTrackingViewState { get { return this.tracking; } }
		void IStateManager.LoadViewState( object state ) { this.LoadViewState( state ); }
		object IStateManager.SaveViewState() { return this.SaveViewState(); }
		void IStateManager.TrackViewState() { this.TrackViewState(); }

		#endregion View state
	}

	/// <summary>
	/// Enumerates the objects of a <see cref="WebObjectsCollectionBase"/>.
	/// </summary>
	public class WebObjectsEnumeratorBase : IEnumerator
	{
		private WebObjectsCollectionBase	objects;
		private int							position = -1;

		public WebObjectsEnumeratorBase( WebObjectsCollectionBase objects )
		{
			this.objects = objects;
		}

		public bool MoveNext()
		{
			if ( this.position < this.objects.Count - 1 )
			{
				this.position++;
				return true;
			}
			return false;
		}

		public void Reset()
		{
			this.position = -1;
		}

		object IEnumerator.Current
		{
			get { return this.objects.GetItem( this.position ); }
		}
	}

	/// <summary>
	/// A keyed web object that stands for a record of a data source: its DataKey names the record.
	/// </summary>
	public abstract class WebDataObject : KeyedWebObjectBase
	{
		public const string DataKeyId = "DataKey";

		protected WebDataObject() : base( true ) { }

		protected WebDataObject( bool trackViewState ) : base( trackViewState ) { }

		protected WebDataObject( string key ) : base( key ) { }

		/// <summary>
		/// Gets or sets the key of the record in the data source.
		/// </summary>
		public virtual object DataKey
		{
			get { return GetValue<object>( DataKeyId, null ); }
			set { SetValue( DataKeyId, value ); }
		}
	}

	/// <summary>
	/// A collection of <see cref="WebDataObject"/>s.
	/// </summary>
	public abstract class WebDataObjectsCollection : KeyedWebObjectsCollectionBase
	{
		protected WebDataObjectsCollection() { }

		protected WebDataObjectsCollection( object owner ) : base( owner ) { }

		/// <summary>
		/// Returns the index of the object whose DataKey equals dataKey, or -1.
		/// </summary>
		public virtual int IndexOfDataKey( object dataKey )
		{
			if ( dataKey == null )
				return -1;
			for ( int i = 0; i < this.List.Count; i++ )
			{
				WebDataObject item = this.List[i] as WebDataObject;
				if ( item != null && item.DataKey != null && item.DataKey.ToString() == dataKey.ToString() )
					return i;
			}
			return -1;
		}
	}
}
