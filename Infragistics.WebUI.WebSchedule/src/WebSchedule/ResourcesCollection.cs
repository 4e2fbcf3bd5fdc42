using System;
using System.Collections;

using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// A collection of resources that activities may be assigned to in the calendar.
	/// </summary>
	public class ResourcesCollection : WebDataObjectsCollection
	{
		private WebScheduleInfo scheduleInfo;

		private int versionKeys = 0;
		private int versionResourcePositions = 0;
		private int versionResourceVisibility = 0;
		
		private Resource unassignedResource;

		internal ResourcesCollection(WebScheduleInfo scheduleInfo) 
		{
			this.scheduleInfo = scheduleInfo;
			base.InternalAdd(this.UnassignedResource);
			this.versionKeys++;
			this.versionResourcePositions++;
			this.versionResourceVisibility++;

			this.EnableViewState = false;
		}

		#region WebObjectsCollectionBase Members

		/// <summary>
		/// Creates a new, empty instance of a given type. This method is typically called by WebObjectsCollectionBase.GetKnownObject().
		/// </summary>
		/// <param name="index">Registered type identifier.</param>
		/// <returns></returns>
		public override WebObjectBase CreateObjectType(int index) 
		{
			if (index == 0) 
			{
				return new Resource( this.scheduleInfo );
			}
			else
				throw new NotSupportedException();
		}

		/// <summary>
		/// Returns an array of Type object that specifies the type of interface that collection instance implements, if any.
		/// </summary>
		/// <returns>Array of Type objects</returns>
		protected override Type[] GetObjectTypes()
		{
			Type[] types = new Type[1];
			types[0] = typeof(Resource);
			return types;
		}
		#endregion	// WebObjectsCollectionBase Members
		
		/// <summary>
		/// Indicates if the collection is read-only (after binding)
		/// </summary>
		public override bool IsReadOnly 
		{
			get 
			{
				return false;
			}
		}

		/// <summary>
		/// Returns a resource given the index
		/// </summary>
		public Resource this[int index]
		{
			get 
			{
				return GetItem(index) as Resource;
			}
		}

		/// <summary>
		/// Returns a resource given the resource key.
		/// </summary>
		public Resource this[string key]
		{
			get 
			{
				return GetItem(key) as Resource;
			}
		}

		/// <summary>
		/// Gets a special "Unassigned" resource that the calendar uses if no resoruce is resource is assigned to an activity.
		/// </summary>
		public Resource UnassignedResource 
		{
			get 
			{
				if (this.unassignedResource == null) 
				{
					unassignedResource = new Resource( Resource.UnassignedResourceKey );
					unassignedResource.Name = SR.GetString( "UnassignedResource_DefaultName" );

					// A bit of a hack in order to avoid this resource from serializing and becoming duplicated
					// on loading viewstate.
					//
					unassignedResource.InitScheduleInfo( this.scheduleInfo );
				}

				return unassignedResource;
			}
		}

		internal int VersionResourceKeys
		{
			get
			{
				return this.versionKeys;
			}
		}

		internal int VersionResourcePositions
		{
			get
			{
				return this.versionResourcePositions;
			}
		}

		internal int VersionResourceVisibility
		{
			get
			{
				return this.versionResourceVisibility;
			}
		}

		// At the time the resources are loaded, the scheduleInfo of the resource should be set.
		//
		internal void InitScheduleInfo( WebScheduleInfo scheduleInfo )
		{
			this.scheduleInfo = scheduleInfo;
			foreach ( Resource resource in this )
				resource.InitScheduleInfo( scheduleInfo );
		}

		/// <summary>
		/// Adds a resource to the collection.
		/// </summary>
		/// <param name="resource"></param>
		/// <returns></returns>
		public Resource Add(Resource resource)
		{				
			AddResourceHelper(resource);
			BumpVersion();

			return resource;
		}

		/// <summary>
		/// Clears all non-unassigned resources.
		/// </summary>
		public void Clear() 
		{
			this.ClearHelper(true);
		}

		internal void ClearHelper( bool removeFromDataSource ) 
		{
			for (int i=0; i < List.Count; i++) 
			{
				Resource tempResource = List[i] as Resource;

				if ( ! tempResource.IsUnassigned ) 
				{
					base.InternalRemove(tempResource);

					i--;
				}
			}

			BumpVersion();
		}

		/// <summary>
		/// Returns an enumerator to loop through the resources in the collection.
		/// </summary>
		/// <returns></returns>
		protected ResourceEnumerator GetEnumerator()
		{
			return new ResourceEnumerator(this);
		}

		/// <summary>
		/// Removes a resource from the collection.
		/// </summary>
		/// <param name="resource"></param>
		public void Remove(Resource resource) 
		{
			if (resource == null) 
				throw new ArgumentNullException();

			// Cannot remove the special unassigned resource.
			if (resource.IsUnassigned) 
				throw new System.ArgumentException("Can't remove special 'UnAssigned' resource");

			// Certainly cannot remove a resource that doesn't belong to this ResourceCollection.
			if ( null != resource.ScheduleInfo && resource.ScheduleInfo != this.scheduleInfo )
				throw new System.ArgumentException("Can't remove a resource from a different calendar info object");

			base.InternalRemove(resource);
			BumpVersion();
		}

		/// <summary>
		/// Removes a resource from the collection.
		/// </summary>
		/// <param name="index"></param>
		public void RemoveAt(int index) 
		{
			Resource resource = InnerList[index] as Resource;

			if (resource == null) 
				throw new ArgumentNullException();

			// Cannot remove the special unassigned resource.
			if (resource.IsUnassigned) 
				throw new ArgumentException("Can't remove special 'UnAssigned' resource");

			base.RemoveAt(index);
			BumpVersion();
		}

		/// <summary>
		/// Gets a resource that has a resource key corresponding to this given key.
		/// </summary>
		/// <remarks>
		/// This will see all available resources (visible or not)
		/// </remarks>
		public Resource GetResourceFromKey(string resourceKey)
		{
			// Would be a little faster to get it directly from the hash since this is a hash-based
			// collection keyed on the key, but this is much cleared especially for actual users
			// of this collection and they are the ones that matter.
		
			foreach (Resource r in this) 
			{
				if (r.Key.Equals(resourceKey)) 
					return r;
			}
			return null;
		}

		/// <summary>
		/// Gets a resource with a matching name from this resource collection.
		/// </summary>
		/// <remarks>
		/// Performs a case-sensitive search.
		/// </remarks>
		public Resource GetResourceFromName(string resourceName)
		{
			foreach (Resource r in this) 
			{
				if (r.Name == resourceName) 
					return r;
			}

			return null;
		}

		/// <summary>
		/// For internal use only.
		/// </summary>
		/// <param name="resource"></param>
		internal int AddResourceHelper(Resource resource)
		{
			// Initialize the schedule Info.
			resource.InitScheduleInfo( this.scheduleInfo );

			int addIndex = base.InternalAdd(resource);

			BumpVersion();

			return addIndex;
		}

		
		internal void BumpVersion()
		{
			this.versionKeys++;
			this.versionResourcePositions++;
			this.versionResourceVisibility++;
		}

		/// <summary>
		/// An object that enumerates though each of the resources in the collection.
		/// </summary>
		public class ResourceEnumerator : KeyedWebObjectsEnumeratorBase
		{
			// Note that this is an internal constructor
			internal ResourceEnumerator(ResourcesCollection resources) : base(resources) {}
  	
			/// <summary>
			/// Gets the current resource in the enumeration.
			/// </summary>
			public new Resource Current 
			{
				get 
				{	
					// strongly-typed version of Current									
					return (Resource)((IEnumerator)this).Current;
				}
			}
		}
	}
}
