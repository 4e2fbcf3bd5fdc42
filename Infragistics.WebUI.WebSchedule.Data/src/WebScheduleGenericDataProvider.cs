/*
 * Connects a schedule control to arbitrary data: for activities, variances and resources it uses
 * either an ASP.NET data source control named by ID or a runtime object such as a DataSet, an
 * IListSource or an IEnumerable. Reads start in Fetch, which stores the request context in
 * _currentContext and goes through Fetch(id, source, member) and DataBindBySourceID or
 * DataBindBySource into OnDataSourceViewSelectCallback. That callback turns each record into an
 * appointment, resource or variance according to the context type. Writes run the other way: the
 * overridden add, update and remove methods build key and value dictionaries for a DataSourceView
 * when an ID is set, or otherwise edit rows of the runtime object through property descriptors.
 * Recurrence rules live in the activity's pattern column as a semicolon-separated string built by
 * EncodeRecurrence and parsed by DecodeRecurrence, and they can only be decoded after an
 * activities fetch has stored _activitiesContext.
 */
using System;
using System.Drawing.Design;
using System.ComponentModel;
using System.Web;
using System.Text;
using System.Web.Security;
using System.Net.Mail;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Reflection;
using System.Security.Permissions;
using System.Web.Caching;
using System.Data;



using Infragistics.WebUI.WebSchedule;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Design;


namespace Infragistics.WebUI.Data
{
	#region WebScheduleGenericDataProvider Class

	[IntellisenseTargetNamespaceAttribute("http://schemas.webschedule.example/ASPNET/WebControls/WebScheduleData")]
	[LicenseProvider(typeof(Infragistics.WebUI.Shared.UltraLicenseProvider))]
	[UltraLicense("WebScheduleOleDbDataProvider")]
	public class WebScheduleGenericDataProvider : WebScheduleDbProvider
	{
		#region Private Members
		/// <summary>
		/// Separates the nine fields of a recurrence pattern. EncodeRecurrence also writes one
		/// after the last field, so Split yields a trailing empty tenth segment that
		/// DecodeRecurrence never reads.
		/// </summary>
		private const char RecurrencePatternDelimiter = ';';
		/// <summary>
		/// Key passed to the base GetValue and SetValue for EnableConcurrencyChecks; changing it
		/// changes where the flag is kept.
		/// </summary>
		private const string EnableConcurrencyChecksId = "WS_GDP_Concurrency";
		// properties
		bool _requiresBindToNull = false;
		/// <summary>
		/// Runtime data sources, used only when the matching ID property is empty, because Fetch
		/// and every write path test the ID first.
		/// </summary>
		object _activityDataSource = null;
		object _resourceDataSource = null;
		object _varianceDataSource = null;
		/// <summary>
		/// Context of the operation in progress. Fetch always sets it, and UpdateActivity and
		/// UpdateVariance set it only with concurrency checks on. OnDataSourceViewSelectCallback
		/// reads it to decide what each record becomes, and GenericCallback reads it to build
		/// conflict events.
		/// </summary>
		Infragistics.WebUI.WebSchedule.DataContext _currentContext;
		/// <summary>
		/// Remembered from the last activities fetch. BindActivity adds the activities it accepts
		/// to its Activities list, and FetchRecurrences decodes patterns from that list, so an
		/// activities fetch must come before either.
		/// </summary>
		Infragistics.WebUI.WebSchedule.FetchActivitiesContext _activitiesContext;
		/// <summary>
		/// Last appointment written through the activity view in UpdateActivity. RemoveRecurrence
		/// uses its VarianceKey to find variance rows and does nothing while it is null.
		/// </summary>
		Activity _currentActivity = null;
		/// <summary>
		/// Activity or variance being updated with concurrency checks on; GenericCallback passes it
		/// as the sender of OnConcurrencyConflict.
		/// </summary>
		object _conflictObject = null;
		/// <summary>
		/// Makes UpdateReminder data-bind the schedule info only the first time it runs on this
		/// provider instance.
		/// </summary>
		bool _isDataBound = false;
		#endregion


		#region Properties
		/// <summary>
        /// This property is not used in generic data providers.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public string DataSourceID
        {
			get
			{
                // Both accessors throw, so even reading the property fails; data is located
                // through the three per-collection ID properties instead.
                throw new System.NotSupportedException(SR.GetString("LE_WebScheduleGenericDataProvider_DataSourceIDNotSupported"));
			}
			set
			{
                throw new System.NotSupportedException(SR.GetString("LE_WebScheduleGenericDataProvider_DataSourceIDNotSupported"));
			}
		}
		/// <summary>
		/// When true, the data provider will check each persistence transaction 
		/// against the timestamp value that is stored within the DataObject.
		/// </summary>
		[DefaultValue( false )]
		[LocalizedDescription("LD_WebScheduleGenericDataProvider_P_EnableConcurrencyChecks")]
		public bool EnableConcurrencyChecks
		{
			get 
			{
				// Reads as false until a value has been stored under the key.
				return (bool)base.GetValue(EnableConcurrencyChecksId, false);
			}
			set 
			{
				base.SetValue(EnableConcurrencyChecksId, value);
			}
		}        
		/// <summary>
        /// Gets or sets the ID of a control that will act as the Datasource for the activities collection. Please note, activity mappings must 
        /// be defined for this property to take effect.
        /// </summary>
        [IDReferenceProperty(typeof(DataSourceControl))]
        [LocalizedDescription("LD_WebScheduleGenericDataProvider_P_ActivityDataSourceID")]
        [TypeConverter("System.Web.UI.Design.WebControls.DataSourceIDConverter")]
        [LocalizedCategory("LC_Data")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [PersistenceMode(PersistenceMode.Attribute)]
        public string ActivityDataSourceID
        {
			get
			{
				// Never returns null: an ID that was never set reads as an empty string, which
				// every caller treats as having no data source control.
				object id = (object)this.ViewState["ActivityDataSourceID"];
				if ( id != null )
					return (string)id;

				return string.Empty;
			}
            set
            {
				// Only a change from a non-empty ID to null or empty raises the flag. For example,
				// setting "" while the ID is "src1" raises it, and setting "" while it is already
				// "" does not; the variance and resource setters follow the same rule.
				if ( string.IsNullOrEmpty( value ) && (string.IsNullOrEmpty(ActivityDataSourceID) == false ) )
				{
					this._requiresBindToNull = true;
				}
				this.ViewState["ActivityDataSourceID"] = value;
			}
		}

		/// <summary>
        /// Gets or sets the ID of a control that will act as the Datasource for the variances collection. Please note, variance mappings must 
        /// be defined for this property to take effect.
        /// </summary>
        [LocalizedCategory("LC_Data")]
        [LocalizedDescription("LD_WebScheduleGenericDataProvider_P_VarianceDataSourceID")]
        [TypeConverter("System.Web.UI.Design.WebControls.DataSourceIDConverter")]
        [IDReferenceProperty(typeof(DataSourceControl))]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [PersistenceMode(PersistenceMode.Attribute)]
        [DefaultValue("")]
        public string VarianceDataSourceID
        {
			get
			{
				object id = (object)this.ViewState["VarianceDataSourceID"];
				if ( id != null )
					return (string)id;

				return string.Empty;
			}
            set
            {
				if ( string.IsNullOrEmpty( value ) && (string.IsNullOrEmpty( VarianceDataSourceID ) == false ) )
				{
					this._requiresBindToNull = true;
				}
				this.ViewState["VarianceDataSourceID"] = value;
			}
		}

		/// <summary>
        /// Gets or sets the ID of a control that will act as the Datasource for the resource collection. Please note, resource mappings must 
        /// be defined for this property to take effect.
        /// </summary>
        [PersistenceMode(PersistenceMode.Attribute)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [DefaultValue("")]
        [LocalizedCategory("LC_Data")]
        [LocalizedDescription("LD_WebScheduleGenericDataProvider_P_ResourceDataSourceID")]
        [TypeConverter("System.Web.UI.Design.WebControls.DataSourceIDConverter")]
        [IDReferenceProperty(typeof(DataSourceControl))]
		public string ResourceDataSourceID
        {
			get
			{
				object id = (object)this.ViewState["ResourceDataSourceID"];
				if ( id != null )
					return (string)id;

				return string.Empty;
			}
            set
            {
				if ( string.IsNullOrEmpty( value ) && ( string.IsNullOrEmpty( ResourceDataSourceID ) == false ) )
				{
					this._requiresBindToNull = true;
				}
				this.ViewState["ResourceDataSourceID"] = value;
			}
		}


		/// <summary>
		/// Gets or sets the ActivityDataSource for the ScheduleInfo.  This property cannot be set if the 
		/// ActivityDataSourceID has a value.  Just as the DataSourceID property, the ActivityDataSource is used to 
		/// retrieve data to be displayed in the Scheduleinfo. The ActivityDataSource is a runtime only property.
		/// </summary>
		///		
        [Bindable(true)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        [DefaultValue(null)]
		public object ActivityDataSource
		{
			get
			{
				return this._activityDataSource;
			}
			set
			{
				// Only non-null values are validated. ValidateDataSource throws
				// InvalidOperationException for anything that is not an IListSource, IEnumerable
				// or IDataSource, and assigning null clears the source without a check; the
				// variance and resource setters behave the same way.
				if( value != null)
                    ValidateDataSource(value);

				_activityDataSource = value as object;
			}
		}
		/// <summary>
		/// Gets or sets the VarianceDataSource for the ScheduleInfo.  This property cannot be set if the 
		/// VarianceDataSourceID has a value.  Just as the DataSourceID property, the VarianceDataSource is used to 
		/// retrieve data to be displayed in the Scheduleinfo. The VarianceDataSource is a runtime only property.
		/// </summary>
		///
        [Bindable(true)]
        [Browsable(false)]
        [DefaultValue(null)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public object VarianceDataSource
		{
			get
			{
				return this._varianceDataSource;
			}
			set
			{
				if (value != null)
					ValidateDataSource(value);

				_varianceDataSource = value as object;
			}
		}

		/// <summary>
		/// Gets or sets the ResourceDataSource for the ScheduleInfo.  This property cannot be set if the 
		/// ResourceDataSourceID has a value.  Just as the DataSourceID property, the ResourceDataSource is used to 
		/// retrieve data to be displayed in the Scheduleinfo. The ResourceDataSource is a runtime only property.
		/// </summary>
        [DefaultValue(null)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Bindable(true)]
        [Browsable(false)]
        public object ResourceDataSource
		{
			get
			{
				return this._resourceDataSource;
			}
			set
			{

				if (value != null)
					ValidateDataSource(value);

				_resourceDataSource = value as object;
			}
		}

		/// <summary>
		/// Wraps _conflictObject. The view update paths set it just before calling Update, so
		/// GenericCallback can report which item hit the conflict.
		/// </summary>
		private object ConflictObject
		{
			get { return this._conflictObject; }
			set {
				this._conflictObject = value;
			}
		}
		#endregion

		#region Overridden Methods
		/// <summary>
		/// Looks for the activity whose DataKey equals the context's key, copies the context status
		/// onto it, turns its reminder off and writes it back through UpdateActivity. The loop
		/// stops at the first match, and nothing is written when no activity matches.
		/// </summary>
		internal override void UpdateReminder(UpdateRemindersContext context)
		{
			// The schedule info is data-bound first so that its Activities collection is filled
			// before the search. The flag keeps later reminder updates in the same request from
			// binding again.
			if (!this._isDataBound)
			{
				((Control)this.WebScheduleInfo).DataBind();
				this._isDataBound = true;
			}

			foreach (Activity activity in this.WebScheduleInfo.Activities)
			{
				if (activity.DataKey.Equals(context.DataKey))
				{
					activity.Status = (ActivityStatus)context.Status;
                    activity.EnableReminder = false;
					this.UpdateActivity(activity as Appointment);
					break;
				}
			}
		}

        /// <summary>
        /// Copies the root activity's VarianceKey onto the variance before it is stored.
        /// BindVariance later matches that key against the activities on WebScheduleInfo to rebuild
        /// the variance from its root.
        /// </summary>
        protected override void AddVariance(AddVarianceContext context)
        {
            AppointmentVariance variance = context.Variance;
            Guid varianceKey = variance.Recurrence.RootActivity.VarianceKey;
            variance.VarianceKey = varianceKey;
            AddVariance(variance);
        }

		/// <summary>
		/// The context is stored only with concurrency checks on, because GenericCallback attaches
		/// it to the conflict event. Otherwise _currentContext keeps whatever the last fetch set.
		/// </summary>
		protected override void UpdateVariance(UpdateVarianceContext context)
		{
			if(EnableConcurrencyChecks)
			{
				this._currentContext = context;
			}
            UpdateVariance(context.Variance);

        }

		/// <summary>
		/// Does not delete the variance row. It sets the row's status column to
		/// OutsideWebScheduleRange, keyed by the data key of the context's activity or, when the
		/// context has no activity, by the context's own DataKey.
		/// </summary>
		protected override void RemoveVariance(RemoveVarianceContext context)
		{
			IDictionary values = new System.Collections.Hashtable();
			IDictionary oldValues = new System.Collections.Hashtable();
			IDictionary keys = new System.Collections.Hashtable();
			object dataKey = (context.Activity == null) ? context.DataKey  : context.Activity.DataKey ;
			keys.Add( this.VarianceBinding.DataKeyMember, dataKey.ToString() );
			values.Add( this.VarianceBinding.StatusMember, ActivityStatus.OutsideWebScheduleRange );

			// With a source ID the status change goes through the variance view and is skipped
			// when the view cannot update. With a runtime source, DeleteVarianceDataRows sets the
			// same status on the first matching row.
			if ( this.VarianceDataSourceID != null && this.VarianceDataSourceID != string.Empty )
			{
				DataSourceView viewObject = GetDataSourceView( this.VarianceDataSourceID, this.VarianceBinding.DataMember );
				if ( viewObject.CanUpdate )
				{
					viewObject.Update( keys, values, oldValues, new DataSourceViewOperationCallback( GenericCallback ) );
				}
			} else if ( this._varianceDataSource != null) {
				// Validate and get list from datasource for intermediate objects
				DeleteVarianceDataRows( dataKey.ToString(), this._varianceDataSource, this.VarianceBinding.DataKeyMember, this.VarianceBinding.DataMember );
			}
		}

		/// <summary>
		/// Activities and variances both go to the private overloads below. Each of them writes
		/// through a data source control when its ID property is set and otherwise writes to the
		/// runtime object.
		/// </summary>
		protected override void UpdateActivity(UpdateActivityContext context)
		{
			if(EnableConcurrencyChecks)
			{
				this._currentContext = context;
			}
			this.UpdateActivity(context.Activity as Appointment);
		}

		/// <summary>
		/// Completion callback shared by every view insert, update and delete. Zero affected
		/// records with concurrency checks on counts as a conflict, and the event receives the
		/// exception, the stored context and ConflictObject. Returning false reports any exception
		/// as not handled back to the view.
		/// </summary>
		bool GenericCallback(int affectedRecords, Exception e)
		{
			if ( affectedRecords == 0 && this.EnableConcurrencyChecks)
			{
				DataProviderErrorEventArgs eventArgs = new DataProviderErrorEventArgs( e, this._currentContext, ErrorCondition.ConcurrencyConflict );
				OnConcurrencyConflict( this.ConflictObject, eventArgs );
			}

			return false;
		}

		protected override void AddActivity(AddActivityContext context)
		{
			this.AddActivity(context.Activity as Appointment);
		}


		/// <summary>
		/// Removal is keyed by the VarianceKey column rather than the data key. The view delete
		/// receives it as its key dictionary, and for a runtime source DeleteAppointmentDataRows
		/// removes each row whose value matches.
		/// </summary>
		protected override void RemoveActivity(RemoveActivityContext context)
		{
			IDictionary values = new System.Collections.Hashtable();
			IDictionary oldValues = new System.Collections.Hashtable();
			
            values.Add( this.AppointmentBinding.VarianceKeyMember, context.Activity.VarianceKey.ToString() );

			if ( this.ActivityDataSourceID != null && this.ActivityDataSourceID != string.Empty )
			{
                // Data bind
				DataSourceView viewObject = GetDataSourceView( this.ActivityDataSourceID, this.AppointmentBinding.DataMember );
                if (viewObject.CanDelete)
                {
                    viewObject.Delete(values, oldValues, new DataSourceViewOperationCallback(GenericCallback));
                }
			} else if (this._activityDataSource != null) {

				// try and remove the record via a source
				DeleteAppointmentDataRows( context.Activity.VarianceKey, this._activityDataSource, this.AppointmentBinding.VarianceKeyMember, this.AppointmentBinding.DataMember );
			}
		}

		/// <summary>
		/// Recurrences have no separate storage here: the rule travels in the activity's pattern
		/// column, which is written when the activity itself is added or updated.
		/// </summary>
		protected override void AddRecurrence(AddRecurrenceContext context)
		{
		}

		protected override void UpdateRecurrence(UpdateRecurrenceContext context)
		{
		}

		/// <summary>
		/// Depends on _currentActivity, which only UpdateActivity's view path sets, and deletes the
		/// variance rows carrying its VarianceKey. Before any such update, or with neither a
		/// variance ID nor a runtime variance source, it does nothing.
		/// </summary>
		protected override void RemoveRecurrence(RemoveRecurrenceContext context)
		{
			if ( this.VarianceDataSourceID != null && this.VarianceDataSourceID != string.Empty )
			{
                // Data bind
				DataSourceView viewObject = GetDataSourceView( this.VarianceDataSourceID, this.VarianceBinding.DataMember );
                if (viewObject.CanDelete && this._currentActivity != null)
                {
                    IDictionary keys = new System.Collections.Hashtable();
                    keys.Add(this.VarianceBinding.VarianceKeyMember, this._currentActivity.VarianceKey.ToString());
                    viewObject.Delete(keys, new System.Collections.Hashtable(), new DataSourceViewOperationCallback(GenericCallback));
                }
			}
            // Check datasource object
            else if (this.VarianceDataSource != null && this._currentActivity != null)
            {
                DeleteAppointmentDataRows(this._currentActivity.VarianceKey.ToString(), this.VarianceDataSource, VarianceBinding.VarianceKeyMember, this.VarianceBinding.DataMember);
            }
            
		}

		/// <summary>
		/// Resources can only be fetched; adding, updating or removing one throws
		/// NotSupportedException.
		/// </summary>
		protected override void UpdateResource(UpdateResourceContext context)
		{
			throw new NotSupportedException();
		}

		protected override void AddResource(AddResourceContext context)
		{
			throw new NotSupportedException();
		}
	
		protected override void RemoveResource(RemoveResourceContext context)
		{
			throw new NotSupportedException();
		}

		/// <summary>
		/// Stores the context before any data is read so that the select callback knows what each
		/// record becomes. It then dispatches on the Operation string: most operations need an
		/// exact match, any name starting with FetchResource goes to FetchResource, and an unknown
		/// or null operation does nothing.
		/// </summary>
		public override void Fetch(DataContext context)
		{
			this._currentContext = context;
			if(context.Operation == "FetchActivities")
			{
                FetchActivities((Infragistics.WebUI.WebSchedule.FetchActivitiesContext) context);
			}
			else if (context.Operation != null && context.Operation.StartsWith("FetchResource"))
			{
                FetchResource((Infragistics.WebUI.WebSchedule.FetchResourcesContext) context);
			}
            else if (context.Operation != null && context.Operation == "FetchReminders")
            {
                FetchReminders((Infragistics.WebUI.WebSchedule.FetchRemindersContext) context);
            }
            else if (context.Operation != null && context.Operation == "FetchRecurrences")
            {
                FetchRecurrences((Infragistics.WebUI.WebSchedule.FetchRecurrencesContext) context);
            }
            else if (context.Operation != null && context.Operation == "FetchVariances")
            {
                FetchVariances((Infragistics.WebUI.WebSchedule.FetchVariancesContext)context);
            }
		}

		/// <summary>
		/// The list is cleared first because the select callback stores this same context in
		/// _activitiesContext and BindActivity appends to its Activities.
		/// </summary>
		protected override void FetchActivities(FetchActivitiesContext context)
		{
			// clear activities
			context.Activities.Clear();

			// fetch activities
			Fetch( this.ActivityDataSourceID, this.ActivityDataSource, this.AppointmentBinding.DataMember );
		}

		protected override void FetchVariances(FetchVariancesContext context)
		{
			// fetch variances
			Fetch( this.VarianceDataSourceID, this.VarianceDataSource, this.VarianceBinding.DataMember );
		}

		protected override void FetchResource(FetchResourcesContext context)
		{
			// fetch resources
			Fetch( ResourceDataSourceID, ResourceDataSource, this.ResourceBinding.DataMember );
		}

		/// <summary>
		/// Reads no data source. It decodes recurrences from the activities of the last activities
		/// fetch and skips activities with an empty pattern and variances. A recurrence without its
		/// own DataKey takes the activity's DataKey, and the activity's RecurrenceKey is set to the
		/// same value as a string, which links the two.
		/// </summary>
		protected override void FetchRecurrences(FetchRecurrencesContext context)
		{
			if (this._activitiesContext == null || this._activitiesContext.Activities == null)
				return;

			foreach ( Activity activity in this._activitiesContext.Activities )
			{
				if (activity.RecurrencePattern == string.Empty || activity.IsVariance)
					continue;

				Recurrence recurrence = DecodeRecurrence( activity );
				if ( recurrence != null )
				{
					if (recurrence.DataKey == null || recurrence.DataKey == string.Empty)
					{
						recurrence.DataKey = activity.DataKey;
						activity.RecurrenceKey = activity.DataKey.ToString();
					}
					this.OnInitializeRecurrence( recurrence, context.Recurrences );
				}
			}

		}

        /// <summary>
        /// Re-reads the activity source only to reach the select callback. For a reminders context
        /// the callback does not bind the records; it rebuilds the reminder list from the
        /// activities already on WebScheduleInfo.
        /// </summary>
        protected void FetchReminders(FetchRemindersContext context)
        {
            Fetch(this.ActivityDataSourceID, this.ActivityDataSource, this.AppointmentBinding.DataMember);
        }

		#endregion

		#region DataSource
		/// <summary>
		/// Finds the control by walking outward through naming containers, then asks it for the
		/// view named by dataMember, or for "DefaultView" when dataMember is empty. The ID must
		/// name a control that implements IDataSource, because the result is cast to it.
		/// </summary>
		private DataSourceView GetDataSourceView(string dataSourceID, string dataMember )
		{
			Control dataSourceControl = FindDataSourceControl( this, dataSourceID );
			this.AnalyzeDataSource( dataSourceControl );
			DataSourceView viewObject = null;
			if ( dataMember != null && dataMember != string.Empty )
				viewObject = ((IDataSource)dataSourceControl).GetView( dataMember );
			else
				viewObject = ((IDataSource)dataSourceControl).GetView( "DefaultView" );

			return viewObject;
		}



		/// <summary>
		/// Selects with default DataSourceSelectArguments, so no paging, sorting or row count is
		/// requested, and hands the result to the same callback that runtime sources use.
		/// </summary>
		private void DataBindBySourceID( string dataSourceID, string dataMember )
		{
			DataSourceView viewObject = GetDataSourceView( dataSourceID, dataMember );
			DataSourceSelectArguments arguments = new DataSourceSelectArguments();

			viewObject.Select( arguments, new DataSourceViewSelectCallback( this.OnDataSourceViewSelectCallback ) );
		}

		/// <summary>
		/// Turns a runtime source into an enumerable of records for the shared callback. A DataSet
		/// yields the DefaultView of the table named by dataMember, or of its first table when
		/// dataMember is empty. An IListSource yields its list, and an IEnumerable is passed on as
		/// is. A kind that matches no branch binds nothing.
		/// </summary>
		private void DataBindBySource( object dataSource, string dataMember )
		{
			WebScheduleGenericDataProvider.DataSourceType sourceType =  AnalyzeDataSource( dataSource );
			if (sourceType == WebScheduleGenericDataProvider.DataSourceType.DataSet)
			{
				// dig out the table
				DataTable table = null;
				if ( dataMember != null && dataMember != string.Empty )
					table = ((DataSet)dataSource).Tables[dataMember];
				else
					table = ((DataSet)dataSource).Tables[0];

				OnDataSourceViewSelectCallback( table.DefaultView );
			} else if (sourceType == WebScheduleGenericDataProvider.DataSourceType.IEnumerable || sourceType == WebScheduleGenericDataProvider.DataSourceType.IHierarchicalEnumerable ) {
				OnDataSourceViewSelectCallback( (IEnumerable)dataSource);
			} else if (sourceType == WebScheduleGenericDataProvider.DataSourceType.IListSource) {
				OnDataSourceViewSelectCallback( ((IListSource)dataSource).GetList() );
			} else if (sourceType == WebScheduleGenericDataProvider.DataSourceType.DataReader) {
				// need to copy out all the recods
				IDataReader dataReader = (IDataReader)dataSource;
				DataTable schema = dataReader.GetSchemaTable();
				ArrayList records = new ArrayList();
				// copy out all records
				while (dataReader.Read())
				{
					// GetSchemaTable has one row per column, so each array holds exactly one value
					// per column of the current record.
					object[] data = new object[schema.Rows.Count];
					dataReader.GetValues( data );
					records.Add( data );
				}
				OnDataSourceViewSelectCallback( records );
			}
		}

		/// <summary>
		/// Central read path shared by every fetch. The type of _currentContext decides whether
		/// each record becomes an appointment, a resource or a variance, or whether the reminder
		/// list is rebuilt instead.
		/// </summary>
		private void OnDataSourceViewSelectCallback( IEnumerable data )
		{
			// The activities context is remembered before any record is bound, because
			// BindActivity adds to _activitiesContext and FetchRecurrences later reads from it.
			if (this._currentContext is Infragistics.WebUI.WebSchedule.FetchActivitiesContext)
			{
				this._activitiesContext = (Infragistics.WebUI.WebSchedule.FetchActivitiesContext)this._currentContext;
			}
			if ( data != null )
			{
				foreach (object record in data)
				{                   
					if (this._currentContext != null && this._currentContext is Infragistics.WebUI.WebSchedule.FetchActivitiesContext)
					{
						Activity activity = new Appointment( this.WebScheduleInfo );
						this.BindActivity( activity , record, this.AppointmentBinding );
					} 
					else if (this._currentContext != null && this._currentContext is Infragistics.WebUI.WebSchedule.FetchResourcesContext)
					{
						Resource res = new Resource();
						this.BindResource( res, record, this.ResourceBinding );
					} 
					else if (this._currentContext != null && this._currentContext is FetchRecurrencesContext)
					{
						// recurrences are decoded from the fetched activities
					}
					else if (this._currentContext != null && this._currentContext is Infragistics.WebUI.WebSchedule.FetchVariancesContext)
					{
						// BindVariance returns null for a row without an original start, without a
						// root activity sharing its VarianceKey, or belonging to another resource
						// while multi-resource view is off, so such rows are dropped.
						AppointmentVariance variance = this.BindVariance( record, this.VarianceBinding );

						// did we bind it successfully?
						if ( variance != null )
							((FetchVariancesContext)this._currentContext).Variances.Add( variance );
					}
					else if (this._currentContext != null && this._currentContext is FetchRemindersContext)
					{
                        ((FetchRemindersContext)this._currentContext).Activities.Clear();
                        foreach (Activity activity in this.WebScheduleInfo.Activities)
                        {
                            // Only non-recurring activities with a reminder enabled and StatusNone
                            // qualify. OnInitializeReminder then keeps those whose reminder time
                            // has already passed.
                            if (activity.EnableReminder && activity.Status == ActivityStatus.StatusNone && activity.IsRecurring == false)
                            {
                                this.OnInitializeReminder(activity as Appointment, ((FetchRemindersContext)this._currentContext).Activities);
                            }
                        }
                    }
				}

				// Snoozes are loaded only for reminder fetches that name a resource. With cookie
				// persistence the cookie name joins a fixed prefix, the resource name and this
				// control's ID; for example, resource "Room1" and ID "prov" give
				// "Snuz_Room1_prov".
				if (this._currentContext != null && this._currentContext is FetchRemindersContext && ((FetchRemindersContext)this._currentContext).Resource != null)
				{
					if (this.SnoozePersistenceType == SnoozePersistenceType.Cookies)
					{
						string resourceName = ((FetchRemindersContext)this._currentContext).Resource.Name;
						HttpCookie cookie = this.Page.Request.Cookies["Snuz_" + resourceName + "_" + this.ID];
						if (cookie != null)
						{
							this.EnlistSnoozesFromCookie(cookie, ((FetchRemindersContext)this._currentContext).SnoozeList);
						}
					}
					// set the snooze persistence type so the reminder object can utilize it
					((FetchRemindersContext)this._currentContext).SnoozePersistenceType = this.SnoozePersistenceType;
				}

				// This test sits inside the data check, so a snooze update runs only after a
				// select that returned a non-null result.
				if (this._currentContext is UpdateSnoozeContext)
				{
					this.UpdateSnoozeInternal(this._currentContext as UpdateSnoozeContext);				
				}

				
			}
		}

		/// <summary>
		/// A non-empty ID always wins over a runtime object. With neither, nothing is read, and the
		/// context keeps its current contents; for activities that means the list FetchActivities
		/// just cleared.
		/// </summary>
		private void Fetch( string dataSourceID, object dataSource, string dataMember )
		{
			if ( dataSourceID != null && dataSourceID != string.Empty )
				this.DataBindBySourceID( dataSourceID, dataMember );
			else if(dataSource != null)
				this.DataBindBySource( dataSource, dataMember );
		}

		#endregion

		#region Binding
		/// <summary>
		/// Each mapped column is located with a case-insensitive Find. A column that is unmapped or
		/// missing, or that holds null or DBNull, leaves the matching resource property unchanged.
		/// </summary>
		private void BindResource(Resource resource, object row, ResourceBinding binding)
		{
			PropertyDescriptor dataKeyPD = null;
			PropertyDescriptor emailAddressPD = null;
			PropertyDescriptor descriptionPD = null;
			PropertyDescriptor NamePD = null;

			PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( row );

			resource.DataRow = row;

			// bind if mapping information is here
			dataKeyPD = pdc.Find( binding.DataKeyMember, true );
			emailAddressPD = pdc.Find( binding.EmailAddressMember, true );
			descriptionPD = pdc.Find( binding.DescriptionMember, true );
			NamePD = pdc.Find( binding.NameMember, true );

			// securely map
			if ( dataKeyPD != null )
			{
				object dataKeyValue = dataKeyPD.GetValue( row );
				if ( dataKeyValue != null && ! (dataKeyValue is System.DBNull ) )
					resource.DataKey = dataKeyValue.ToString();
			}
			if ( emailAddressPD != null )
			{
				object emailAddress = emailAddressPD.GetValue( row );
				if ( emailAddress != null && ! (emailAddress is System.DBNull ) )
					resource.EmailAddress = emailAddress.ToString();
			}
			if ( descriptionPD != null )
			{
				object Description = descriptionPD.GetValue( row );
				if ( Description != null && ! (Description is System.DBNull ) )
					resource.Description = Description.ToString();
			}
			if ( NamePD != null )
			{
				object Name = NamePD.GetValue( row );
				if ( Name != null && ! (Name is System.DBNull ) )
					resource.Name = Name.ToString();
			}

			// DataKey is set from ToString when the key column has a value, so in that case the
			// cast to string succeeds.
			resource.Key = (string)resource.DataKey;

            // The cast ties BindResource to a resources fetch: it may only run while
            // _currentContext is a FetchResourcesContext.
            OnInitializeResource(resource, ((FetchResourcesContext)this._currentContext).Resources);
		}


		/// <summary>
		/// Maps one record onto a new appointment using the AppointmentBinding column names,
		/// matched case-insensitively. Every column is optional, and null or DBNull leaves the
		/// default value. Only rows without an original start are treated as plain activities and
		/// added to the fetch result; variance rows are handled by BindVariance during a variance
		/// fetch.
		/// </summary>
		private void BindActivity(Activity activity, object row, AppointmentBinding binding)
		{
            PropertyDescriptor allDayEventPD = null;
			PropertyDescriptor dataKeyPD = null;
			// start date
			PropertyDescriptor startDateTimeUtcPD = null;
			// duration (timespan or seconds )
			PropertyDescriptor durationPD = null;
			PropertyDescriptor subjectPD = null;
			PropertyDescriptor locationPD = null;
			PropertyDescriptor descriptionPD = null;
			PropertyDescriptor statusPD = null;
			PropertyDescriptor enableReminderPD = null;
			PropertyDescriptor reminderIntervalPD = null;
			// showtimeas
			PropertyDescriptor showTimeAsPD = null;
			// importance
			PropertyDescriptor importancePD = null;
			PropertyDescriptor recurrenceKeyPD = null;
			PropertyDescriptor originalStartPD = null;
            PropertyDescriptor varianceKeyPD = null;
			PropertyDescriptor resourceKeyPD = null;
			PropertyDescriptor recurrencePatternPD = null;
            PropertyDescriptor timestampPD = null;

            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( row );

			activity.DataRow = row;
            
			// bind if mapping information is here
			dataKeyPD = pdc.Find( binding.DataKeyMember, true );
            allDayEventPD = pdc.Find( binding.AllDayEventMember, true );
			startDateTimeUtcPD = pdc.Find( binding.StartDateTimeUtcMember, true );
			durationPD = pdc.Find( binding.DurationMember, true );
			subjectPD = pdc.Find( binding.SubjectMember, true );
			locationPD = pdc.Find( binding.LocationMember, true ) ;
			descriptionPD = pdc.Find( binding.DescriptionMember, true );
			statusPD = pdc.Find( binding.StatusMember, true );
			enableReminderPD = pdc.Find( binding.EnableReminderMember, true );
			reminderIntervalPD = pdc.Find( binding.ReminderIntervalMember, true );
			showTimeAsPD = pdc.Find( binding.ShowTimeAsMember, true );
			importancePD = pdc.Find( binding.ImportanceMember, true );
			recurrenceKeyPD = pdc.Find( binding.RecurrenceKeyMember, true );
			originalStartPD = pdc.Find( binding.OriginalStartDateTimeUtcMember, true );
			varianceKeyPD = pdc.Find( binding.VarianceKeyMember, true );
			resourceKeyPD = pdc.Find( binding.ResourceKeyMember, true );
			recurrencePatternPD = pdc.Find( binding.RecurrencePatternMember, true );
            timestampPD = pdc.Find( binding.TimestampMember, true );

            if ( allDayEventPD != null)
            {
                object allDayEvent = allDayEventPD.GetValue(row);
                if (allDayEvent != null && !(allDayEvent is System.DBNull))
                {
                    activity.AllDayEvent = (bool)allDayEvent;
                }
            }
			// securely map to id (avoid dealing with multiple types)
			if ( dataKeyPD != null )
			{
				// DataKey keeps the raw column value, including DBNull, without conversion, so its
				// type depends on the data source.
				activity.DataKey = dataKeyPD.GetValue(row);
			}
            if ( startDateTimeUtcPD != null )
			{
				object startDate = startDateTimeUtcPD.GetValue( row );
				if ( startDate != null && ! (startDate is System.DBNull ) )
				{
					// The start accepts either a SmartDate or a DateTime; unboxing any other type
					// throws InvalidCastException.
					if ( startDate is SmartDate )
                        activity.StartDateTimeUtc = (SmartDate) startDate ;
					else
                        activity.StartDateTimeUtc = new SmartDate((DateTime) startDate);
				}
			}
			if ( durationPD != null )
			{
				object duration = durationPD.GetValue( row );
				if ( duration != null && ! (duration is System.DBNull ) )
				{
					// The duration is either a TimeSpan or a whole number of seconds; for example,
					// 5400 becomes 1 hour 30 minutes. Because the value is unboxed as int, a long
					// or decimal column throws InvalidCastException, and the reminder interval
					// below follows the same rule.
					if ( duration is TimeSpan )
						activity.Duration = (TimeSpan)duration;
					else
						activity.Duration = new TimeSpan( 0, 0, (int)duration );
				}
			}
			if ( subjectPD != null )
			{
				object subject = subjectPD.GetValue( row );
				if ( subject != null && ! (subject is System.DBNull ) )
					((Appointment)activity).Subject = subject.ToString();
			}
			if ( locationPD != null )
			{
				object location = locationPD.GetValue( row );
				if ( location != null && ! (location is System.DBNull ) )
					((Appointment)activity).Location = location.ToString();
			}
			if ( descriptionPD != null )
			{
				object desc = descriptionPD.GetValue( row );
				if ( desc != null && ! (desc is System.DBNull ) )
					((Appointment)activity).Description = desc.ToString();
			}
			if ( statusPD != null )
			{
				object status = statusPD.GetValue( row );
				// Status, ShowTimeAs and Importance are unboxed straight to their enums, so the
				// column must hold the enum itself or a value of exactly its underlying integer
				// type.
				if ( status != null && ! (status is System.DBNull ) )
					activity.Status = (ActivityStatus)status;
			}
			if ( enableReminderPD != null )
			{
				object enableReminder = enableReminderPD.GetValue( row );
				if ( enableReminder != null && ! (enableReminder is System.DBNull ) )
					activity.EnableReminder = (bool)enableReminder;
			}
			if ( reminderIntervalPD != null )
			{
				object reminderInterval = reminderIntervalPD.GetValue( row );
				if ( reminderInterval != null && ! (reminderInterval is System.DBNull ) )
				{
					if ( reminderInterval is TimeSpan )
						activity.ReminderInterval = (TimeSpan)reminderInterval;
					else
						activity.ReminderInterval = new TimeSpan( 0, 0, (int)reminderInterval );
				}
			}
			if ( showTimeAsPD != null )
			{
				object showTimeAs = showTimeAsPD.GetValue( row );
				if ( showTimeAs != null && ! (showTimeAs is System.DBNull ) )
					activity.ShowTimeAs = (ShowTimeAs)showTimeAs;
			}
			if ( importancePD != null )
			{
				object importance = importancePD.GetValue( row );
				if ( importance != null && ! (importance is System.DBNull ) )
					activity.Importance = (Importance)importance;
			}
			if ( recurrenceKeyPD != null )
			{
				object recurrenceKey = recurrenceKeyPD.GetValue( row );
				if ( recurrenceKey != null && ! (recurrenceKey is System.DBNull ) )
					activity.RecurrenceKey = recurrenceKey.ToString();
			}
			if ( resourceKeyPD != null )
			{
				object resourceKey = resourceKeyPD.GetValue( row );
				if ( resourceKey != null && ! (resourceKey is System.DBNull ) )
				{
					activity.ResourceKey = resourceKey.ToString();
				}
			}
			if ( recurrencePatternPD != null )
			{
				object recurrencePattern = recurrencePatternPD.GetValue( row );
				if ( recurrencePattern != null && ! (recurrencePattern is System.DBNull ) && recurrencePattern != (object)String.Empty )
				{
					activity.RecurrencePattern = recurrencePattern.ToString();
				}
			}
			// The timestamp is read only with concurrency checks on. UpdateActivity later adds it
			// to the update keys, so it must round-trip through TimestampConverter unchanged.
			if ( timestampPD != null && EnableConcurrencyChecks )
			{
				object timestampValue = timestampPD.GetValue( row );
				if ( timestampValue != null && ! (timestampValue is System.DBNull ) )
					activity.Timestamp = new Infragistics.WebUI.Data.TimestampConverter().ExtractTimestamp(timestampValue);
			}

			// The raw original start is kept only to decide, further down, whether this row is a
			// variance and so must not be added as an activity.
			object originalStart = null;
			// original start date ( object )
			if ( originalStartPD != null )
			{
				originalStart = originalStartPD.GetValue( row );
			}
			// variance key
			if ( varianceKeyPD != null )
			{
				object varianceKey = varianceKeyPD.GetValue( row );
				if ( varianceKey != null && varianceKey != System.DBNull.Value )
				{
					// A variance key may be stored as a Guid or as a string in Guid format; new
					// Guid throws FormatException for any other string, and values of other types
					// leave the key unchanged.
					if ( varianceKey is Guid )
						activity.VarianceKey = (Guid)varianceKey;
					else if ( varianceKey is string )
						activity.VarianceKey = new Guid( varianceKey as string );
				}
			}

			activity.Key = activity.DataKey.ToString();

			// don't initialize 'variances now' - they will come later...
			// need to check if it is a variance
			if ( originalStart == null || originalStart == System.DBNull.Value )
			{
				// check if activity belongs to the current resource
				if ( WebScheduleInfo.ActiveResource.DataKey.Equals( activity.ResourceKey ) && !WebScheduleInfo.EnableMultiResourceView )
					this.OnInitializeActivity( (Appointment)activity, this._activitiesContext.Activities );
				else if (this.WebScheduleInfo.EnableMultiResourceView)
					this.OnInitializeActivity( (Appointment)activity, this._activitiesContext.Activities );
			}
		}

        /// <summary>
        /// Adds the appointment when its reminder time, the start minus ReminderInterval, is
        /// already past in UTC. For example, a 10:00 start with a 15-minute interval is added from
        /// 09:45 onward; a null appointment from a failed cast is skipped.
        /// </summary>
        private void OnInitializeReminder(Appointment reminder, IList ownerCollection)
        {
            if (reminder != null)
            {
                reminder.OnItemBound();

                if (reminder.StartDateTimeUtc.Subtract(reminder.ReminderInterval) < SmartDate.Now.ToUniversalTime())
                {
                    ownerCollection.Add(reminder);
                }
            }
        }
		#endregion

		#region Recurrence Methods

		/// <summary>
		/// Parses the pattern written by EncodeRecurrence field by field: day-of-week mask, UTC
		/// offset in seconds, day of month, month, period multiple, period letter, edit type, end
		/// as a day count from the activity start, and last reminder as ticks. A short or malformed
		/// pattern throws from the index or from int.Parse.
		/// </summary>
		private Recurrence DecodeRecurrence( Activity activity )
		{
			string recurrenceString = activity.RecurrencePattern;
			if (recurrenceString == string.Empty)
				return null;

			Recurrence recurrence = new Recurrence( null );
			string[] segements = recurrenceString.Split(RecurrencePatternDelimiter);
			recurrence.DayOfWeekMaskUtc = (RecurrenceDayOfWeekMask)int.Parse(segements[0]);
			recurrence.UtcOffset = new TimeSpan(0, 0, int.Parse(segements[1]));
			recurrence.DayOfMonth = int.Parse(segements[2]);
			recurrence.MonthOfYear = int.Parse(segements[3]);
			recurrence.PeriodMultiple = int.Parse(segements[4]);
			string recurrencePeriod = segements[5];
			// Period letters D, W, Y and M map to their periods, and any other letter falls back
			// to Daily, just as EncodeRecurrence writes D for unknown periods.
			if ( recurrencePeriod == "D" )
				recurrence.Period = RecurrencePeriod.Daily;
			else if ( recurrencePeriod == "W" )
				recurrence.Period = RecurrencePeriod.Weekly;
			else if ( recurrencePeriod == "Y" )
				recurrence.Period = RecurrencePeriod.Yearly;
			else if ( recurrencePeriod == "M" )
				recurrence.Period = RecurrencePeriod.Monthly;
			else
				recurrence.Period = RecurrencePeriod.Daily;

			recurrence.EditType = (RecurrenceEditType)int.Parse(segements[6]);
			// The end is rebuilt relative to this activity's start; for example, a field of 30 on
			// an activity starting on the first of a month at 09:00 gives the 31st at 09:00.
			recurrence.EndDateUtc = activity.StartDateTimeUtc.Add(new TimeSpan(int.Parse(segements[7]), 0, 0, 0));
			// Ticks become a DateTime of unspecified kind, which is then wrapped in a SmartDate
			// without any time zone conversion.
			recurrence.LastReminderDateTimeUtc = new SmartDate(new DateTime(long.Parse(segements[8])));

			return recurrence;
		}

		/// <summary>
		/// Builds the nine-field pattern that DecodeRecurrence reads and ends it with a trailing
		/// delimiter. For example, a weekly rule repeating every 2 weeks with mask 4, zero offset,
		/// day and month 0, edit type 0 and an end 14 days after the start gives
		/// "4;0;0;0;2;W;0;14;" followed by the reminder ticks and a final ";".
		/// </summary>
		private string EncodeRecurrence( Recurrence recurrence )
		{
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
			sb.Append((int)recurrence.DayOfWeekMaskUtc);
			sb.Append(RecurrencePatternDelimiter);
			sb.Append(recurrence.UtcOffset.TotalSeconds);
			sb.Append(RecurrencePatternDelimiter);
			sb.Append(recurrence.DayOfMonth);
			sb.Append(RecurrencePatternDelimiter);
			sb.Append(recurrence.MonthOfYear);
			sb.Append(RecurrencePatternDelimiter);
			sb.Append(recurrence.PeriodMultiple);
			sb.Append(RecurrencePatternDelimiter);
			switch ( recurrence.Period )
			{
				case RecurrencePeriod.Daily:
					sb.Append("D");
					break;
				case RecurrencePeriod.Monthly:
					sb.Append("M");
					break;
				case RecurrencePeriod.Weekly:
					sb.Append("W");
					break;
				case RecurrencePeriod.Yearly:
					sb.Append("Y");
					break;
				default:
					sb.Append("D");
					break;
			}
			sb.Append(RecurrencePatternDelimiter);
			sb.Append((int)recurrence.EditType);
			sb.Append(RecurrencePatternDelimiter);
			// The end is stored as a whole-day count from the recurrence start and truncated by
			// the int cast; for example, an end 10.5 days after the start is written as 10.
			int endDate = -1;
			if (recurrence.EndDateUtc != SmartDate.MaxValue || recurrence.EndDateUtc != SmartDate.MinValue)
			{
				endDate = (int)recurrence.EndDateUtc.Subtract(recurrence.StartDateUtc.Value).TotalDays;				
			}
			sb.Append(endDate.ToString());

			sb.Append(Infragistics.WebUI.Data.WebScheduleGenericDataProvider.RecurrencePatternDelimiter);
			// A last reminder that is null, empty or at either SmartDate extreme is written as the
			// ticks of the fixed fallback time parsed below, so the field always holds a number
			// DecodeRecurrence can parse.
			if ( recurrence.LastReminderDateTimeUtc != null && recurrence.LastReminderDateTimeUtc != SmartDate.Empty
				&& recurrence.LastReminderDateTimeUtc != SmartDate.MinValue
				&& recurrence.LastReminderDateTimeUtc != SmartDate.MaxValue )
				sb.Append( recurrence.LastReminderDateTimeUtc.Value.Ticks );
			else
			{
				DateTime minvalue = DateTime.Parse("1900-01-01 00:00:00");
				sb.Append( minvalue.Ticks );
			}
			sb.Append(Infragistics.WebUI.Data.WebScheduleGenericDataProvider.RecurrencePatternDelimiter);

			return sb.ToString();
		}

		private void BindRecurrence(Recurrence recurrence, object record, RecurrenceBinding binding)
		{
		}
		#endregion 

		#region Variances

		/// <summary>
		/// Creates a variance for a specific row.
		/// </summary>
		/// <param name="record">The data row.</param>
		/// <param name="binding">AppointmentBinding class that defines the mapping from the object to the variance.</param>
		/// <returns></returns>
		private AppointmentVariance BindVariance(object record, VarianceBinding binding)
		{
			PropertyDescriptor allDayEventPD = null;
			PropertyDescriptor dataKeyPD = null;

			// start date
			PropertyDescriptor startDateTimeUtcPD = null;

			// duration (timespan or seconds )
			PropertyDescriptor durationPD = null;

			PropertyDescriptor subjectPD = null;
			PropertyDescriptor locationPD = null;
			PropertyDescriptor descriptionPD = null;

			PropertyDescriptor statusPD = null;
			PropertyDescriptor enableReminderPD = null;
			PropertyDescriptor reminderIntervalPD = null;

			// showtimeas
			PropertyDescriptor showTimeAsPD = null;

			// importance
			PropertyDescriptor importancePD = null;
			PropertyDescriptor recurrenceKeyPD = null;
			PropertyDescriptor originalStartPD = null;
			PropertyDescriptor varianceKeyPD = null;
			PropertyDescriptor timestampPD = null;

			PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( record );

			// bind if mapping information is here
			dataKeyPD = pdc.Find( binding.DataKeyMember, true );
			allDayEventPD = pdc.Find( binding.AllDayEventMember, true );
			startDateTimeUtcPD = pdc.Find( binding.StartDateTimeUtcMember, true );
			durationPD = pdc.Find( binding.DurationMember, true );
			subjectPD = pdc.Find( binding.SubjectMember, true );
			locationPD = pdc.Find( binding.LocationMember, true ) ;
			descriptionPD = pdc.Find( binding.DescriptionMember, true );
			statusPD = pdc.Find( binding.StatusMember, true );
			enableReminderPD = pdc.Find( binding.EnableReminderMember, true );
			reminderIntervalPD = pdc.Find( binding.ReminderIntervalMember, true );
			showTimeAsPD = pdc.Find( binding.ShowTimeAsMember, true );
			importancePD = pdc.Find( binding.ImportanceMember, true );
			recurrenceKeyPD = pdc.Find( binding.RecurrenceKeyMember, true );
			originalStartPD = pdc.Find( binding.OriginalStartDateTimeUtcMember, true );
			varianceKeyPD = pdc.Find( binding.VarianceKeyMember, true );
			timestampPD = pdc.Find( binding.TimestampMember, true );

			// Stays null until a root activity with the same VarianceKey is found; any null return
			// makes the select callback skip the row.
			AppointmentVariance variance = null;

			// it's not a variance unless it has an original time
			if ( originalStartPD == null )
				return null;

			// A row counts as a variance only if its original start column exists and holds a
			// value other than null, DBNull or DateTime.MinValue.
			object originalStart = null;
			// original start date ( object )
			if ( originalStartPD != null )
			{
				object varianceStart = originalStartPD.GetValue( record );
				originalStart = varianceStart;
				if ( varianceStart == null || varianceStart is System.DBNull || varianceStart.Equals( DateTime.MinValue ) )
					return null;
			}

			if ( varianceKeyPD != null )
			{
				object varianceKey = varianceKeyPD.GetValue( record );
				if ( varianceKey != null && ! (varianceKey is System.DBNull) )
				{
					// A string key is converted to a Guid so that Equals can match the Guid
					// VarianceKey of the activities on WebScheduleInfo. The loop does not stop at
					// a match, so the last matching activity produces the variance.
					if ( varianceKey is string )
						varianceKey = new Guid( varianceKey as string );

					foreach ( Appointment activity in this.WebScheduleInfo.Activities )
					{
						if ( activity.VarianceKey.Equals( varianceKey ) )
						{
							variance = activity.CreateVariance( null, null ) as AppointmentVariance;
							variance.VarianceKey = (Guid)varianceKey;
						}
					}
				}
			}

			if ( variance == null )
				return null;

			if ( allDayEventPD != null )
			{
				object allDayEvent = allDayEventPD.GetValue( record );
				if ( allDayEvent != null && ! (allDayEvent is System.DBNull ) )
					variance.AllDayEvent = (bool)allDayEvent;
			}

			if ( dataKeyPD != null )
			{
				// The data key is kept as its string form, so later Equals comparisons see a
				// string whatever the column type.
				variance.DataKey = dataKeyPD.GetValue( record );
				variance.Key = variance.DataKey.ToString();
				variance.DataKey = ( object )variance.Key ;
			}
			if ( startDateTimeUtcPD != null )
			{
				object startDate = startDateTimeUtcPD.GetValue( record );
				if ( startDate != null && ! (startDate is System.DBNull ) )
				{
					if ( startDate is SmartDate )
						variance.StartDateTimeUtc = (SmartDate) startDate ;
					else
						variance.StartDateTimeUtc = new SmartDate((DateTime) startDate);
				}
			}
			if ( durationPD != null )
			{
				object duration = durationPD.GetValue( record );
				if ( duration != null && ! (duration is System.DBNull ) )
				{
					if ( duration is TimeSpan )
						variance.Duration = (TimeSpan)duration;
					else
						variance.Duration = new TimeSpan( 0, 0, (int)duration );
				}
			}
			if ( subjectPD != null )
			{
				object subject = subjectPD.GetValue( record );
				if ( subject != null && ! (subject is System.DBNull ) )
					((Appointment)variance).Subject = subject.ToString();
			}
			if ( locationPD != null )
			{
				object location = locationPD.GetValue( record );
				if ( location != null && ! (location is System.DBNull ) )
					((Appointment)variance).Location = location.ToString();
			}
			if ( descriptionPD != null )
			{
				object desc = descriptionPD.GetValue( record );
				if ( desc != null && ! (desc is System.DBNull ) )
					((Appointment)variance).Description = desc.ToString();
			}
			if ( statusPD != null )
			{
				object status = statusPD.GetValue( record );
				if ( status != null && ! (status is System.DBNull ) )
					variance.Status = (ActivityStatus)status;
			}
			if ( enableReminderPD != null )
			{
				object enableReminder = enableReminderPD.GetValue( record );
				if ( enableReminder != null && ! (enableReminder is System.DBNull ) )
					variance.EnableReminder = (bool)enableReminder;
			}
			if ( reminderIntervalPD != null )
			{
				object reminderInterval = reminderIntervalPD.GetValue( record );
				if ( reminderInterval != null && ! (reminderInterval is System.DBNull ) )
				{
					if ( reminderInterval is TimeSpan )
						variance.ReminderInterval = (TimeSpan)reminderInterval;
					else
						variance.ReminderInterval = new TimeSpan( 0, 0, (int)reminderInterval );
				}
			}
			if ( showTimeAsPD != null )
			{
				object showTimeAs = showTimeAsPD.GetValue( record );
				if ( showTimeAs != null && ! (showTimeAs is System.DBNull ) )
					variance.ShowTimeAs = (ShowTimeAs)showTimeAs;
			}
			if ( importancePD != null )
			{
				object importance = importancePD.GetValue( record );
				if ( importance != null && ! (importance is System.DBNull ) )
					variance.Importance = (Importance)importance;
			}
			if ( recurrenceKeyPD != null )
			{
				object recurrenceKey = recurrenceKeyPD.GetValue( record );
				if ( recurrenceKey != null && ! (recurrenceKey is System.DBNull ) )
					variance.RecurrenceKey = recurrenceKey.ToString();
			}
			// The original start was checked above, so this branch runs for every variance that
			// gets this far; it accepts either a SmartDate or a DateTime.
			if ( originalStart != null && ! (originalStart is System.DBNull ) )
			{
				if ( originalStart is SmartDate )
					variance.OriginalStartDateTimeUtc = (SmartDate)originalStart;
				else
					variance.OriginalStartDateTimeUtc = new SmartDate((DateTime) originalStart );
			}
			if ( varianceKeyPD != null )
			{
				object varianceKey = varianceKeyPD.GetValue( record );
				if ( varianceKey != null && ! (varianceKey is System.DBNull ) )
				{
					// Parsing the key's ToString form accepts both Guid and string columns.
					variance.VarianceKey = new Guid( varianceKey.ToString () );
				}
			}	
			if ( timestampPD != null && EnableConcurrencyChecks )
			{
				object timestampValue = timestampPD.GetValue( record );
				if ( timestampValue != null && ! (timestampValue is System.DBNull ) )
					variance.Timestamp = new Infragistics.WebUI.Data.TimestampConverter().ExtractTimestamp(timestampValue);
			}
			if ( originalStart == null || originalStart == System.DBNull.Value )
				variance = null;
			// ResourceKey is not read from the row here, so this filter sees whatever
			// CreateVariance left on the variance. With multi-resource view off, a variance whose
			// key differs from the active resource is dropped.
			if ( variance != null &&  !WebScheduleInfo.ActiveResource.DataKey.Equals( variance.ResourceKey ) &&
							!this.WebScheduleInfo.EnableMultiResourceView )
				variance = null;

			return variance;
		}

		/// <summary>
		/// Called to add a new variance
		/// </summary>
		/// <param name="variance">The variance to be added.</param>
		private void AddVariance( AppointmentVariance variance )
		{
			// Inserts through the variance view when an ID is set; otherwise
			// AddDataSourceObjectActivity adds a row to the runtime variance source.
			if ( this.VarianceDataSourceID != null && this.VarianceDataSourceID != string.Empty )
			{
				DataSourceView viewObject = GetDataSourceView( this.VarianceDataSourceID , this.VarianceBinding.DataMember );
				if ( viewObject.CanInsert )
				{
					IDictionary arguments = new Hashtable();


					// A data key is sent only when present and is parsed as an int, so the key
					// column must be an integer; a non-numeric key throws FormatException.
					if ( variance.DataKey != null && variance.DataKey != string.Empty )
					{
						int dataKey = int.Parse( variance.DataKey.ToString() );
						arguments.Add( this.VarianceBinding.DataKeyMember, dataKey );
					}

					arguments.Add( this.VarianceBinding.AllDayEventMember, variance.AllDayEvent );
					arguments.Add( this.VarianceBinding.DescriptionMember, variance.Description );
					// Durations are stored as whole seconds, for example 5400 for 1.5 hours, while
					// the reminder interval is sent as a double number of seconds.
					arguments.Add( this.VarianceBinding.DurationMember, (int)variance.Duration.TotalSeconds );
					arguments.Add( this.VarianceBinding.EnableReminderMember, variance.EnableReminder );
					arguments.Add( this.VarianceBinding.LocationMember, variance.Location );
					arguments.Add( this.VarianceBinding.ImportanceMember, (int)variance.Importance );
					if ( variance.OriginalStartDateTimeUtc != null )
						arguments.Add( this.VarianceBinding.OriginalStartDateTimeUtcMember, variance.OriginalStartDateTimeUtc.Value );
					arguments.Add( this.VarianceBinding.RecurrenceKeyMember, variance.RecurrenceKey );
					arguments.Add( this.VarianceBinding.ReminderIntervalMember, variance.ReminderInterval.TotalSeconds );
					arguments.Add( this.VarianceBinding.ShowTimeAsMember, (int)variance.ShowTimeAs );
					arguments.Add( this.VarianceBinding.StartDateTimeUtcMember, variance.StartDateTimeUtc.Value );
					arguments.Add( this.VarianceBinding.StatusMember, (int)variance.Status );
					arguments.Add( this.VarianceBinding.SubjectMember, variance.Subject );

					// A variance without its own resource key takes the root activity's key before
					// it is written.
					if ( variance.ResourceKey == null )
						variance.ResourceKey = variance.Recurrence.RootActivity.ResourceKey;
					arguments.Add( this.VarianceBinding.ResourceKeyMember, variance.ResourceKey );

					// only insert a recurrence if the recurrence class has been initialized ( non-reccurring tasks should not have this done)
					if ( variance.Recurrence != null )
					{
						// The pattern is encoded again from the live Recurrence so that the stored
						// string matches the current rule.
						variance.RecurrencePattern = this.EncodeRecurrence( variance.Recurrence );
						arguments.Add( this.VarianceBinding.RecurrencePatternMember, variance.RecurrencePattern );
					}

					arguments.Add( this.VarianceBinding.VarianceKeyMember, variance.VarianceKey.ToString() );

					viewObject.Insert( arguments, new DataSourceViewOperationCallback(GenericCallback) );
				}
			} else if (this._varianceDataSource != null) {
				AddDataSourceObjectActivity( variance, this._varianceDataSource, (ScheduleDataBinding)this.VarianceBinding );
			}
		}

		/// <summary>
		/// Called to updated an existing variance.  
		/// </summary>
		/// <param name="variance">The variance to be updated.</param>
		private void UpdateVariance( AppointmentVariance variance )
		{
			if ( this.VarianceDataSourceID != null && this.VarianceDataSourceID != string.Empty )
			{
				// we assume that the activity table and the variance table is stored in 
				// the same data source with no join
				DataSourceView viewObject = GetDataSourceView( this.ActivityDataSourceID , this.AppointmentBinding.DataMember);
				if ( viewObject.CanUpdate )
				{
					IDictionary values = new Hashtable();
					IDictionary oldvalues = new Hashtable();
					IDictionary keys = new Hashtable();

					// A null DataKey becomes an empty string, which int.Parse rejects, so an
					// update needs a numeric data key.
					string dataKeyValue = variance.DataKey == null ? "" : variance.DataKey.ToString (); 
					int dataKey = int.Parse( dataKeyValue );
					keys.Add( this.VarianceBinding.DataKeyMember, dataKey );

					// With concurrency checks on, the stored timestamp joins the keys, so a row
					// changed since it was read matches nothing. That zero-row result reaches
					// GenericCallback as a conflict, with this variance as the sender.
					if ( EnableConcurrencyChecks )
					{
						// save off the activity which is about to be updated
						this.ConflictObject = variance;
						keys.Add( this.VarianceBinding.TimestampMember, variance.Timestamp );
					}

					values.Add( this.VarianceBinding.AllDayEventMember, variance.AllDayEvent );
					values.Add( this.VarianceBinding.DescriptionMember, variance.Description );
					values.Add( this.VarianceBinding.DurationMember, (int)variance.Duration.TotalSeconds );
					values.Add( this.VarianceBinding.EnableReminderMember, variance.EnableReminder );
					values.Add( this.VarianceBinding.LocationMember, variance.Location );
					values.Add( this.VarianceBinding.ImportanceMember, (int)variance.Importance );
					if ( variance.OriginalStartDateTimeUtc != null )
						values.Add( this.VarianceBinding.OriginalStartDateTimeUtcMember, variance.OriginalStartDateTimeUtc.Value );
					values.Add( this.VarianceBinding.ReminderIntervalMember, variance.ReminderInterval.TotalSeconds );
					values.Add( this.VarianceBinding.ShowTimeAsMember, (int)variance.ShowTimeAs );
					values.Add( this.VarianceBinding.StartDateTimeUtcMember, variance.StartDateTimeUtc.Value );
					values.Add( this.VarianceBinding.StatusMember, (int)variance.Status );
					values.Add( this.VarianceBinding.SubjectMember, variance.Subject );
					values.Add( this.VarianceBinding.VarianceKeyMember, variance.VarianceKey.ToString() );
					values.Add( this.VarianceBinding.RecurrencePatternMember, variance.RecurrencePattern );
					values.Add( this.VarianceBinding.RecurrenceKeyMember, variance.RecurrenceKey );

					// oldvalues stays empty, so the keys dictionary alone decides which row is
					// updated.
					viewObject.Update( keys, values, oldvalues, new DataSourceViewOperationCallback(GenericCallback) );
				}
			} else if (this._varianceDataSource != null) {
                // A runtime source is updated in place: the row is found by data key and then gets
                // the same column mapping that activities use.
                UpdateActivityDataRows(variance, this.VarianceDataSource, this.VarianceBinding);
			}
		}

		#endregion

		#region AddActivity/UpdateActivity
		/// <summary>
		/// Called to add a new activity.  
		/// </summary>
		/// <param name="activity">The activity to be added.</param>
		private void AddActivity( Appointment activity )
		{
			// use source control or datasource object for update?
			if ( this.ActivityDataSourceID != null && this.ActivityDataSourceID != string.Empty )
			{
				// Data bind
				DataSourceView viewObject = GetDataSourceView( this.ActivityDataSourceID, this.AppointmentBinding.DataMember );
				if ( viewObject.CanInsert )
				{
					IDictionary arguments = new Hashtable();
					if ( activity.DataKey != null && activity.DataKey != string.Empty )
					{
						int dataKey = int.Parse( activity.DataKey.ToString() );
						arguments.Add( this.AppointmentBinding.DataKeyMember, dataKey );
					}

					arguments.Add( this.AppointmentBinding.AllDayEventMember, activity.AllDayEvent );
					arguments.Add( this.AppointmentBinding.DescriptionMember, activity.Description );
					arguments.Add( this.AppointmentBinding.DurationMember, (int)activity.Duration.TotalSeconds );
					arguments.Add( this.AppointmentBinding.EnableReminderMember, activity.EnableReminder );
					arguments.Add( this.AppointmentBinding.LocationMember, activity.Location );
					arguments.Add( this.AppointmentBinding.ImportanceMember, (int)activity.Importance );
					arguments.Add( this.AppointmentBinding.RecurrenceKeyMember, activity.RecurrenceKey );
					arguments.Add( this.AppointmentBinding.ReminderIntervalMember, activity.ReminderInterval.TotalSeconds );
					arguments.Add( this.AppointmentBinding.ShowTimeAsMember, (int)activity.ShowTimeAs );
					arguments.Add( this.AppointmentBinding.StartDateTimeUtcMember, activity.StartDateTimeUtc.Value );
					arguments.Add( this.AppointmentBinding.StatusMember, (int)activity.Status );
					arguments.Add( this.AppointmentBinding.SubjectMember, activity.Subject );
					arguments.Add( this.AppointmentBinding.ResourceKeyMember, activity.ResourceKey );

					// only insert a recurrence if the recurrence class has been initialized ( non-reccurring tasks should not have this done)
					if ( activity.Recurrence != null )
					{
						activity.RecurrencePattern = this.EncodeRecurrence( activity.Recurrence );
						arguments.Add( this.AppointmentBinding.RecurrencePatternMember, activity.RecurrencePattern );
					}
					else
					{
						// A non-recurring activity stores an empty pattern, which FetchRecurrences
						// and DecodeRecurrence both treat as having no recurrence.
						arguments.Add( this.AppointmentBinding.RecurrencePatternMember, string.Empty );
					}

					// check if the variance is set; if not, generate one
					Guid newVarianceKey = Guid.NewGuid();
					if ( activity.VarianceKey == Guid.Empty )
						activity.VarianceKey = newVarianceKey;
					arguments.Add( this.AppointmentBinding.VarianceKeyMember, activity.VarianceKey.ToString() );

					viewObject.Insert( arguments, new DataSourceViewOperationCallback(GenericCallback) );
				}
			} else if (this.ActivityDataSource != null) {
				AddDataSourceObjectActivity( activity, this._activityDataSource, this.AppointmentBinding );
			}
		}

		/// <summary>
		/// Appends a new item to a runtime source. A DataSet or a DataView gets a new DataRowView;
		/// any other list gets an instance of the type of its first item, built with that type's
		/// parameterless constructor.
		/// </summary>
		private void AddDataSourceObjectActivity( Appointment activity, object dataSource, ScheduleDataBinding binding )
		{
			WebScheduleGenericDataProvider.DataSourceType sourceType =  AnalyzeDataSource( dataSource );
			IList list = null;

			// dig out the table
			DataTable table = null;
			if ( sourceType == DataSourceType.DataSet)
			{
				if ( binding.DataMember != null && binding.DataMember != string.Empty )
					table = ((DataSet)dataSource).Tables[binding.DataMember];
				else
					table = ((DataSet)dataSource).Tables[0];
				list = ((IListSource)table).GetList();
			} else if ( sourceType == DataSourceType.IEnumerable || sourceType == DataSourceType.IHierarchicalEnumerable ) {
				// IEnumerable sources are cast to IList, so an enumerable that is not a list
				// throws InvalidCastException here.
				list = (IList) dataSource;
			} else if ( sourceType == DataSourceType.IListSource ) {
				list = ((IListSource)dataSource).GetList();
			} else if (sourceType == DataSourceType.DataReader) {
				// no standard way to add back through datareader without knowing the structure of the table
				throw new NotSupportedException();
			}

			// A list that is not a table must already hold at least one item, because the new
			// item's type is taken from it; an empty one throws. A DataSet or DataView may be
			// empty.
			if (list.Count < 1 && sourceType != DataSourceType.DataSet && ! (list is DataView ))
				throw new Exception(SR.GetString("LE_WebScheduleGenericDataProvider_DataSourceEmpty"));

			Type type = list.Count > 0 ? list[0].GetType() : null;

			// dataset support is a special case since creating a new activity instance 
			// doesn't really add it to the table
			ConstructorInfo ctorInfo = type == null ? null : type.GetConstructor(Type.EmptyTypes);
			if ( ctorInfo == null && sourceType != DataSourceType.DataSet && ! (list is DataView ) )
				throw new Exception( SR.GetString("LE_WebScheduleGenericDataProvider_NoItemConstructor", type.Name ) );

			if ( sourceType == DataSourceType.DataSet || list is DataView )
			{
				DataRowView newRow = null;
				if ( sourceType == DataSourceType.DataSet)
				{
					newRow = table.DefaultView.AddNew();
				} else {
					
					DataView view = (DataView)list;
					newRow = view.AddNew();
				}
				this.PopulateActivity( newRow, activity );
				// EndEdit commits the row created by AddNew; before that it is pending and not
				// part of the table.
				newRow.EndEdit();
			} else {
				object item = ctorInfo.Invoke( null );
				this.PopulateActivity( item, activity );
				list.Add( item );
			}
		}

		/// <summary>
		/// Writes the activity's values into a row by matching each descriptor name exactly, and so
		/// case-sensitively, against the binding's column names; variances use VarianceBinding.
		/// This differs from the case-insensitive Find used when reading, so column names must
		/// match in case when writing.
		/// </summary>
		private void PopulateActivity( object dataRow, Appointment activity )
		{
			AppointmentBinding binding = ( activity is AppointmentVariance ) ? (AppointmentBinding)this.VarianceBinding : this.AppointmentBinding;
			// use reflection to set values
			PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( dataRow );
			foreach ( PropertyDescriptor pd in pdc )
			{
				// The data key is written as an int, and only when the activity has one.
				if ( pd.Name == binding.DataKeyMember && activity.DataKey != null && activity.DataKey.ToString() != string.Empty )
					pd.SetValue( dataRow, int.Parse( activity.DataKey.ToString() ) );
				if ( pd.Name == binding.VarianceKeyMember )
				{
					Guid varKey = activity.VarianceKey;
					// An activity without a VarianceKey gets a new one here, and the activity
					// keeps it after the row is written.
					if ( varKey.Equals( Guid.Empty ) )
						activity.VarianceKey = Guid.NewGuid();
					pd.SetValue( dataRow, activity.VarianceKey.ToString() );
				}
				else if ( pd.Name == binding.SubjectMember )
					pd.SetValue( dataRow, activity.Subject );
				else if ( pd.Name == binding.AllDayEventMember )
					pd.SetValue( dataRow, activity.AllDayEvent );
				else if ( pd.Name == binding.DescriptionMember )
					pd.SetValue( dataRow, activity.Description );
				else if ( pd.Name == binding.DurationMember )
					pd.SetValue( dataRow, (int)activity.Duration.TotalSeconds );
				else if ( pd.Name == binding.EnableReminderMember )
					pd.SetValue( dataRow, activity.EnableReminder );
				else if ( pd.Name == binding.ImportanceMember )
					pd.SetValue( dataRow, (int)activity.Importance );
				else if ( pd.Name == binding.LocationMember )
					pd.SetValue( dataRow, activity.Location );
				else if ( pd.Name == binding.OriginalStartDateTimeUtcMember )
				{
					if ( activity.OriginalStartDateTimeUtc != null )
						pd.SetValue( dataRow, activity.OriginalStartDateTimeUtc.Value );
				}
				else if ( pd.Name == binding.RecurrenceKeyMember )
				{
					// With no RecurrenceKey, an existing int value in the column is left in place
					// and anything else becomes DBNull; a key that is set must parse as an int.
					if ( activity.RecurrenceKey == null )
					{
						if (! (pd.GetValue( dataRow ) is int ))
							pd.SetValue( dataRow, System.DBNull.Value );
					} else {
						pd.SetValue( dataRow, int.Parse( activity.RecurrenceKey ) );
					}
				}
				else if ( pd.Name == binding.RecurrencePatternMember )
				{
					// update the recurrence pattern
					if ( activity.Recurrence != null )
					{
						string recurrencePattern = this.EncodeRecurrence( activity.Recurrence );
						activity.RecurrencePattern = recurrencePattern;
					}
					pd.SetValue( dataRow, activity.RecurrencePattern );
				}
				else if ( pd.Name == binding.ReminderIntervalMember )
					pd.SetValue( dataRow, activity.ReminderInterval.TotalSeconds );
				else if ( pd.Name == binding.ResourceKeyMember )
					pd.SetValue( dataRow, activity.ResourceKey );
				else if ( pd.Name == binding.ShowTimeAsMember )
					pd.SetValue( dataRow, (int)activity.ShowTimeAs );
				else if ( pd.Name == binding.StartDateTimeUtcMember )
					pd.SetValue( dataRow, activity.StartDateTimeUtc.Value );
				else if ( pd.Name == binding.StatusMember )
					pd.SetValue( dataRow, (int)activity.Status );
			}
		}
		/// <summary>
		/// Called to updated an existing activity.  
		/// </summary>
		/// <param name="activity">The activity to be updated.</param>
		private void UpdateActivity( Appointment activity )
		{
			// use source control or datasource object for update?
			if ( this.ActivityDataSourceID != null && this.ActivityDataSourceID != string.Empty )
			{
				// Data bind
				DataSourceView viewObject = GetDataSourceView( this.ActivityDataSourceID, this.AppointmentBinding.DataMember );
				if ( viewObject.CanUpdate )
				{
					IDictionary values = new Hashtable();
					IDictionary oldvalues = new Hashtable();
					IDictionary keys = new Hashtable();

					string dataKeyValue = activity.DataKey == null ? "" : activity.DataKey.ToString(); 
					int dataKey = int.Parse( dataKeyValue  );
					keys.Add( this.AppointmentBinding.DataKeyMember, dataKey );

					if ( EnableConcurrencyChecks )
					{
						// save off the activity which is about to be updated
						this.ConflictObject = activity;
						keys.Add( this.AppointmentBinding.TimestampMember, activity.Timestamp );
					}

					values.Add( this.AppointmentBinding.StartDateTimeUtcMember, activity.StartDateTimeUtc.Value );
					values.Add( this.AppointmentBinding.DurationMember, (int)activity.Duration.TotalSeconds );
					values.Add( this.AppointmentBinding.SubjectMember, activity.Subject );
					values.Add( this.AppointmentBinding.AllDayEventMember, activity.AllDayEvent );
					values.Add( this.AppointmentBinding.LocationMember, activity.Location );
					values.Add( this.AppointmentBinding.StatusMember, (int)activity.Status );
					values.Add( this.AppointmentBinding.EnableReminderMember, activity.EnableReminder );
					values.Add( this.AppointmentBinding.ReminderIntervalMember, activity.ReminderInterval.TotalSeconds );
					values.Add( this.AppointmentBinding.ShowTimeAsMember, (int)activity.ShowTimeAs );
					values.Add( this.AppointmentBinding.ImportanceMember, (int)activity.Importance );

					// With a recurrence, the pattern is encoded again and the recurrence key is
					// kept. Without one, the key is cleared and, when a variance source ID is set,
					// every variance row with this activity's VarianceKey is deleted, so rows of
					// the former series go with it.
					if ( activity.Recurrence != null )
					{
						activity.RecurrencePattern = this.EncodeRecurrence( activity.Recurrence );
						values.Add( this.AppointmentBinding.RecurrenceKeyMember, activity.RecurrenceKey );
					}
					else
					{
						activity.RecurrenceKey = null;
						values.Add( this.AppointmentBinding.RecurrenceKeyMember, null );
						// get variance data source view and delete
						if ( this.VarianceDataSourceID != null && this.VarianceDataSourceID != string.Empty && this.ActivityDataSourceID != string.Empty )
						{
							// we assume that the activity table and the variance table is stored in 
							// the same data source with no join
							DataSourceView varianceViewObject = GetDataSourceView( this.VarianceDataSourceID, this.VarianceBinding.DataMember );
							if ( varianceViewObject.CanDelete )
							{
								IDictionary varianceKeys = new Hashtable();
								varianceKeys.Add( this.VarianceBinding.VarianceKeyMember, activity.VarianceKey.ToString() );
								varianceViewObject.Delete(varianceKeys, new Hashtable(), new DataSourceViewOperationCallback(GenericCallback) );
							}
						}
					}
					// The original start is always written as null, which keeps the row a plain
					// activity for BindActivity on the next fetch.
					values.Add( this.AppointmentBinding.OriginalStartDateTimeUtcMember, null );
					values.Add( this.AppointmentBinding.RecurrencePatternMember, activity.RecurrencePattern );

					values.Add( this.AppointmentBinding.ResourceKeyMember, activity.ResourceKey );

					// check if the variance is set; if not, generate one
					if ( activity.VarianceKey == Guid.Empty )
						activity.VarianceKey = Guid.NewGuid();
					values.Add( this.AppointmentBinding.VarianceKeyMember, activity.VarianceKey.ToString() );
					values.Add( this.AppointmentBinding.DescriptionMember, activity.Description );

					viewObject.Update( keys, values, oldvalues, new DataSourceViewOperationCallback(GenericCallback) );
					// Recorded after the update so that RemoveRecurrence can later find this
					// activity's variances by its VarianceKey.
					this._currentActivity = activity;
				}
			} else if (this._activityDataSource != null) {
				UpdateActivityDataRows( activity, this.ActivityDataSource, this.AppointmentBinding );
			}
		}

		/// <summary>
		/// Finds the row by data key and overwrites each mapped column in place. The data key,
		/// variance key and timestamp columns are not written, and a row that is not found is
		/// skipped without error.
		/// </summary>
		private void UpdateActivityDataRows( Appointment activity, object dataSource, AppointmentBinding binding )
		{
			object dataRow = FindDataRow( activity.DataKey, dataSource, binding.DataKeyMember, binding.DataMember );
			if ( dataRow != null )
			{
				// use reflection to set values
				PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( dataRow );
				foreach ( PropertyDescriptor pd in pdc )
				{
					if ( pd.Name == binding.SubjectMember )
						pd.SetValue( dataRow, activity.Subject );
					else if ( pd.Name == binding.AllDayEventMember )
						pd.SetValue( dataRow, activity.AllDayEvent );
					else if ( pd.Name == binding.DescriptionMember )
						pd.SetValue( dataRow, activity.Description );
					else if ( pd.Name == binding.DurationMember )
						pd.SetValue( dataRow, (int)activity.Duration.TotalSeconds );
					else if ( pd.Name == binding.EnableReminderMember )
						pd.SetValue( dataRow, activity.EnableReminder );
					else if ( pd.Name == binding.ImportanceMember )
						pd.SetValue( dataRow, (int)activity.Importance );
					else if ( pd.Name == binding.LocationMember )
						pd.SetValue( dataRow, activity.Location );
					else if ( pd.Name == binding.OriginalStartDateTimeUtcMember )
					{
						if ( activity.OriginalStartDateTimeUtc != null )
							pd.SetValue( dataRow, activity.OriginalStartDateTimeUtc.Value );
					}
					else if ( pd.Name == binding.RecurrenceKeyMember )
					{
						if ( activity.RecurrenceKey == null )
						{
							if (! (pd.GetValue( dataRow ) is int ))
								pd.SetValue( dataRow, System.DBNull.Value );
						} else {
							pd.SetValue( dataRow, int.Parse( activity.RecurrenceKey ) );
						}
					}
					else if ( pd.Name == binding.RecurrencePatternMember )
					{
						if ( activity.Recurrence == null )
						{
							// Without a recurrence the pattern column gets an empty string, which
							// reads back as no recurrence.
							pd.SetValue( dataRow, "" );
						} else {
							string recurrencePattern = this.EncodeRecurrence( activity.Recurrence );
							pd.SetValue( dataRow, recurrencePattern );
						}
					}
					else if ( pd.Name == binding.ReminderIntervalMember )
						pd.SetValue( dataRow, activity.ReminderInterval.TotalSeconds );
					else if ( pd.Name == binding.ResourceKeyMember )
						pd.SetValue( dataRow, activity.ResourceKey );
					else if ( pd.Name == binding.ShowTimeAsMember )
						pd.SetValue( dataRow, (int)activity.ShowTimeAs );
					else if ( pd.Name == binding.StartDateTimeUtcMember )
						pd.SetValue( dataRow, activity.StartDateTimeUtc.Value );
					else if ( pd.Name == binding.StatusMember )
						pd.SetValue( dataRow, (int)activity.Status );
				}
			}
		}

		/// <summary>
		/// Marks the first row with the given key as OutsideWebScheduleRange instead of removing
		/// it, as the view path of RemoveVariance does. The status column is looked up
		/// case-sensitively through the collection indexer.
		/// </summary>
		private void DeleteVarianceDataRows( string dataKey, object dataSource, string dataKeyMember, string dataMember )
		{
			// Validate and get list from datasource for intermediate objects
			object dataRow = FindDataRow( dataKey, dataSource, dataKeyMember, dataMember );
			if ( dataRow != null )
			{
				// use reflection to set values
				PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( dataRow );
				PropertyDescriptor pd = pdc[this.VarianceBinding.StatusMember];
				if ( pd != null )
					pd.SetValue( dataRow, ActivityStatus.OutsideWebScheduleRange );
			}
		}

		/// <summary>
		/// Collects every row whose key value, as a string, equals dataKey's string form, then
		/// removes them in a second pass so that the collection is not changed while it is being
		/// enumerated. Comparing strings lets a Guid key match a string column holding the same
		/// text.
		/// </summary>
		private void DeleteAppointmentDataRows( object dataKey, object dataSource, string dataKeyMember, string dataMember )
		{
			// Validate and get list from datasource for intermediate objects
			WebScheduleGenericDataProvider.DataSourceType sourceType =  AnalyzeDataSource( dataSource );
			ArrayList foundDataRows = new ArrayList();

			// dig out the table
			if ( sourceType == WebScheduleGenericDataProvider.DataSourceType.DataSet)
			{
				DataTable table = null;
				if ( dataMember != null && dataMember != string.Empty )
					table = ((DataSet)dataSource).Tables[dataMember];
				else
					table = ((DataSet)dataSource).Tables[0];

				// look for dataKeyMember in table

				foreach( DataRowView row in table.DefaultView )
				{
					PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( row );
					PropertyDescriptor pd = pdc.Find( dataKeyMember, true );
					if ( pd != null )
					{
						object result = pd.GetValue( row );
						if ( result != null && result != System.DBNull.Value && result.ToString().Equals( dataKey.ToString() ))
							foundDataRows.Add( row );
					}
				}

				foreach (object row in foundDataRows)
				{
					// remove the row
					if ( table != null )
						((IListSource)table).GetList().Remove( row );
					else if ( table is IList )
						((IList)table).Remove( row );
				}


			} else if (sourceType == WebScheduleGenericDataProvider.DataSourceType.IEnumerable || sourceType == WebScheduleGenericDataProvider.DataSourceType.IListSource || sourceType == WebScheduleGenericDataProvider.DataSourceType.IHierarchicalEnumerable ) {
				IEnumerable records = null;
				if ( dataSource is IListSource )
					records = ((IListSource)dataSource).GetList();
				else
					records = (IEnumerable)dataSource;

				// look for dataKeyMember in table

				foreach( object record in records )
				{
					PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( record );
					PropertyDescriptor pd = pdc.Find( dataKeyMember, true );
					if ( pd != null )
					{
						object result = pd.GetValue( record );
						if ( result != null && result != System.DBNull.Value && result.ToString().Equals( dataKey.ToString() ))
							foundDataRows.Add( record );
					}
				}

				// An enumerable that is neither an IList nor an IListSource has nothing to remove
				// from, so its matches are found but left in place.
				if ( dataSource is IList )
				{
					foreach (object row in foundDataRows)
					{
						// remove the row
						((IList)dataSource).Remove( row );
					}
				} else if ( dataSource is IListSource ) {
					foreach (object row in foundDataRows)
					{
						// remove the row
						((IListSource)dataSource).GetList().Remove( row );
					}

				}
			} else if (sourceType == WebScheduleGenericDataProvider.DataSourceType.DataReader) {
				// datareaders are forward only so you can't remove or edit its records
				throw new NotSupportedException(SR.GetString("LE_WebScheduleGenericDataProvider_DataReaderUpdates"));
			}
		}

		/// <summary>
		/// Returns the first row whose key value, as a string, equals dataKey's string form. It
		/// returns null when nothing matches or when the source kind is not handled, and it throws
		/// for a data reader.
		/// </summary>
		private object FindDataRow( object dataKey, object dataSource, string dataKeyMember, string dataMember )
		{
			object dataRow = null;

			// Validate and get list from datasource for intermediate objects
			WebScheduleGenericDataProvider.DataSourceType sourceType =  AnalyzeDataSource( dataSource );

			// dig out the table
			if ( sourceType == WebScheduleGenericDataProvider.DataSourceType.DataSet)
			{
				DataTable table = null;
				if ( dataMember != null && dataMember != string.Empty )
					table = ((DataSet)dataSource).Tables[dataMember];
				else
					table = ((DataSet)dataSource).Tables[0];

				// look for dataKeyMember in table

				foreach( DataRowView row in table.DefaultView )
				{
					PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( row );
					PropertyDescriptor pd = pdc.Find( dataKeyMember, true );
					if ( pd != null )
					{
						object result = pd.GetValue( row );
						if ( result != null && result != System.DBNull.Value && result.ToString().Equals( dataKey.ToString() ))
						{
							dataRow = row;
							break;
						}
					}
				}
			} else if (sourceType == WebScheduleGenericDataProvider.DataSourceType.IEnumerable || sourceType == WebScheduleGenericDataProvider.DataSourceType.IListSource || sourceType == WebScheduleGenericDataProvider.DataSourceType.IHierarchicalEnumerable ) {
				IEnumerable records = null;
				if ( dataSource is IListSource )
					records = ((IListSource)dataSource).GetList();
				else
					records = (IEnumerable)dataSource;

				// look for dataKeyMember in table
				foreach( object record in records )
				{
					PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties( record );
					PropertyDescriptor pd = pdc.Find( dataKeyMember, true );
					if ( pd != null )
					{
						object result = pd.GetValue( record );
						if ( result != null && result != System.DBNull.Value && result.ToString().Equals( dataKey.ToString() ))
						{
							dataRow = record;
							break;
						}
					}
				}
			} else if (sourceType == WebScheduleGenericDataProvider.DataSourceType.DataReader) {
				// datareaders are forward only so you can't remove or edit its records
				throw new NotSupportedException(SR.GetString("LE_WebScheduleGenericDataProvider_DataReaderUpdates"));
			}

			return dataRow;
		}
		#endregion

		#region Utility Methods
		/// <summary>
		/// This will iterate through the control hiearchy and return a <see cref="System.Web.UI.Control"/> that is a match.
		/// </summary>
		/// <param name="control"></param>
		/// <param name="controlID"></param>
		/// <returns></returns>
		public Control FindDataSourceControl( Control control, string controlID )
		{
			// Searches each enclosing naming container, from the nearest outward, until the ID is
			// found or the page is reached, so a data source in an outer container can be found
			// from inside a template. It returns null when even the page does not hold the ID, and
			// throws HttpException if the chain ends before reaching the page.
			Control namingContainer = control;
			Control innerControl = null;
			// When called on the page itself, only the page's own FindControl is used.
			if ( control == control.Page )
				return control.FindControl( controlID );

			do
			{
				namingContainer = namingContainer.NamingContainer;
				if ( namingContainer == null )
                    throw new HttpException(SR.GetString("LD_WebScheduleGenericDataProvider_NoNamingContainer", control.GetType().Name, control.ID));
				
				innerControl = namingContainer.FindControl( controlID );
			} while (innerControl == null && namingContainer != control.Page);
            
            return innerControl;
		}

        private void ValidateDataSource(object dataSource)
        {
            if (dataSource != null)
            {
                if (!(dataSource is IListSource || dataSource is IEnumerable || dataSource is IDataSource))
                    throw new InvalidOperationException( SR.GetString("LE_WebScheduleGenericDataProvider_InvalidDataSourceType" ));
            }
        }

		/// <summary>
		/// The order of the tests matters. A DataSet is also an IListSource, many types are
		/// IEnumerable, and a SiteMapDataSource is both hierarchical and an IDataSource, so the
		/// more specific tests come first.
		/// </summary>
		private WebScheduleGenericDataProvider.DataSourceType AnalyzeDataSource( object dataSource )
		{
			if (dataSource == null)
				return WebScheduleGenericDataProvider.DataSourceType.Invalid;
			else if ( dataSource is SiteMapDataSource )
				return WebScheduleGenericDataProvider.DataSourceType.INavigateUIData;
			else if ( dataSource is IHierarchicalEnumerable )
				return WebScheduleGenericDataProvider.DataSourceType.IHierarchicalEnumerable;
			else if ( dataSource is IHierarchicalDataSource )
				return WebScheduleGenericDataProvider.DataSourceType.IHierarchicalDataSource;
			else if ( dataSource is DataSet )
				return WebScheduleGenericDataProvider.DataSourceType.DataSet;
			else if ( dataSource is IListSource )
				return WebScheduleGenericDataProvider.DataSourceType.IListSource;
			else if ( dataSource is IDataSource )
				return WebScheduleGenericDataProvider.DataSourceType.IDataSource;
			else if ( dataSource is IEnumerable )
				return WebScheduleGenericDataProvider.DataSourceType.IEnumerable;

			return WebScheduleGenericDataProvider.DataSourceType.Invalid;
		}
		#endregion
		#region DataSourceType Enum
		/// <summary>
		///  Used to determine the type of datasource the <see cref="WebScheduleGenericDataProvider"/>  has been bound to.
		/// </summary>
        public enum DataSourceType
        {
            /// <summary>Invalid datasource.</summary>
            Invalid,
            /// <summary>IDataSource control - not enumerable source.</summary>
            DataSourceObject,
            /// <summary>IEnumerable&lt;string&gt; and similar.</summary>
            ScalerEnumerable,
            /// <summary>IEnumerable datasource.</summary>
            IEnumerable,
            /// <summary>IListSource datasource.</summary>
            IListSource,
            /// <summary>IDataSource - n.</summary>
            IDataSource,
            /// <summary>IHierarchicalEnumerable datasource.</summary>
            IHierarchicalEnumerable,
            /// <summary>IHierarchicalDataSource - IDataSource control.</summary>
            IHierarchicalDataSource,
            /// <summary>INavigateUIData datasource.</summary>
            INavigateUIData,
            /// <summary>XmlDocument</summary>
            Xml,
            /// <summary>DataSet or DataSetView</summary>
            DataSet,
            /// <summary>DataTable</summary>
            DataTable,
            /// <summary>DataView</summary>
            DataView,
            /// <summary>DataReader</summary>
            DataReader
        }
		#endregion
    }

	#endregion
}
