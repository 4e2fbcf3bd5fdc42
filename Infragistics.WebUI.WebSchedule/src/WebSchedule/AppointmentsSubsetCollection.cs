#region Using directives

using System.Collections;
using System.ComponentModel.Design;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// A collection of Appointments - used in Appointment sets.
	/// </summary>
	public class AppointmentsSubsetCollection : ActivitiesSubsetCollection
	{
		#region Constructor

		public AppointmentsSubsetCollection(WebScheduleInfo scheduleInfo) : base(scheduleInfo)
		{
		}
		#endregion //Constructor

		#region Methods

		#region Public Methods

		#region Item

		/// <summary>
		/// Returns an appointment from this collection.
		/// </summary>
		public Appointment this[int index]
		{
			get{ return (Appointment)GetItem(index); }
		}
		#endregion //Item

		#region GetEnumerator

		/// <summary>
		/// Returns a new enumerator for accessing the collection
		/// </summary>
		/// <returns></returns>
		public AppointmentSubsetEnumerator GetEnumerator()
		{
			return new AppointmentSubsetEnumerator(this);
		}

		#endregion //GetEnumerator

		#endregion //Public Methods			

		#region Internal Methods

		internal bool IsMarked
		{
			get{ return this.marked; }
		}

		internal void Mark()
		{
			this.marked = true;
		}

		#endregion // Internal Methods


		#endregion //Methods

	
		#region Properties

		#region Private Properties

		private bool marked				= false;
		#endregion 	
		#endregion //Properties


	}

	#region AppointmentSubsetEnumerator Class

	/// <summary>
	/// Enumerator used to access the contents of an AppointmentsSubset collection
	/// </summary>
	public class AppointmentSubsetEnumerator : Shared.WebObjectsEnumeratorBase
	{

		#region Constructors

		/// <summary>
		/// Constructs an enumerator from the provided AppointmentsSubset.
		/// </summary>
		/// <param name="appointmentsSubset">A subset collection of appointements.</param>
		internal AppointmentSubsetEnumerator(AppointmentsSubsetCollection appointmentsSubset):base(appointmentsSubset)
		{
			
		}
		#endregion //Constructors

		#region Properties

		#region Current
		/// <summary>
		/// Returns the current Appointment object.
		/// </summary>
		public Appointment Current
		{
			get{ return (Appointment)((IEnumerator)this).Current; }
		}
		#endregion
		#endregion //Properties
	}
	#endregion	
}
