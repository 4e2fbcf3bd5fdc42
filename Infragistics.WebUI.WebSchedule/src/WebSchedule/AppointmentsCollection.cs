#region Using directives

using System;
using System.Collections;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{

	#region AppointmentsCollection
	/// <summary>
	/// A virtual collection of Appointment objects.  Collection can contain Appointment and Label objects.  Appointment objects are accessed as a subset of the Activities items.
	/// </summary>
	public class AppointmentsCollection: System.Collections.ICollection
	{
		#region Private Members
		
		/// <summary>
		/// Keeps track of the Web schedule control.
		/// </summary>
		private WebScheduleInfo scheduleInfo;

		/// <summary>
		/// Stores the count.
		/// </summary>
		private int count;

		/// <summary>
		/// Stores the version number.
		/// </summary>
		private int versionNumber;

		#endregion //Private Members

		#region Constructor

		/// <summary>
		/// Class constructor.
		/// </summary>
		/// <param name="scheduleInfo">The web schedule info object.</param>
		public AppointmentsCollection(WebScheduleInfo scheduleInfo)
		{
			this.scheduleInfo = scheduleInfo;
			this.count = 0;
			this.versionNumber = 0;
		}

		#endregion //Constructor

		#region Properties

		#region Base Class Overrides

		#region IsSynchronized

		/// <summary>
		/// Indicates if the collection is synchronized.  Appointment collections are never synchronized.
		/// </summary>
		public bool IsSynchronized
		{
			get{ return false; }
		}

		#endregion //IsSynchronized

		#region Count
		
		
		/// <summary>
		/// Returns the number of Appointments in the collection.
		/// </summary>
		public int Count
		{
			get
			{
				if (this.versionNumber != this.scheduleInfo.Activities.Version)
				{
					this.count = 0;

					// Count the number of Appointments
					AppointmentEnumerator enu = (AppointmentEnumerator)GetEnumerator();
					
					while (enu.MoveNext())
					{
						this.count++;
					}
				}

				return this.count;
			}
		}
	
		#endregion //Count

		#region CopyTo

		public void CopyTo(System.Array array, int index)
		{
			// Make sure enough room for copy, otherwise silently do nothing.
			if (index >= 0 && index + this.Count <= array.Length)
			{
				// Copy each appointment to the target array.
				int targetIndex = index;
				AppointmentEnumerator enu = (AppointmentEnumerator)GetEnumerator();
					
				while (enu.MoveNext())
				{
					array.SetValue(enu.Current, targetIndex);
					targetIndex++;
				}
			}
		}

		#endregion //CopyTo

		#region SyncRoot
		
		/// <summary>
		/// Not used in Appointment Collections.
		/// </summary>
		public object SyncRoot
		{
			get{ return null; }
		}

		#endregion //SyncRoot
	
		#endregion //Base Class Overrides

		#endregion //Properties

		#region Methods

		#region Base Class Overrides

		#region GetEnumerator

		/// <summary>
		/// Returns an enumerator for accessing the appointments.
		/// </summary>
		public System.Collections.IEnumerator GetEnumerator()
		{
			return new AppointmentEnumerator(this.scheduleInfo.Activities);
		}

		#endregion //GetEnumerator

		#endregion //Base Class Overrides

		#endregion //Methods
	}
	#endregion

	#region AppointmentEnumerator
	/// <summary>
	/// Enumerator allows access to contents of the AppointmentsCollection. Appointment accesses only Appointment contents.
	/// </summary>
	public class AppointmentEnumerator: System.Collections.IEnumerator
	{
		#region Private Members

		/// <summary>
		/// Store the Activities
		/// </summary>
		private ActivitiesCollection activities;

		/// <summary>
		/// Keeps track of the position
		/// </summary>
		private int position = -1;
		#endregion //Private Members

		#region Constructor

		/// <summary>
		/// Initializes a new instance of AppointmentEnumerator
		/// </summary>
		/// <param name="Activities"></param>
		internal AppointmentEnumerator( ActivitiesCollection Activities )
		{
			this.activities = Activities;
		}

		#endregion //Constructor
		
		#region Properties

		#region Base Class Overrides

		#region Current

		/// <summary>
		/// Returns the current Appointment
		/// </summary>
		public object Current
		{
			get{ return (Appointment)this.activities[this.position]; }
		}

		#endregion //Current

		#endregion //Base Class Overrides

		#endregion //Properties

		#region Methods
		
		#region Base Class Overrides

		#region Reset

		/// <summary>
		/// Resets the index to -1
		/// </summary>
		public void Reset()
		{
			this.position = -1;
		}

		#endregion //Reset

		#region MoveNext

		/// <summary>
		/// Moves to the next index in the collection.
		/// </summary>
		/// <returns>True if the more items exist in the collection.</returns>
		public bool MoveNext()
		{
			// Skip Activity objects that are not Appointment object.
			while (this.position < this.activities.Count - 1 && this.activities[this.position + 1].GetType() != typeof(Appointment))
			{
				this.position++;
			}

			// Move the position to the next item if there is one.
			if (this.position < this.activities.Count - 1)
			{
				this.position++;

				// Return true that we we have moved to the next position
				return true;
			}
			else // otherwise return false.
				return false;
		}

		#endregion //MoveNext

		#endregion //Base Class Overrides

		#endregion //Methods
	}
	#endregion
}
