using System;

using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// A collection of <see cref="ResourcePreference"/> objects.
	/// </summary>
	public class ResourcePreferencesCollection : WebDataObjectsCollection
	{
		
		private WebScheduleInfo _scheduleInfo;

		/// <summary>Default constructor that takes no parameters.</summary>
		public ResourcePreferencesCollection() : this(null)
		{
		}

		/// <summary>Constructor for the ResourcePreferencesCollection class.</summary>
		/// <param name="info"></param>
		public ResourcePreferencesCollection(WebScheduleInfo info)
		{
			base.Owner = _scheduleInfo = info;

		}

		/// <summary>
		/// Creates a new, empty instance of a given type. This method is typically called by WebDataSetsCollectionBase.GetKnownObject().
		/// </summary>
		/// <param name="typeId">Registered type identifier.</param>
		/// <returns></returns>
		public override WebObjectBase CreateObjectType(int typeId) 
		{
			if (typeId != 0)
			{
				// typeId can only be 0 because a resource preference is the only
				// type this collection can have.
				throw new NotSupportedException();
			}

			// Return a resource preference if type ID is 0.
			return new ResourcePreference(this._scheduleInfo);
		}

		/// <summary>Strongly-typed access to a member of the collection.</summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public ResourcePreference this[int index]
		{
			get { return base.InnerList[index] as ResourcePreference; }
			set { base.InnerList[index] = value; }
		}
		

	}



}
