using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.WebSchedule;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// Base of the schedule's data providers: connects to a WebScheduleInfo, answers its data
	/// contexts (fetch, add, update, remove of activities, variances, recurrences, resources,
	/// reminders and snoozes) through the overridable operations, and keeps the data bindings and
	/// connection settings its subclasses use. A provider class that carries a licence attribute
	/// is validated when made, as the schedule's views are.
	/// (Written from its subclasses: WebScheduleGenericDataProvider, the OleDb and SqlClient providers.)
	/// </summary>
	[ToolboxItem( false )]
	public abstract class WebScheduleDbProvider : Control, IDataFetch
	{
		private WebScheduleInfo webScheduleInfo;
		private AppointmentBinding appointmentBinding;
		private VarianceBinding varianceBinding;
		private ResourceBinding resourceBinding;
		private RecurrenceBinding recurrenceBinding;
		private License license;

		/// <summary>Version of the table layout the database providers read and write (year, volume, revision).</summary>
		internal const string SCHEMAVERSION = "20103";

		/// <summary>Whether commands are stored procedures (set by the SQL Server provider).</summary>
		protected bool _shouldUseStoredProcs;

		public event InitializeActivityEventHandler InitializeActivity;
		public event InitializeRecurrenceEventHandler InitializeRecurrence;
		public event InitializeResourceEventHandler InitializeResource;
		public event DataProviderErrorEventHandler DataProviderError;

		protected WebScheduleDbProvider()
		{
			this.license = LicenseManager.Validate( this.GetType(), this );
			this._shouldUseStoredProcs = this.UseStoredProcedureDefault;
		}

		public override void Dispose()
		{
			if ( this.license != null )
			{
				this.license.Dispose();
				this.license = null;
			}
			base.Dispose();
		}

		#region Values

		protected internal object GetValue( string id, object defaultValue )
		{
			object value = this.ViewState[id];
			return value == null ? defaultValue : value;
		}

		protected internal void SetValue( string id, object value )
		{
			this.ViewState[id] = value;
		}

		#endregion Values

		#region Schedule connection

		/// <summary>ID of the WebScheduleInfo on the page the provider serves.</summary>
		[DefaultValue( "" )]
		public string WebScheduleInfoID
		{
			get { return (string)this.GetValue( "WebScheduleInfoID", string.Empty ); }
			set { this.SetValue( "WebScheduleInfoID", value ); this.webScheduleInfo = null; }
		}

		/// <summary>The schedule the provider fills; setting it makes the schedule fetch through this provider.</summary>
		[Browsable( false ), DesignerSerializationVisibility( DesignerSerializationVisibility.Hidden )]
		public WebScheduleInfo WebScheduleInfo
		{
			get
			{
				if ( this.webScheduleInfo == null && this.WebScheduleInfoID.Length > 0 && this.Page != null )
					this.WebScheduleInfo = FindInfo( this.Page, this.WebScheduleInfoID );
				return this.webScheduleInfo;
			}
			set
			{
				this.webScheduleInfo = value;
				if ( value != null )
					value.DataProvider = this;
				foreach ( ScheduleDataBinding binding in new ScheduleDataBinding[] { this.appointmentBinding, this.varianceBinding, this.resourceBinding, this.recurrenceBinding } )
					if ( binding != null )
						binding.WebScheduleInfo = value;
			}
		}

		private static WebScheduleInfo FindInfo( Control parent, string id )
		{
			WebScheduleInfo info = parent.FindControl( id ) as WebScheduleInfo;
			if ( info != null )
				return info;
			foreach ( Control child in parent.Controls )
			{
				info = FindInfo( child, id );
				if ( info != null )
					return info;
			}
			return null;
		}

		protected override void OnInit( EventArgs e )
		{
			base.OnInit( e );
			// connect early so that the schedule fetches through this provider
			WebScheduleInfo info = this.WebScheduleInfo;
		}

		#endregion Schedule connection

		#region Bindings

		private T Bind<T>( ref T binding, Func<T> create ) where T : ScheduleDataBinding
		{
			if ( binding == null )
			{
				binding = create();
				binding.WebScheduleInfo = this.webScheduleInfo;
			}
			return binding;
		}

		[PersistenceMode( PersistenceMode.InnerProperty ), DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public AppointmentBinding AppointmentBinding { get { return Bind( ref this.appointmentBinding, () => new AppointmentBinding() ); } }

		[PersistenceMode( PersistenceMode.InnerProperty ), DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public VarianceBinding VarianceBinding { get { return Bind( ref this.varianceBinding, () => new VarianceBinding() ); } }

		[PersistenceMode( PersistenceMode.InnerProperty ), DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public ResourceBinding ResourceBinding { get { return Bind( ref this.resourceBinding, () => new ResourceBinding() ); } }

		[PersistenceMode( PersistenceMode.InnerProperty ), DesignerSerializationVisibility( DesignerSerializationVisibility.Content )]
		public RecurrenceBinding RecurrenceBinding { get { return Bind( ref this.recurrenceBinding, () => new RecurrenceBinding() ); } }

		#endregion Bindings

		#region Settings

		public SnoozePersistenceType SnoozePersistenceType
		{
			get { return (SnoozePersistenceType)this.GetValue( "SnoozePersistenceType", SnoozePersistenceType.ControlState ); }
			set { this.SetValue( "SnoozePersistenceType", value ); }
		}

		public string ConnectionString
		{
			get { return (string)this.GetValue( "ConnectionString", this.ConnectionStringDefault ); }
			set { this.SetValue( "ConnectionString", value ); }
		}

		protected virtual string ConnectionStringDefault { get { return string.Empty; } }

		protected virtual bool UseStoredProcedureDefault { get { return false; } }

		public bool UseStoredProcedures
		{
			get { return this._shouldUseStoredProcs; }
			set { this._shouldUseStoredProcs = value; }
		}

		/// <summary>Makes the connection the provider's commands run on.</summary>
		protected virtual IDbConnection CreateConnection( string connectionStr )
		{
			throw new NotSupportedException( SR.GetString( "LE_WebScheduleDbProvider_NoConnection", this.GetType().Name ) );
		}

		/// <summary>True for the data source controls this provider takes its rows from.</summary>
		protected virtual bool FilterDataSource( DataSourceControl source )
		{
			return source != null;
		}

		/// <summary>The database's function for the current UTC time, stamped on written rows.</summary>
		protected virtual string GetTimestampFunction()
		{
			return string.Empty;
		}

		#endregion Settings

		#region Data contexts

		/// <summary>Answers a data context by its operation.</summary>
		public virtual void Fetch( DataContext context )
		{
			if ( context is FetchActivitiesContext ) this.FetchActivities( (FetchActivitiesContext)context );
			else if ( context is FetchResourcesContext ) this.FetchResource( (FetchResourcesContext)context );
			else if ( context is FetchRecurrencesContext ) this.FetchRecurrences( (FetchRecurrencesContext)context );
			else if ( context is FetchVariancesContext ) this.FetchVariances( (FetchVariancesContext)context );
			else if ( context is FetchRemindersContext ) this.FetchReminders( (FetchRemindersContext)context );
			else if ( context is AddVarianceContext ) this.AddVariance( (AddVarianceContext)context );
			else if ( context is AddActivityContext ) this.AddActivity( (AddActivityContext)context );
			else if ( context is UpdateVarianceContext ) this.UpdateVariance( (UpdateVarianceContext)context );
			else if ( context is UpdateActivityContext ) this.UpdateActivity( (UpdateActivityContext)context );
			else if ( context is RemoveVarianceContext ) this.RemoveVariance( (RemoveVarianceContext)context );
			else if ( context is RemoveActivityContext ) this.RemoveActivity( (RemoveActivityContext)context );
			else if ( context is AddRecurrenceContext ) this.AddRecurrence( (AddRecurrenceContext)context );
			else if ( context is UpdateRecurrenceContext ) this.UpdateRecurrence( (UpdateRecurrenceContext)context );
			else if ( context is RemoveRecurrenceContext ) this.RemoveRecurrence( (RemoveRecurrenceContext)context );
			else if ( context is AddResourceContext ) this.AddResource( (AddResourceContext)context );
			else if ( context is UpdateResourceContext ) this.UpdateResource( (UpdateResourceContext)context );
			else if ( context is RemoveResourceContext ) this.RemoveResource( (RemoveResourceContext)context );
			else if ( context is UpdateRemindersContext ) this.UpdateReminder( (UpdateRemindersContext)context );
			else if ( context is UpdateSnoozeContext ) this.UpdateSnoozeInternal( (UpdateSnoozeContext)context );
		}

		// A provider answers the operations its data source supports; the others leave the schedule as it is.
		protected virtual void FetchActivities( FetchActivitiesContext context ) { }
		protected virtual void FetchResource( FetchResourcesContext context ) { }
		protected virtual void FetchRecurrences( FetchRecurrencesContext context ) { }
		protected virtual void FetchVariances( FetchVariancesContext context ) { }
		protected virtual void FetchReminders( FetchRemindersContext context ) { }
		protected virtual void AddActivity( AddActivityContext context ) { }
		protected virtual void UpdateActivity( UpdateActivityContext context ) { }
		protected virtual void RemoveActivity( RemoveActivityContext context ) { }
		protected virtual void AddVariance( AddVarianceContext context ) { }
		protected virtual void UpdateVariance( UpdateVarianceContext context ) { }
		protected virtual void RemoveVariance( RemoveVarianceContext context ) { }
		protected virtual void AddRecurrence( AddRecurrenceContext context ) { }
		protected virtual void UpdateRecurrence( UpdateRecurrenceContext context ) { }
		protected virtual void RemoveRecurrence( RemoveRecurrenceContext context ) { }
		protected virtual void AddResource( AddResourceContext context ) { }
		protected virtual void UpdateResource( UpdateResourceContext context ) { }
		protected virtual void RemoveResource( RemoveResourceContext context ) { }
		internal virtual void UpdateReminder( UpdateRemindersContext context ) { }

		/// <summary>Keeps a snooze of a reminder in the context's snooze list (or drops it when dismissed).</summary>
		protected virtual void UpdateSnoozeInternal( UpdateSnoozeContext context )
		{
			if ( context == null || context.SnoozeList == null || context.Snooze == null )
				return;
			context.SnoozeList.Remove( context.Snooze );
			if ( context.Snooze.Interval.Ticks > 0 )
				context.SnoozeList.Add( context.Snooze );
		}

		/// <summary>Reads the snoozes a client kept in its cookie: "key|intervalTicks|lastSnoozeTicks" entries, comma separated.</summary>
		protected void EnlistSnoozesFromCookie( HttpCookie cookie, IList snoozeList )
		{
			if ( cookie == null || snoozeList == null || string.IsNullOrEmpty( cookie.Value ) )
				return;
			foreach ( string entry in HttpUtility.UrlDecode( cookie.Value ).Split( ',' ) )
			{
				string[] parts = entry.Split( '|' );
				long interval, last;
				if ( parts.Length != 3 || !long.TryParse( parts[1], out interval ) || !long.TryParse( parts[2], out last ) )
					continue;
				Snooze snooze = new Snooze();
				snooze.ActivityKey = parts[0];
				snooze.Interval = new TimeSpan( interval );
				snooze.LastSnooze = new TimeSpan( last );
				snoozeList.Add( snooze );
			}
		}

		#endregion Data contexts

		#region Initialize events

		/// <summary>Hands a fetched activity to the page, then adds it to the collection it was fetched for.</summary>
		protected void OnInitializeActivity( Appointment activity, IList ownerCollection )
		{
			if ( this.InitializeActivity != null )
				this.InitializeActivity( this, new InitializeActivityEventArgs( activity, ownerCollection ) );
			if ( ownerCollection != null && !ownerCollection.Contains( activity ) )
				ownerCollection.Add( activity );
		}

		protected void OnInitializeRecurrence( Recurrence recurrence, IList ownerCollection )
		{
			if ( this.InitializeRecurrence != null )
				this.InitializeRecurrence( this, new InitializeRecurrenceEventArgs( recurrence, ownerCollection ) );
			if ( ownerCollection != null && !ownerCollection.Contains( recurrence ) )
				ownerCollection.Add( recurrence );
		}

		protected void OnInitializeResource( Resource resource, IList ownerCollection )
		{
			if ( this.InitializeResource != null )
				this.InitializeResource( this, new InitializeResourceEventArgs( resource, ownerCollection ) );
			if ( ownerCollection != null && !ownerCollection.Contains( resource ) )
				ownerCollection.Add( resource );
		}

		/// <summary>Reports that a row changed in the data source since it was read (its version differs).</summary>
		protected void OnConcurrencyConflict( object conflictObject, DataProviderErrorEventArgs e )
		{
			this.OnDataProviderError( e );
		}

		/// <summary>Reports a data error to the page; true when a handler asked to go on.</summary>
		protected bool OnDataProviderError( DataProviderErrorEventArgs e )
		{
			if ( this.DataProviderError == null )
				return false;
			this.DataProviderError( this, e );
			return true;
		}

		#endregion Initialize events
	}

	/// <summary>
	/// A data operation's parameters: the entries a command may name and how their values are taken.
	/// (Written from DataParameterSpecialRuleAdapter and DataParameterSurrogate.)
	/// </summary>
	public class OperationContext
	{
		public class ParameterEntry
		{
			/// <summary>A rule applied when a value is given to a parameter.</summary>
			public enum SpecialRule
			{
				None = 0,
				/// <summary>A missing (null) date stands for the latest date the database holds.</summary>
				TreatNullAsMaxDate = 1,
			}
		}
	}
}
