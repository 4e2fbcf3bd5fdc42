#region Using directives

using System.Collections;
using System.ComponentModel;
using Infragistics.WebUI.Shared;

#endregion // Using directives

namespace Infragistics.WebUI.WebSchedule
{
	#region ActivitiesSubsetCollection Class

	/// <summary>
	/// A collection of Activities - Appointments or Subsets - used in Appointment sets.
	/// </summary>
    public abstract class ActivitiesSubsetCollection : Shared.WebObjectsCollectionBase, IComparer
	{
		#region Private Members
		
		private WebScheduleInfo scheduleInfo;


		private bool ascendSort = true;

		#endregion //Private Members

		#region Constructor

		internal ActivitiesSubsetCollection(WebScheduleInfo scheduleInfo)
		{
			this.scheduleInfo = scheduleInfo;
		}

		#endregion //Constructor

		#region Base Class Overrides

		public override WebObjectBase CreateObjectType(int index)
		{
			throw new System.NotSupportedException();
		}

		protected override System.Type[] GetObjectTypes()
		{
			return null;
		}
		#endregion //Base Class Overrides

		#region Public Methods

		#region Count

		/// <summary>
		/// Gets the number of Activities in this collection
		/// </summary>
		public int Count
		{
			get{ return this.List.Count; }
		}

		#endregion //Count

		#region Add

		internal void Add(Activity activity)
		{
			activity.InitScheduleInfo(this.ScheduleInfo);
			this.InternalAdd(activity);
		}
		#endregion //Add

		#region Item

		/// <summary>
		/// Return an Activity within this collection by index position. 
		/// </summary>
		public Activity this[int index]
		{
			get{ return (Activity)GetItem(index); }
		}
		#endregion //Item

		#region MyParent

		/// <summary>
		/// Gets the WebScheduleInfo that owns this collection.
		/// </summary>
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public WebScheduleInfo ScheduleInfo
		{
			get{ return this.scheduleInfo; }
		}
		#endregion //MyParent

		#region Clear

		/// <summary>
		/// Clear this collection
		/// </summary>
		public void Clear()
		{
			this.InternalClear();
		}

		#endregion //Clear

		#region GetEnumerator

		/// <summary>
		/// Create an enumerator used to access the contents.
		/// </summary>
		/// <returns></returns>
		public ActivitiesSubsetEnumerator GetEnumerator()
		{
			return new ActivitiesSubsetEnumerator(this);
		}
		#endregion //GetEnumerator

		#region IsReadOnly

		/// <summary>
		/// Indicates if the collection is read-only.
		/// </summary>
		public override bool IsReadOnly 
		{ 
			get{ return true; }
		}
		#endregion IsReadOnly

		#region CopyTo

		/// <summary>
		/// Copy the collection to an array
		/// </summary>
		/// <param name="array">The array into which to copy the contents.</param>
		/// <param name="index">The index at which to begin copying the contents</param>
		public override void CopyTo( System.Array array, int index)
		{
			base.CopyTo (array, index);
		}

		/// <summary>
		/// Copy the collection to an array
		/// </summary>
		/// <param name="array"></param>
		/// <param name="index"></param>
		public void CopyTo( Appointment[] array, int index)
		{
			base.CopyTo(array, index);
		}


		#endregion //CopyTo

		#region Sort

		/// <summary>
		/// Sort the collection
		/// </summary>
		/// <param name="ascend">True to sort in ascending order, else descending.</param>
		public void Sort(bool ascend)
		{
			if ( this.Count < 2)
				return;

			this.ascendSort = ascend;
			this.InnerList.Sort(this);
		}

		/// <summary>
		/// Compares two Appointments
		/// </summary>
		/// <param name="x"></param>
		/// <param name="y"></param>
		/// <returns></returns>
		int IComparer.Compare( object x, object y)
		{
			if ( x is Activity )
			{
				int y1 = ((Activity)x).StartDateTime.Value.CompareTo(((Activity)y).StartDateTime.Value);

				if ( !this.ascendSort )
					return -y1;
				return y1;
			}
			return -1;
		}

		#endregion //Sort

		#endregion //Public Methods
	}
	#endregion


	#region ActivitiesSubsetEnumerator Class

	/// <summary>
	/// Enumerator used to access the contents of an ActivitiesSubset collection
	/// </summary>
	public class ActivitiesSubsetEnumerator : Shared.WebObjectsEnumeratorBase
	{

		#region Constructors

		/// <summary>
		/// Constructs an enumerator from the provided ActivitiesSubset.
		/// </summary>
		/// <param name="activitiesSubset">A subset collection of activities.</param>
		internal ActivitiesSubsetEnumerator( ActivitiesSubsetCollection activitiesSubset) : base(activitiesSubset)
		{
			
		}
		#endregion //Constructors

		#region Properties

		#region Current
		/// <summary>
		/// Returns the current Activity object.
		/// </summary>
		public Activity Current
		{
			get{ return (Activity)((IEnumerator)this).Current; }
		}
		#endregion
		#endregion //Properties
	}
	#endregion
}
