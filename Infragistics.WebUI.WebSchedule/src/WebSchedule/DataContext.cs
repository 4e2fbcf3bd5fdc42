using System;
using System.Web.UI;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Collections;
using Infragistics.WebUI.Shared;

namespace Infragistics.WebUI.WebSchedule
{
	/// <summary>
	/// Base class for the <see cref="DataContext"/> used for <see cref="DataEngine"/> I/O.
	/// </summary>
	public abstract class DataContext
	{
		private string operation = null;		

		/// <summary>
		/// Gets or sets the particular read or write operation being performed on the 
		/// underlying data store on behalf of the <see cref="DataEngine"/>.
		/// </summary>
		public string Operation { get { return this.operation; } set { this.operation = value; } }
	}

	/// <summary>
	/// This class encapsulates a call to read in additional or updated activity collections for given resources.
	/// </summary>
	public class FetchActivitiesContext : DataContext
	{
		private FrameInterval frameInterval;
		private AppointmentsSubsetCollection activities;
		private IList resources;

		/// <summary>
		/// Initializes a new instance of the <see cref="FetchActivitiesContext"/> class.
		/// </summary>
		/// <param name="frameInterval">Window of calendar days to populate activities for.</param>
		/// <param name="activities">New activity set to add to.</param>
		/// <param name="resources">List of resource to gather activities for.</param>
		public FetchActivitiesContext(FrameInterval frameInterval, AppointmentsSubsetCollection activities, IList resources)
		{
			this.Operation = "FetchActivities";
			if (frameInterval == null) throw new ArgumentNullException("FrameInterval", "All constructor parameters must be non-null");
			if (activities == null) throw new ArgumentNullException("ActivityCollection", "All constructor parameters must be non-null");
			if (resources == null) throw new ArgumentNullException("Resources", "All constructor parameters must be non-null");

			this.frameInterval = frameInterval;
			this.activities = activities;
			this.resources = resources;
		}

		/// <summary>
		/// Retrieve the window of calendar days to populate activities for.
		/// </summary>
		/// <value><see cref="FrameInterval"/> structure containing the start and end values.</value>
		public FrameInterval FrameInterval { get { return this.frameInterval; } }
		/// <summary>
		/// Retrieve the activities that will be used to populate with additional or updated activities.
		/// </summary>
		/// <value><see cref="ActivitiesCollection"/> derived from said collection</value>
		public AppointmentsSubsetCollection Activities { get { return this.activities; } }
		/// <summary>
		/// Retrieve the list of resources to populate calendars for.
		/// </summary>
		/// <value><see cref="Resource"/> objects</value>
		public IList Resources { get { return this.resources; } }
	}

	/// <summary>
	/// This class encapsulates a call to fetch one or more columns/resources.
	/// </summary>
	public class FetchResourcesContext : DataContext
	{
		private IList resources;		// List of resources to be filled
		private string activeResourceName = null;		// Provides a context for retrivals
		private Resource activeResource = null; // May be returned by source

		/// <summary>
		/// Initializes a new instance for a call to fetch the entire list of resources.
		/// </summary>
		/// <param name="resources">List of resources to fill with resource retrieval.</param>
		public FetchResourcesContext(IList resources)
			:
			this(resources, null)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="FetchResourcesContext"/> class.
		/// </summary>
		/// <param name="resources">resources List of resources to fill with retrieval from source.</param>
		/// <param name="activeResourceName">Name of the particular resource to fetch or null.</param>
		public FetchResourcesContext(IList resources, string activeResourceName)
		{
			this.Operation = activeResourceName == null ? "FetchResources" : "FetchResource";
			if (resources == null) throw new ArgumentNullException("Resources", "All constructor parameters must be non-null");

			this.resources = resources;
			this.activeResourceName = activeResourceName;
		}
		
		/// <summary>
		/// Retrieve the list of resources to fill with retrieval from source.
		/// </summary>
		/// <value><see cref="IList"/> AppointmentResource</value>
		public IList Resources { get { return this.resources; } }
		
		/// <summary>
		/// Retrieve the name of the particular resource to fetch or null.
		/// </summary>
		/// <value>DataEngine should be prepared to namespace resources</value>
		public string ActiveResourceName { get { return this.activeResourceName; } }
		
		/// <summary>
		/// Gets or sets the '<see cref="Resource"/> object that the <see cref="DataEngine"/>
		/// has retrieved for the current <see cref="DataContext"/>.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// This property is set by the <see cref="DataEngine"/> when populating a <see cref="FetchResourcesContext"/> 
		/// with data from an underlying data source, when the context is classed for a single
		/// <see cref="Resource"/> object, with the <see cref="ActiveResourceName"/> property.
		/// </p>
		/// </remarks>
		public Resource ActiveResource {
			get { return ( this.activeResourceName == null ) ? null : this.activeResource; }
			set {
				if ( this.activeResourceName == null && value != null )
					this.activeResourceName = value.Name;
				this.activeResource = value;
			}
		}
	}

	/// <summary>
	/// This class encapsulates a call to update an activity in an underlying data store.
	/// </summary>
	public class UpdateActivityContext : DataContext {
		private Activity activity;

		/// <summary>
		/// Initializes a new instance of the <see cref="UpdateActivityContext"/> class.
		/// </summary>
		/// <param name="activity">Updated <see cref="Activity"/> class to be persisted in the underlying source.</param>
		public UpdateActivityContext(Activity activity) {
			if ( activity == null ) throw new ArgumentNullException( "activity" );

			this.activity = activity;
			this.Operation = "UpdateActivity";
		}

		/// <summary>
		/// Retrieve the activity to persist in the underlying source.
		/// </summary>
		public virtual Activity Activity { get { return this.activity; } }
	}

	/// <summary>
	/// This class encapsulates a call to update a resource in an underlying data store.
	/// </summary>
	public class UpdateResourceContext : DataContext
	{
		private Resource resource;

		/// <summary>
		/// Initializes a new instance of the <see cref="UpdateResourceContext"/> class
		/// </summary>
		/// <param name="resource">Updated <see cref="Resource"/> object to persist to the underlying data store.</param>
		public UpdateResourceContext(Resource resource)
		{
			if (resource == null) throw new ArgumentNullException( "resource" );

			if (resource.Name == null || resource.Name.Length == 0) throw new ArgumentException(SR.GetString("LE_UpdateResourceContext_ResourceNameRequired"), "resource");
			
			// DataKey is always a string, if provided.
			string dataKey = resource.DataKey as string;
			if (resource.Name.CompareTo(SR.GetString("UnassignedResource_DefaultName")) == 0 || dataKey == Resource.UnassignedResourceKey) throw new ArgumentException(SR.GetString("LE_UpdateResourceContext_CannotChangeUnassigned"), "resource");
			
			this.resource = resource;
			this.Operation = "UpdateResource";
		}

		/// <summary>
		/// Retrieves the <see cref="Resource"/> that needs to be persisted..
		/// </summary>
		/// <value><see cref="Resource"/> object instance of a <see cref="Resource"/></value>
		public Resource Resource { get { return this.resource; } }
	}

	/// <summary>
	/// This class encapsulates a call to update a resource snooze list.
	/// </summary>
	public class UpdateSnoozeContext : DataContext 
	{
		private Snooze snooze;
		private IList snoozeList;
		private string activeResourceName;
		
		/// <summary>
		/// Initializes a new instance of the <see cref="UpdateSnoozeContext"/> class
		/// </summary>
		/// <param name="snooze">The <see cref="Snooze"/> object to persist.</param>
		/// <param name="snoozeList">The Resource's List of <see cref="Snooze"/> objects.</param>
		/// <param name="activeResourceName">Snooze name.</param>
		public UpdateSnoozeContext(  Snooze snooze, 
									 IList snoozeList, 
									 string activeResourceName ) {
			this.snooze = snooze;
			this.snoozeList = snoozeList;
			this.activeResourceName = activeResourceName;
			this.Operation = "UpdateSnooze";
		}

		/// <summary>
		/// Returns the <see cref="Snooze"/> object being updated.
		/// </summary>
		public Snooze Snooze { get { return this.snooze; } }
		/// <summary>
		/// Retrieve the list of snoozes associated with the Resource.
		/// </summary>
		/// <value><see cref="IList"/> of <see cref="Snooze"/> objects</value>
		public IList SnoozeList {
			get { return this.snoozeList; }
		}
		/// <summary>
		/// Retrieve the name of the Resource the snooze belongs to.
		/// </summary>
		/// <value>string objects. Might be null in the context of Appointment based snoozes.</value>
		public string ActiveResourceName {
			get { return this.activeResourceName; }
		}
	}

	/// <summary>
	/// This class encapsulates a call to add a new activity in an underlying data store.
	/// </summary>
	public class AddActivityContext : DataContext {
		private Activity activity;
		private string organizerName;
		
		/// <summary>
		/// Initializes a new instance of the <see cref="AddActivityContext"/> class.
		/// </summary>
		/// <param name="activity">Activity object to add to the underlying data store.</param>
		/// <param name="activeResourceName">Name of the <see cref="Resource"/> to assign organizer-ship to.</param>
		public AddActivityContext( Activity activity, string activeResourceName ) {
			this.activity = activity;

			if ( activeResourceName == null || activeResourceName.Length == 0 )
				this.organizerName = SR.GetString("UnassignedResource_DefaultName");
			else
				this.organizerName = activeResourceName;

			this.Operation = "AddActivity";
		}

		/// <summary>
		/// Retrieve the new <see cref="Activity"/> to persist in the underlying source.
		/// </summary>
		public virtual Activity Activity { get { return this.activity; } }
		/// <summary>
		/// Retrieve the name of the <see cref="Resource"/> to assign organizer-ship to.
		/// </summary>
		/// <value><see cref="Resource"/> object to dereference organizer-ship to.</value>
		public string OrganizerName { get { return this.organizerName; } }
	}

	/// <summary>
	/// This class encapsulates a call to add a new resource in an underlying data store.
	/// </summary>
	public class AddResourceContext : DataContext
	{
		private Resource resource;

		/// <summary>
		/// Initializes a new instance of the <see cref="AddResourceContext"/> class
		/// </summary>
		/// <param name="resource"><see cref="Resource"/> instance to add to the underlying data store.</param>
		public AddResourceContext(Resource resource)
		{
			if (resource == null) throw new ArgumentNullException( "resource" );
			if (resource.Name == null || resource.Name.Length == 0) throw new ArgumentException(SR.GetString("LE_UpdateResourceContext_ResourceNameRequired"), "resource");
			
			this.resource = resource;
			this.Operation = "AddResource";
		}

		/// <summary>
		/// Retrieves the <see cref="Resource"/> that needs to be persisted.
		/// </summary>
		/// <value><see cref="Resource"/> object instance of a <see cref="Resource"/></value>
		public Resource Resource { get { return this.resource; } }
	}

	/// <summary>
	/// This class encapsulates a call to remove an activity from an underlying data store.
	/// </summary>
	public class RemoveActivityContext : DataContext {
		private static readonly string OPERATION_NAME = "DeleteActivity";

		private string dataKey;
		private Activity activity;
		private string recurrenceKey;

		/// <summary>
		/// Initializes a new instance of the <see cref="RemoveActivityContext"/> class
		/// </summary>
		/// <param name="dataKey">unique id object to determine the activity to remove.</param>
		public RemoveActivityContext(string dataKey) {
			this.dataKey = dataKey;
			this.recurrenceKey = null;
			this.Operation = RemoveActivityContext.OPERATION_NAME;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="RemoveActivityContext"/> class
		/// </summary>
		/// <param name="dataKey">unique id object to determine the activity to remove.</param>
		/// <param name="recurrenceKey">Key used to obtain a specific recurrence object from a data source</param>
		public RemoveActivityContext(string dataKey, string recurrenceKey) {
			this.dataKey = dataKey;
			this.recurrenceKey = recurrenceKey;
			this.Operation = RemoveActivityContext.OPERATION_NAME;
		}

		/// <summary>
		/// Retrieve the unique id object to determine the activity to remove.
		/// </summary>
		/// <value>
		/// Any object that lines up with a datakey column on the schedules activity data source
		/// </value>
		public string DataKey { get { return this.dataKey; } }
		/// <summary>
		/// Property used to get/set the Activity to be removed.
		/// Needed for the PropertyBrowser Collection Editor to delete Appointment items.
		/// </summary>
		/// <value> <see cref="Activity"/> <see cref="Appointment"/> </value>
		public Activity Activity { get { return this.activity; } set { this.activity = value; } }
		/// <summary>
		/// Key used to obtain a specific recurrence object from a data source.
		/// </summary>
		/// <value> Any object that lines up with the recurrence key column on the schedules activity datasource.</value>
		public string RecurrenceKey { get { return this.recurrenceKey; } }
	}

	/// <summary>
	/// This class encapsulates a call to remove a resource in an underlying data store.
	/// </summary>
	public class RemoveResourceContext : DataContext
	{
		private string resourceName;

		/// <summary>
		/// Initializes a new instance of the <see cref="RemoveResourceContext"/> class
		/// </summary>
		/// <param name="resourceName">Name of the resource to remove.</param>
		public RemoveResourceContext(string resourceName) {
            if ( resourceName == null ) 
                throw new ArgumentNullException( "resourceName" );

            if ( resourceName.Length == 0 )
                throw new ArgumentException( "resourceName" );

			if (resourceName.CompareTo(SR.GetString("UnassignedResource_DefaultName")) == 0)
				throw new System.InvalidOperationException(SR.GetString("LE_RemoveResourceContext_CannotDeleteUnassigned"));
            
            this.resourceName = resourceName;
            this.Operation = "RemoveResource";
        }

		/// <summary>
		/// Retrieve the name of the resource to remove.
		/// </summary>
		public string ResourceName { get { return this.resourceName; } }
	}

	/// <summary>
	/// This class encapsulates a call to remove a reminder from an underlying data store.
	/// </summary>
	public class UpdateRemindersContext : DataContext {
		private string dataKey;
		private DateTime lastOccurrenceDateTimeUtc = DateTime.MinValue;
		private int status;
		private string activeResourceName;

		private void InitializeKeyFields(string extendedDataKey) {
			int lastUnderscoreIndex = extendedDataKey.LastIndexOf('_');

			if (lastUnderscoreIndex > 0) {
				this.dataKey = extendedDataKey.Substring(0, lastUnderscoreIndex);

				this.lastOccurrenceDateTimeUtc = DateTime.ParseExact(extendedDataKey.Substring(lastUnderscoreIndex+1), "yyyyMMddHHmm", System.Globalization.CultureInfo.InvariantCulture);
			}
			else
				this.dataKey = extendedDataKey;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="UpdateRemindersContext"/> class.
		/// </summary>
		/// <param name="dataKey">DataKey or extended DataKey of the Activity the snooze concerns.</param>
		/// <param name="status">New <see cref="Status"/></param>
		/// <param name="activeResourceName">Person the snooze stack concerns.</param>
		public UpdateRemindersContext(string dataKey, int status, string activeResourceName) {
			this.InitializeKeyFields(dataKey);
			this.status = status;
            this.activeResourceName = activeResourceName;
			this.Operation = "UpdateReminder";
		}

		#region Properties

		/// <summary>
		/// Gets the <see cref="Activity"/> to remove the reminder from. This will be a unique object
		/// only if the activity is not a recurring one.
		/// </summary>
		public string DataKey { get { return this.dataKey; } }

		/// <summary>
		/// Retrieves the <see cref="SnoozeStatus"/> for the <see cref="Reminder"/> being updated.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// In the cases where the <see cref="Status"/> of the reminder is <see cref="SnoozeStatus.Snoozed"/>, a new
		/// <see cref="Reminder"/> will be created for the <see cref="Snooze"/> and the 
		/// <see cref="Activity"/> to add a new entry into the data store.
		/// </p>
		/// <p class="body">
		/// In the cases where the <see cref="Status"/> of the reminder is <see cref="SnoozeStatus.Dismissed"/>, 
		/// the <see cref="Snooze"/> should be marked as dismissed so that it won't display in any subsequent client 
		/// reminder notification pane.
		/// </p>
		/// <p class="body">
		/// Be aware, that the <b>Reminder</b> will refer to the entire list of reminders for
		/// different 
		/// <see cref="Activity"/> objects, so the snooze that is being updated will be the first 
		/// element in the <see cref="Snoozes"/> collection with a <see cref="SnoozeStatus"/>
		/// of <see cref="SnoozeStatus.Snoozed"/>.
		/// </p>
		/// </remarks>
		public int Status { get { return this.status; } }

        /// <summary>
        /// Retrieve the name of the Resource the snooze belongs to.
        /// </summary>
        /// <value>string objects. Might be null in the context of Appointment based snoozes.</value>
        public string ActiveResourceName {
            get { return this.activeResourceName; }
        }

		/// <summary>
		/// Last occurrence of the Reminder according to the start date.
		/// </summary>
		public DateTime LastReminderStartDateTimeUtc { get { return this.lastOccurrenceDateTimeUtc; } }

		#endregion // Properties
	}

	/// <summary>
	/// This class encapsulates a call to fetch the list of reminders from an underlying data store.
	/// </summary>
	public class FetchRemindersContext : DataContext
	{
		private Resource resource;
		private AppointmentsSubsetCollection activities;
		private IList snoozelist;
		private SmartDate expireTime;
		private TimeSpan lookAheadInterval;
		private TimeSpan defaultReminderInterval;
		private SnoozePersistenceType snoozePersistenceType = SnoozePersistenceType.ControlState;

		/// <summary>
		/// Initializes a new instance of the <see cref="FetchRemindersContext"/> class.
		/// </summary>
		/// <param name="resource">Refers to the namespace the Reminders refer to</param>
		/// <param name="activities">Unpopulated collection to sort the reminders into.</param>
		/// <param name="snoozelist">IList object containing Snoozes for the current resource.</param>
		/// <param name="expireTime">Latest time considered for a reminder.</param>
		/// <param name="lookAheadInterval">Time interval arround the <paramref name="expireTime"/> that also should be considered for reminders.</param>
		/// <param name="defaultReminderInterval">Default reminder for activities without its own reminder interval</param>
		public
		FetchRemindersContext(Resource resource, AppointmentsSubsetCollection activities, IList snoozelist, SmartDate expireTime, TimeSpan lookAheadInterval, TimeSpan defaultReminderInterval)
		{
			if (resource == null) throw new ArgumentNullException("Resource", "All constructor parameters must be non-null");
			if (activities == null) throw new ArgumentNullException("ActivitySubsetCollection", "All constructor parameters must be non-null");
			if (expireTime == null) throw new ArgumentNullException("SmartDate", "All constructor parameters must be non-null");

			this.resource = resource;
			this.activities = activities;
			this.snoozelist = snoozelist;
			this.expireTime = expireTime;
			this.lookAheadInterval = lookAheadInterval;
			this.defaultReminderInterval = defaultReminderInterval;
			this.Operation = "FetchReminders";
		}

		/// <summary>Resource the Reminders refer to.</summary>
		/// <value><see cref="Resource"/> the namespace value should be used to name any <see cref="Reminder"/> collections.</value>
		public Resource Resource { get { return this.resource; } }

		/// <summary>
		/// Reminders will be sorted into this structure.
		/// </summary>
		/// <value>Empty <see cref="ActivitiesCollection"/> of <see cref="Activity"/> objects.</value>
		public AppointmentsSubsetCollection Activities { get { return this.activities; } }

		/// <summary>
		/// Retrive the Existing Snooze collection.
		/// </summary>
		public IList SnoozeList { get { return this.snoozelist; } }

		/// <summary>
		/// Retrieve the latest start date of a <see cref="Reminder"/> to consider.
		/// </summary>
		/// <value>time of latest fade off</value>
		public SmartDate ExpireTime { get { return this.expireTime; } }

		/// <summary>
		/// Retrieve the time interval around the <see cref="ExpireTime"/> that will still be used to
		/// construct reminders to include activities that started before the arbitrary expire time. 
		/// </summary>
		/// <value>time interval</value>
		public TimeSpan LookAheadInterval { get { return this.lookAheadInterval; } }

		/// <summary>
		/// Retrieve the default reminder interval for activities with no user reminder
		/// but support for recurrences which are only allowed to persist one pending
		/// reminder at any given time.
		/// </summary>
		public TimeSpan DefaultReminder { get { return this.defaultReminderInterval; } }

		/// <summary>
		/// Retrieve the where the reminders were stored in.
		/// </summary>
		/// <value>SnoozePersistenceType attribute which is null/Nothing for ControlState Persistence, 
		/// otherwise is the value of the data key for the snooze's data store. </value>
		public SnoozePersistenceType SnoozePersistenceType {
			get { return this.snoozePersistenceType; }
			set { this.snoozePersistenceType = value; }
		}
	}

	/// <summary>
	/// This class encapsulates call to read in additional or updated recurrence data collections for given resources.
	/// </summary>
	public class FetchRecurrencesContext : DataContext
	{
		/// <summary>
		/// Provides a means of specifying the time frames of the requested recurrences using 
		/// two smart date objects. 
		/// </summary>
		private struct FrameInterval
		{
			/// <summary>
			/// Represents the start SmartDate value.
			/// </summary>
			public SmartDate StartDate;
			/// <summary>
			/// Represents the end SmartDate.
			/// </summary>
			public SmartDate EndDate;
		}

		private Resource resource;
		private IList recurrenceList;
		private FrameInterval frame;

		Hashtable keysToListIndexes;

		/// <summary>
		/// Initializes a new instence of the <see cref="FetchRecurrencesContext"/> class. At this time, we do not
		/// store the resulting recurrences in the variance list since that call may be used to 
		/// perform a query on variances for the RootActivity of the RecurrenceList.
		/// </summary>
		/// <param name="resource">Resource to pass to the data engines to scope its queries.</param>
		/// <param name="frameIntervalStart">Lower bound of the date range to which search should be restricted to.</param>
		/// <param name="frameIntervalEnd">Upper bound of the date range to which the search should be restricted to.</param>
		public
		FetchRecurrencesContext(Resource resource, SmartDate frameIntervalStart, SmartDate frameIntervalEnd)
			:
			this(resource, frameIntervalStart, frameIntervalEnd, null)
		{
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="FetchRecurrencesContext"/> class.
		/// </summary>
		/// <param name="resource">Resource to pass to the data engines to scope its queries.</param>
		/// <param name="frameIntervalStart">Lower bound of the date range to which search should be restricted to.</param>
		/// <param name="frameIntervalEnd">Upper bound of the date range to which the search should be restricted to.</param>
		/// <param name="recurrenceList">List of recurrence objects to populate.</param>
		public FetchRecurrencesContext(Resource resource, SmartDate frameIntervalStart, SmartDate frameIntervalEnd, IList recurrenceList)
		{
			// A null recurrence list is replaced by a temporary array list.
			if (recurrenceList == null)
				recurrenceList = new ArrayList(); 

			if (resource == null) throw new ArgumentNullException("Resource", "All constructor parameters must be non-null.");
			if (frameIntervalStart == null) throw new ArgumentNullException("StartDate", "All constructor parameters must be non-null.");
			if (frameIntervalEnd == null) throw new ArgumentNullException("EndDate", "All constructor parameters must be non-null.");
			
			this.resource = resource;
			this.recurrenceList = recurrenceList;
			
			this.frame.StartDate = frameIntervalStart;
			this.frame.EndDate = frameIntervalEnd;

			this.keysToListIndexes = new Hashtable();

			this.Operation = "FetchRecurrences";
		}

		/// <summary>
		/// Retrieve the resource to pass to the data engines to scope its queries.
		/// </summary>
		/// <value><see cref="Resource"/> object.  DataEngines should namespace assuming views are built on resources in this object.</value>
		public Resource Resource { get { return this.resource; } }

		/// <summary>
		/// Collection of activities to populate with new recurrences.
		/// </summary>
		public IList Recurrences { get { return this.recurrenceList; } }

		/// <summary>
		/// Lower bound of the date range to which search should be restricted to.
		/// </summary>
		/// <value>SmartDate value with empty, null or null-equivalent times to be ignored.</value>
		public SmartDate StartDate { get { return this.frame.StartDate; } }

		/// <summary>
		/// Upper bound of the date range to which the search should be restricted to.
		/// </summary>
		/// <value>SmartDate value with empty, null or null-equivalent times to be ignored.</value>
		public SmartDate EndDate { get { return this.frame.EndDate; } }

		/// <summary>
		/// Get the recurrence associated with the given key, if one exists. May return null.
		/// </summary>
		/// <param name="key">Key used as a primary key to find the target record.</param>
		/// <returns></returns>
		internal Recurrence GetRecurrenceByKey(string key)
		{
			if ("-999".CompareTo(key) == 0)
				return null;

			if (this.keysToListIndexes.Count != this.recurrenceList.Count)
				this.RebuildKeysToListIndexes(this.recurrenceList);

			key = key == null ? string.Empty : key.ToLower();

			if (!this.keysToListIndexes.Contains(key))
				return null;

			return this.recurrenceList[(int)this.keysToListIndexes[key]] as Recurrence;
		}

		private void
		RebuildKeysToListIndexes(IList sourceList)
		{
			this.keysToListIndexes.Clear();

			for (int index = 0, count = sourceList.Count; index < count; ++index)
			{
				var obj = sourceList[index] as WebDataObject;

                if (obj != null && obj.Key != null && this.keysToListIndexes.ContainsKey(obj.Key.ToLower()) == false)
					this.keysToListIndexes.Add(obj.Key.ToLower(), index);
			}
		}
	}

	/// <summary>
	/// This class encapsulates call to read in additional or updated variance data collections for given resources.
	/// </summary>
	public class FetchVariancesContext : DataContext
	{		
		/// <summary>
		/// Provides a means of specifying the time frames of the requested variances using 
		/// two smart date objects. 
		/// </summary>
		private struct FrameInterval
		{
			/// <summary>
			/// Represents the start SmartDate value.
			/// </summary>
			public SmartDate StartDate;
			/// <summary>
			/// Represents the end SmartDate.
			/// </summary>
			public SmartDate EndDate;
		}

		private Resource resource;
		private ActivitiesCollection activities;
		private IList varianceList;
		private FrameInterval frame;

		/// <summary>
		/// Initializes a new instance of the class.
		/// </summary>
		/// <param name="activities">CItem for which variances and recurrences should be sought.</param>
		/// <param name="resource">Clue to the <see cref="WebDataEngine"/> to namespace variances documented by this context</param>
		/// <param name="frameIntervalStart">Lower bound of the date range to which search should be restricted to.</param>
		/// <param name="frameIntervalEnd">Upper bound of the date range to which the search should be restricted to.</param>
		/// <param name="variancesList">List of variance objects to fill.</param>
		public FetchVariancesContext(ActivitiesCollection activities, Resource resource, SmartDate frameIntervalStart, SmartDate frameIntervalEnd, IList variancesList)
		{
			if (variancesList == null)
				variancesList = new ArrayList();

			if (activities == null && this.varianceList == null) throw new ArgumentNullException("Activities", "All constructor parameters must be non-null.");
			if (resource == null) throw new ArgumentNullException("Resource", "All constructor parameters must be non-null.");
			if (frameIntervalStart == null) throw new ArgumentNullException("StartDate", "All constructor parameters must be non-null.");
			if (frameIntervalEnd == null) throw new ArgumentNullException("EndDate", "All constructor parameters must be non-null.");

			this.resource = resource;
			this.activities = activities;
			this.varianceList = variancesList;
			
			this.frame.StartDate = frameIntervalStart;
			this.frame.EndDate = frameIntervalEnd;

			this.Operation = "FetchVariances";
		}

		/// <summary>
		/// Retrive the namespace for the recurrences.
		/// </summary>
		public Resource Resource { get { return this.resource; } }

		/// <summary>
		/// Collection of variances to populate.
		/// </summary>
		public IList Variances { get { return this.varianceList; } }

		/// <summary>
		/// Indicates if this context has a non-empty activities collection
		/// </summary>
		public bool HasActivities { get { return this.activities != null && this.activities.Count > 0; } }

		/// <summary>
		/// CItem for which variances and recurrences should be sought.
		/// </summary>
		/// <value><see cref="ActivityCollection"/> of <see cref="Activity"/> object, where <see cref="Activity.Kind"/> is 
		/// <see cref="ActivityKind.Normal"/>.</value>
		public ActivitiesCollection Activities { get { return this.activities; } }

		/// <summary>
		/// Lower bound of the date range to which search should be restricted to.
		/// </summary>
		/// <value>SmartDate value with empty, null or null-equivalent times to be ignored.</value>
		public SmartDate StartDate { get { return this.frame.StartDate; } }

		/// <summary>
		/// Upper bound of the date range to which the search should be restricted to.
		/// </summary>
		/// <value>SmartDate value with empty, null or null-equivalent times to be ignored.</value>
		public SmartDate EndDate { get { return this.frame.EndDate; } }
	}

	/// <summary>
	/// This class encapsulates a call to add a new variance in an underlying data store.
	/// </summary>
	public class AddVarianceContext : AddActivityContext
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="AddVarianceContext"/> class
		/// </summary>
		/// <param name="appointmentVariance">Not null!</param>
		/// <param name="activeResourceName">Name of the resource to make organizer or null to make 
		/// the resource organizer the unassigned resource</param>
		public AddVarianceContext(AppointmentVariance appointmentVariance, string activeResourceName) : base(appointmentVariance, activeResourceName)
		{
			this.Operation = "AddVariance";
		}
		
		/// <summary>
		/// Retrieves the <see cref="AppointmentVariance"/> that needs to be persisted.
		/// </summary>
		/// <value><see cref="AppointmentVariance"/> object instance of a <see cref="AppointmentVariance"/></value>
		public AppointmentVariance Variance { get { return this.Activity as AppointmentVariance; } }
		/// <summary>
		/// Retrieves the <see cref="AppointmentVariance"/> that needs to be persisted.
		/// </summary>
		/// <value><see cref="AppointmentVariance"/> object instance of a <see cref="AppointmentVariance"/></value>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override Activity Activity { get { return base.Activity; } }
	}

	/// <summary>
	/// This class encapsulates a call to update an activity in an underlying data store.
	/// </summary>
	public class UpdateVarianceContext : UpdateActivityContext
	{
		/// <summary>
		/// Initializes a new instance of the <see cref="UpdateVarianceContext"/> class.
		/// </summary>
		/// <param name="appointmentVariance">Updated <see cref="AppointmentVariance"/> class to be persisted in the underlying source.</param>
		public UpdateVarianceContext(AppointmentVariance appointmentVariance) : base(appointmentVariance)
		{
			this.Operation = "UpdateVariance";
		}
		
		/// <summary>
		/// Retrieves the <see cref="AppointmentVariance"/> that needs to be persisted.
		/// </summary>
		/// <value><see cref="AppointmentVariance"/> object instance of a <see cref="AppointmentVariance"/></value>
		public AppointmentVariance Variance { get { return this.Activity as AppointmentVariance; } }
		/// <summary>
		/// Retrieves the <see cref="AppointmentVariance"/> that needs to be persisted.
		/// </summary>
		/// <value><see cref="AppointmentVariance"/> object instance of a <see cref="AppointmentVariance"/></value>
		[EditorBrowsable(EditorBrowsableState.Never)]
		public override Activity Activity { get { return base.Activity; } }
	}

	/// <summary>
	/// This class encapsulates a call to remove a variance from an underlying data store.
	/// </summary>
	/// <remarks> 
	/// <p class="body">
	/// The variance is removed using its data key and it's rootactivity's data key, along with the recurrencekey for
	/// more effieceint lookup. The removed variances ties the occurrence to the series.
	/// </p>
	/// </remarks>
	public class RemoveVarianceContext : RemoveActivityContext
	{
		private static readonly string OPERATION_NAME = "RemoveVariance";
		
		private string rootActivityKey;
		private SmartDate originalStartDateTimeUtc;

		private bool isDeleteAll;
		private Guid varianceKey;
		
		private object rootActivityTs;

		/// <summary>
		/// Initializes a new instance of the <see cref="RemoveVarianceContext"/> class.
		/// </summary>
		/// <param name="dataKey">DataKey specifying the target occurrence.</param>
		/// <param name="rootActivityKey">DataKey specifying the parent series.</param>
		/// <param name="recurrenceKey">Used to acquire recurrence using target key on an efficiency basis.</param>
		/// <param name="originalStartDateTimeUtc">Original start time of the removed occurrence which should
		/// match the excluded date record in the recurrence on the series record for sufficient
		/// verification.</param>
		public RemoveVarianceContext(string dataKey, string rootActivityKey, string recurrenceKey, SmartDate originalStartDateTimeUtc) : base(dataKey, recurrenceKey)
		{
			this.Operation = RemoveVarianceContext.OPERATION_NAME;

			this.rootActivityKey = rootActivityKey;
			this.rootActivityTs = null;
			this.originalStartDateTimeUtc = originalStartDateTimeUtc;

			if (dataKey == null || dataKey.Length == 0) throw new ArgumentNullException("dataKey");
			if (rootActivityKey == null || rootActivityKey.Length == 0) throw new ArgumentNullException("rootActivityKey");
			if (recurrenceKey == null || recurrenceKey.Length == 0) throw new ArgumentNullException("recurrenceKey");

			for (int i = 0; i < dataKey.Length; i++)
				if (!Char.IsDigit(dataKey[i]))
					throw new ArgumentException("dataKey");
			
			for (int i = 0; i < rootActivityKey.Length; i++)
				if (!Char.IsDigit(rootActivityKey[i]))
					throw new ArgumentException("rootActivityKey");
			
			for (int i = 0; i < recurrenceKey.Length; i++)
				if (!Char.IsDigit(recurrenceKey[i]))
					throw new ArgumentException("recurrenceKey");

			this.isDeleteAll = false;
			this.varianceKey = Guid.Empty;
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="RemoveVarianceContext"/> class.
		/// </summary>
		/// <param name="rootActivityKey">DataKey specifying the parent series.</param>
		/// <param name="varianceKey">Identifying key of the variances being deleted.</param>
		/// <remarks>
		/// <p class="body">
		/// This version of the constructor requires that each variance have a unique 
		/// identifying key since all variances in a collection associated with 
		/// an <see>ActivitiesCollection</see> collection will be deleted.
		/// </p>
		/// </remarks>
		public RemoveVarianceContext(string rootActivityKey, Guid varianceKey) : base(rootActivityKey)
		{
			this.Operation = RemoveVarianceContext.OPERATION_NAME + "s";
			
			this.rootActivityKey = rootActivityKey;
			this.rootActivityTs = null;
			this.varianceKey = varianceKey;
			this.isDeleteAll = true;
		}
		
		/// <summary>
		/// Retrive the datakey of the root activity that the variance being removed belongs to.
		/// </summary>
		public string RootActivityKey { get { return this.rootActivityKey; } }

		/// <summary>
		/// Gets or sets the data value of the RootActivity's Timestamp column.
		/// </summary>
		/// <remarks>
		/// <p class="body">
		/// This property is set by the <see cref="DataEngine"/> when instantiating
		/// or populating a <see cref="RemoveVarianceContext"/> instance.
		/// </p>
		/// <p class="note">
		/// <b>Note: </b> The timestamp column within an updatable data source table record
		/// marks a record that should be unique for each transaction in the
		/// context of operations performed against the record.
		/// </p>
		/// </remarks>
		public object RootActivityTimestamp { 
			get { return this.rootActivityTs; }
			set { this.rootActivityTs = value; }
		}
		
		/// <summary>
		/// Retrieve the original start time of the occurrence to be deleted so that 
		/// the exclusion date list can be updated in the root activity's recurrence.
		/// </summary>
		/// <value>SmartDate object.</value>
		public SmartDate OriginalStartDateTimeUtc { get { return this.originalStartDateTimeUtc; } }
		
		/// <summary>
		/// Returns true if the context is for deleting all variances of a given recurrence.
		/// Returns false if the context is for deleting a specific variance.
		/// </summary>
		public bool IsDeleteAll { get { return this.isDeleteAll; } }
		
		/// <summary>
		/// Retrive the identifier of the variance to be deleted.
		/// </summary>
		/// <value>Value is <c>Guid.Empty</c> if the <c>IsDeleteAll</c> property is <c>false</c>.</value>
		public Guid VarianceKey { get { return this.varianceKey; } }
	}

	/// <summary>
	/// This class encapsulates a call to add a new recurrence in an underlying data store.
	/// </summary>
	public class AddRecurrenceContext : DataContext
	{
		private Recurrence recurrence;
		private string dataKey;

		/// <summary>
		/// Initializes a new instance of the <see cref="AddRecurrenceContext"/> class
		/// </summary>
		/// <param name="recurrence"></param>
		public AddRecurrenceContext(Recurrence recurrence)
		{
			this.recurrence = recurrence;
			this.dataKey = null;
			this.Operation = "AddRecurrence";
		}

		/// <summary>
		/// Retrieves the <see cref="Recurrence"/> that needs to be persisted.
		/// </summary>
		/// <value><see cref="Recurrence"/> object instance of a <see cref="Recurrence"/></value>
		public Recurrence Recurrence { get { return this.recurrence; } }

		/// <summary>
		/// Gets or sets the primary key that uniquely references the <see cref="Rootactivity"/> of a given recurrence.
		/// </summary>
		/// <remarks>
		/// <p class="note">
		/// <c>DataKey</c> setter is used to implicitly update the data store with a new
		/// value for the primary key assigned to a newly persisted recurrence since a recurrence
		/// is always passed to the data store before its root activity.
		/// </p>
		/// </remarks>
		/// <value>Any arbitrary object that acts as a primary key column into a data source table.</value>
		public string DataKey {
			get { return this.dataKey; }
			set { this.dataKey = value; }
		}
	}

	/// <summary>
	/// This class encapsulates a call to update a recurrence in an underlying data store.
	/// </summary>
	public class UpdateRecurrenceContext : DataContext
	{
		internal enum SeriesMode
		{
			/// <summary>
			/// Indicates that an update to a recurrence or a recurrence's root activity 
			/// is to be written to a database record as a general update.
			/// </summary>
			Universal,
			/// <summary>
			/// Indicates that an update to a recurrence or a recurrence's root activity
			/// is to be writtent to a database record as a new "occurrence" and series
			/// registration.
			/// </summary>
			Split
		}

		private Activity rootActivity;
		private SeriesMode updateMode = SeriesMode.Universal;

		/// <summary>
		/// Initializes a new instance of the <see cref="UpdateRecurrenceContext"/> class.
		/// </summary>
		/// <param name="rootActivity">Root activity for the new recurrence.</param>
		public UpdateRecurrenceContext(Activity rootActivity) : this(rootActivity, SeriesMode.Universal)
		{
			// empty body
		}
		
		internal UpdateRecurrenceContext(Activity rootActivity, SeriesMode updateMode)
		{
			if (rootActivity == null) throw new ArgumentNullException("RootActivity", "All constructor parameters must be non-null.");
			
			this.rootActivity = rootActivity;
			this.updateMode = updateMode;
		}
		
		/// <summary>
		/// Get the activity that was updated.
		/// </summary>
		public Activity Activity { get { return this.rootActivity; } }
		
		internal SeriesMode UpdateMode { get { return this.updateMode; } }
	}

	/// <summary>
	/// This class encapsulates a call to remove a specific reccurence or all variances of it in its underlying data store
	/// </summary>
	/// <remarks> 
	/// <p class="body">
	/// It can be used to remove a recurrence, all variances of it, or alternatively, 
	/// a specific variance of it. 
	/// <br/>
	/// To remove the recurrence only and no variances, pass in the activity key as the first parameter 
	/// to the constructor, and pass in null for the other 2 parameters. 
	/// <br/>
	/// To remove the recurrence and all variances, pass in the activity key as the first parameter 
	/// to the constructor, pass in the recurrence key as the second parameter and pass in null for the third parameter. 
	/// <br/>
	/// If you only want to remove a specific variance, not the recurrence nor any of the other recurrences,
	/// then pass in the rootactivity key as the 1st parameter to the constructor, recurrence key as the 2nd,
	/// and the variance key as the 3rd (or Guid.Empty for DeleteVariance mode)
	/// </p>
	/// </remarks>
	public class RemoveRecurrenceContext : DataContext
	{
		private static readonly string OPERATION_NAME = "DeleteRecurrence";

		private string activityKey;
		private string recurrenceKey;
		private Guid varianceKey;

		/// <summary>
		/// Instantiates the RemoveRecurrenceContext
		/// </summary>
		/// <param name="activityKey">primary key of the activity to be removed</param>
		/// <param name="recurrenceKey">primary key of the recurrence</param>
		/// <param name="varianceKey">key to the variance (or Guid.Empty)</param>
		public
		RemoveRecurrenceContext(string activityKey, string recurrenceKey, Guid varianceKey)
		{
			this.activityKey = activityKey;
			this.recurrenceKey = recurrenceKey;
			this.varianceKey = varianceKey; // Guid.Empty for DeleteRecurrence mode

			this.Operation = RemoveRecurrenceContext.OPERATION_NAME;
		}

		/// <summary>
		/// Retrive the activity key.
		/// </summary>
		public string ActivityKey { get { return this.activityKey; } }
		
		/// <summary>
		/// Retrive the recurrence key.
		/// </summary>
		public string RecurrenceKey { get { return this.recurrenceKey; } }
		
		/// <summary>
		/// Retrive the variance key.
		/// </summary>
		/// <remarks>
		/// The value will be <c>Guid.Empty</c> unless the <c>RemoveRecurrenceContext</c>
		/// is being used to remove a variance.
		/// </remarks>
		public Guid VarianceKey { get { return this.varianceKey; } }
		
		/// <summary>
		/// Returns true if there are variances to be deleted.
		/// </summary>
		public bool HasVariances { get { return this.VarianceKey != Guid.Empty; } }
	}
}
