#region Using directives
using System;
using System.ComponentModel;
using System.Collections;
using System.Drawing.Design;
using System.Web.UI;
using Infragistics.WebUI.Design;
using Infragistics.WebUI.Shared;
#endregion

namespace Infragistics.WebUI.WebSchedule
{

	#region
	/// <summary>
	/// Collection of Activity objects.  Contains Appointment and Label objects.
	/// </summary>
	public class ActivitiesCollection : WebDataObjectsCollection
	{
		#region Private Members
		
		private WebScheduleInfo scheduleInfo;

		/// <summary>
		/// Increments by one each time the collection is changed. This helps
		/// us determine if a cached collection is still valid.
		/// </summary>
		private int collectionVersion		= 1;

		#endregion //Private Members

		#region Constructor

		internal ActivitiesCollection(WebScheduleInfo scheduleInfo)
		{
			this.scheduleInfo = scheduleInfo;

			// The activities are serialized by ControlPropsSerializer, so that ViewState is not needed
			this.EnableViewState = false;

			this.Owner = scheduleInfo;
		}

		#endregion //Constructor

		#region Properties

		#region Public Properties

		#region ScheduleInfo

		/// <summary>
		/// Gets the owning WebScheduleInfo instance
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public WebScheduleInfo ScheduleInfo
		{
			get { return this.scheduleInfo; }
		}
		#endregion //ScheduleInfo

		#region Item

		/// <summary>
		/// Gets the Activity object at the specified location.
		/// </summary>
		public Activity this[int index]
		{
			get { return (Activity)this.GetItem(index); }
		}

		#endregion //Item

		#endregion //Public Properties

		#region Internal Properties

		public override bool IsReadOnly
		{
			get { return false; }
		}

		// Provides some way to know when the collection has changed.
		internal int Version
		{
			get { return collectionVersion; }
		}
		#endregion //Internal Properties

		#endregion //Properties

		#region Methods

		#region Private

		#region CollectionChanged

		/// <summary>
		/// Update the version ID when a change is made.
		/// </summary>
		private void CollectionChanged()
		{
			//Bump the collection version (allow overflow)
			if ( this.collectionVersion == int.MaxValue )
				this.collectionVersion = int.MinValue;
			else
				this.collectionVersion++;
		}

		#endregion //CollectionChanged

		#endregion //Private

		#region Internal

		internal void InitScheduleInfo(WebScheduleInfo scheduleInfo)
		{
			this.scheduleInfo = scheduleInfo;

			foreach ( Activity activity in this )
				activity.InitScheduleInfo(scheduleInfo);
		}

		#endregion //Internal

		#region Public

		#region Add

		/// <summary>
		/// Add a new <see cref="Activity"/> instance to this collection.
		/// </summary>
		/// <param name="Activity"></param>
		public Activity Add(Activity Activity)
		{
			if ( null == Activity )
				throw new ArgumentNullException( SR.GetString("LER_Exception_376") );

			// Do not allow an activity to be reused in another collection.
			//
			if (Activity.ScheduleInfo != null && Activity.ScheduleInfo != this.ScheduleInfo)
				throw new NotSupportedException(SR.GetString("LER_Exception_377"));

			this.InternalAdd(Activity);

			this.CollectionChanged();

			Activity.InitScheduleInfo(this.scheduleInfo);

			return Activity;
		}

		#endregion Add

		#region Clear

		/// <summary>
		/// Clears the collection of any objects.
		/// </summary>
		public void Clear()
		{
			((System.Collections.CollectionBase)this).Clear();

			this.CollectionChanged();
		}

		#endregion //Clear

		#region CreateObjectType

		public override WebObjectBase CreateObjectType(int index)
		{
			if (index == 0)
				return new Appointment(this.ScheduleInfo);

			throw new NotSupportedException();
		}

		#endregion //CreateObjectType

		#region RemoveAt

		/// <summary>
		/// Remove an Activity instance from this collection by index position.
		/// </summary>
		/// <param name="index"></param>
		public void RemoveAt(int index)
		{
			this.Remove(this[index]);
		}

		#endregion //RemoveAt

		#region Remove

		/// <summary>
		/// Remove a specific Activity instance from this collection
		/// </summary>
		/// <param name="activity"></param>
		public void Remove(Activity activity)
		{
			if( null == activity )
				throw new ArgumentNullException( SR.GetString("LE_ArgumentNullException_5") );

			this.List.Remove(activity);
			this.CollectionChanged();
		}

		#endregion //Remove

		#region GetEnumerator

		/// <summary>
		/// Creates an enumerator used to access the elements of the ActivitiesCollection.
		/// </summary>
		public ActivityEnumerator GetEnumerator()
		{
			return new ActivityEnumerator(this);
		}

		#endregion //GetEnumerator

		#endregion //Public

		#region Event Handlers

		#region OnInsertComplete

		/// <summary>
		/// Overridden to update the activities version
		/// </summary>
		/// <param name="index">The index in the list at which an item was inserted</param>
		/// <param name="webObject">The object that was inserted into the list</param>
		protected override void OnInsertComplete(int index, WebObjectBase webObject)
		{
			this.ScheduleInfo.AppointmentsVersion++;
		}
		#endregion OnInsertComplete

		#region OnRemoveComplete

		/// <summary>
		/// Overridden to update the activities version
		/// </summary>
		/// <param name="index">The index in the list at which an item was removed.</param>
		/// <param name="webObject">The object being removed from the list.</param>
		protected override void OnRemoveComplete(int index, object webObject)
		{
			this.ScheduleInfo.AppointmentsVersion++;
		}
		#endregion OnRemoveComplete

		#endregion

		#endregion //Methods

	}
	#endregion

	#region
	/// <summary>
	/// Enumerator allows access to contents of the ActivitiesCollection
	/// </summary>
	public class ActivityEnumerator: WebObjectsEnumeratorBase
	{
		#region Constructor

		/// <summary>
		/// Constructs an enumerator from the provied activities collection
		/// </summary>
		/// <param name="Activities"></param>
		internal ActivityEnumerator( ActivitiesCollection Activities ) : base(Activities)
		{}

		#endregion

		#region Properties

		#region Current

		/// <summary>
		/// Retuns the current Activity element
		/// </summary>
		public Activity Current
		{
			get { return (Activity)((IEnumerator)this).Current; }
		}

		#endregion //Current

		#endregion
	}
	#endregion
}
