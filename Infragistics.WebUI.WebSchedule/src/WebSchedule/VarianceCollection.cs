using System;
using System.Collections;
using System.ComponentModel;

using Infragistics.WebUI.Shared;


namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Provides a collection of <see cref="Appointment"/> exception objects supplied from a <see cref="Recurrence"/> object.
	/// </summary>
	public class VariancesCollection : WebObjectsCollectionBase  
	{
		/// <summary>For internal use.</summary>
		internal VariancesCollection(Recurrence owningRecurrence )
		{
			if( owningRecurrence == null )
				throw new Exception("Null Recurrence specified in VariancesCollection constructor.");

			this.owningRecurrence = owningRecurrence;
		}

		#region Base Class Overrides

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
				return new Appointment(this.ScheduleInfo);
			}
			else
				throw new NotSupportedException();
		}

		/// <summary>
		/// Gets the number of items in the collection.  The count will be 0 if unbound.
		/// </summary>
		public new int Count
		{
			get
			{
				if( this.ScheduleInfo == null ) 
					return 0;

				VerifyCollectionIsUpToDate(); 

				return base.Count;
			}
		}


		/// <summary>
		/// Gets a value indicating if the collection is read only and that you cannot <see cref="Add(Activity)"/> or <see cref="Remove(Activity)"/>.
		/// </summary>
		public override bool IsReadOnly
		{
			get
			{
				return true;
			}
		}
		#endregion	// WebObjectsCollectionBase Members
		
		#endregion	// Base Class Overrides

		#region Private Properties

		internal WebScheduleInfo ScheduleInfo 
		{
			get 
			{
				if (this.owningRecurrence == null)
					return null;
				
				if (this.owningRecurrence.RootActivity == null)
					return null;

				return this.owningRecurrence.RootActivity.ScheduleInfo;					
			}
		}
		
		internal Activity RootActivity
		{
			get 
			{
				return this.owningRecurrence.RootActivity;
			}
		}

		#endregion//Private Properties

		#region Private Methods
			
		private void VerifyCollectionIsUpToDate() 
		{
		}

		#endregion//Private Methods	

		#region Private Instance Methods
		#region CollectionsCollectionBase Methods	
		
		internal void Add(Activity activity) 
		{
			base.InternalAdd(activity);
		}
		
		internal void Remove(Activity activity) 
		{
			base.InternalRemove(activity);
		}

		internal void Clear() 
		{
			base.InternalClear();
		}

		#endregion//CollectionsCollectionBase Methods	

		#endregion//Private Instance Methods
		
		#region Indexers

		/// <summary>
		/// Gets a value from the collection
		/// </summary>
		public Activity this[int index]
		{
			get 
			{
				return (Activity)base.GetItem(index);
			}
		}
		
		/// <summary>
		/// Gets a value from the collection
		/// </summary>
		public Activity this[SmartDate originalStartDateTimeUtc]
		{
			get 
			{
				for(int i = 0; i < Count; i++)
				{
					Activity activity = (Activity)base.GetItem(i);
					IVariance variance = null;

					try 
					{
						variance = (IVariance)activity;
					} 
					catch(InvalidCastException ex) 
					{
						throw(ex);	
					}

					if (variance.OriginalStartDateTimeUtc == originalStartDateTimeUtc ) 							
					{
						return activity;
					}
				}
				
				return null;				
			}
		}

		#endregion	// Indexers

		#region Private Variables
		
		private Recurrence owningRecurrence = null;
		
		#endregion	// Private Variables

		#region Public Methods

		/// <summary>
		/// Returns the <see cref="Recurrence"/> that dictates what the exceptions are
		/// </summary>
		[Browsable(false), EditorBrowsable(EditorBrowsableState.Advanced), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public Recurrence Recurrence
		{
			get { return this.owningRecurrence; }
		}
	
		/// <summary>
		/// Returns an enumerator that can iterate through the collection.
		/// </summary>
		/// <returns>An enumerator that can iterate through the collection.</returns>
		public VariancesEnumerator GetEnumerator()
		{
			return new VariancesEnumerator(this);
		}

		/// <summary>
		/// Returns the zero-based index of the specified object in the collection.
		/// </summary>
		/// <param name="obj"><see cref="Infragistics.WebUI.WebSchedule.Activity"/> whose zero-based index you want to get</param>
		/// <returns>Returns the zero-based index of the specified object in the collection.</returns>
		public int IndexOf( object obj)
		{
			if( this.ScheduleInfo == null ) 
				return -1;

			VerifyCollectionIsUpToDate(); 

			return base.List.IndexOf( obj );
		}

		#endregion	// Public Methods
	}

	/// <summary>
	/// Supports simple iteration over a <see cref="VariancesCollection"/>.
	/// </summary>
	public class VariancesEnumerator : WebObjectsEnumeratorBase
	{
		// Note that this is an internal constructor
		internal VariancesEnumerator( VariancesCollection variances) : base(variances) {}
  
		/// <summary>
		/// Gets the current element in the collection.
		/// </summary>
		public new Activity Current 
		{
			get 
			{	// strongly-typed version of Current									
				return (Activity)((IEnumerator)this).Current;
			}
		}
	}
}
