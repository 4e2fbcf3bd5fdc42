using System;
using System.Drawing;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel;
using System.Security.Permissions;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Design;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// A schedule data provider that stores its data in SQL Server.
	/// </summary>
	[IntellisenseTargetNamespaceAttribute( "http://schemas.webschedule.example/ASPNET/WebControls/WebScheduleData" )]
	[System.ComponentModel.LicenseProviderAttribute( typeof( UltraLicenseProvider ) )]
	[UltraLicenseAttribute("WebScheduleSqlClientDataProvider")]
	public class WebScheduleSqlClientProvider : WebScheduleDbProvider 
	{
		static private readonly string defaultConnectionString = @"Data Source=(local); Initial Catalog=WebSchedule1; User ID=sa; Password=; Packet Size=4096;";

		/// <summary>
		/// Creates a default instance of WebScheduleSqlClientProvider.
		/// </summary>
		public WebScheduleSqlClientProvider()
		{
			_shouldUseStoredProcs = true;
		}


		#region Overridden Properties

		/// <summary>
		/// Gets the default connection string.
		/// </summary>
		protected override string ConnectionStringDefault
		{
			get { return WebScheduleSqlClientProvider.defaultConnectionString; }
		}

		/// <summary>
		/// Returns True if the control is to use stored procedures when accessing data.
		/// </summary>
		protected override bool UseStoredProcedureDefault
		{
			get { return true; }
		}

		#endregion // Overridden Properties

		#region Overridden Methods

		/// <summary>
		/// Creates an SqlConnection.
		/// </summary>
		/// <param name="connectionStr">The connection string to use for creating the connection.</param>
		/// <returns>An IDbConnection.</returns>
		protected override IDbConnection CreateConnection( String connectionStr )
		{
			return new SqlConnection( connectionStr );
		}

		/// <summary>
		/// Provides the function used to get the timestamp of the database.
		/// </summary>
		/// <returns>The timestamp function.</returns>
		protected override string GetTimestampFunction()
		{ 
			return "getutcdate()";
		}

		#endregion // Overridden Methods
	}
}
