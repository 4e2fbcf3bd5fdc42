using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using System.Data.OleDb;
using System.ComponentModel;
using System.Security.Permissions;
using System.IO;
using Microsoft.Win32;
using Infragistics.WebUI.Shared;
using Infragistics.WebUI.Design;

namespace Infragistics.WebUI.Data
{
	/// <summary>
	/// A schedule data provider that stores its data in an Access database through OLE DB.
	/// </summary>
	[IntellisenseTargetNamespaceAttribute( "http://schemas.webschedule.example/ASPNET/WebControls/WebScheduleData" )]
	[System.ComponentModel.LicenseProviderAttribute( typeof( UltraLicenseProvider ) )]
	[UltraLicenseAttribute("WebScheduleOleDbDataProvider")]
	public class WebScheduleOleDbProvider : WebScheduleDbProvider 
	{
		static internal string GetDefaultDatabasePath()
		{
			string vernum = WebScheduleDbProvider.SCHEMAVERSION.Substring(0,4);
			string rev = WebScheduleDbProvider.SCHEMAVERSION.Substring(4,1);

			string installPath = String.Format(@"C:\Program Files\Infragistics\NetAdvantage {0} Volume {1} CLR 3.5\ASP.NET\Samples\Data\", vernum, rev);

			return installPath;
		}

		static private readonly string _defaultConnectionStringTemplate = @"Jet OLEDB:Global Partial Bulk Ops=2;Jet OLEDB:Registry Path=;Jet OLEDB:Database Locking Mode=1;Data Source=""$INSTALLPATH$"";Mode=Share Deny None;Jet OLEDB:Engine Type=5;Provider=""Microsoft.Jet.OLEDB.4.0"";Jet OLEDB:System database=;Jet OLEDB:SFP=False;persist security info=False;Extended Properties=;Jet OLEDB:Compact Without Replica Repair=False;Jet OLEDB:Encrypt Database=False;Jet OLEDB:Create System Database=False;Jet OLEDB:Don't Copy Locale on Compact=False;User ID=Admin;Jet OLEDB:Global Bulk Transactions=1";
		private static string _defaultConnectionString = null;
		private static string _defaultDataFileName = "WebSchedule{0}.mdb";
		private static string _defaultDataDirRegistryLocation = @"Infragistics\NetAdvantage\Net\Full\ASP.NET\CLR3x\Version10.3\WebDataDir";

		private static string defaultConnectionString
		{
			get
			{
				if( _defaultConnectionString == null )
				{
					RegistryKey[] roots = new RegistryKey[] { Registry.ClassesRoot, Registry.CurrentUser };

					string sitePath = null;
					int index = 0;

					while( sitePath == null && index < roots.Length )
					{
						try
						{
							using( RegistryKey key = roots[index].OpenSubKey( _defaultDataDirRegistryLocation ) )
							{
								if( key != null )
								{
									sitePath = (string)key.GetValue( null );
									key.Close();
								}
							}
							index++;
						}
						catch( System.Exception )
						{
							index = roots.Length;
						}
					}

					if( sitePath == null )
					{
						sitePath = GetDefaultDatabasePath();
					}

					sitePath += String.Format( _defaultDataFileName, WebScheduleDbProvider.SCHEMAVERSION );
					_defaultConnectionString = _defaultConnectionStringTemplate.Replace("$INSTALLPATH$", sitePath );
				}

				return _defaultConnectionString;
			}
		}


		/// <summary>
		/// Creates a default instance of WebScheduleOleDbProvider.
		/// </summary>
		public WebScheduleOleDbProvider()
		{
		}


		#region Overridden Properties

		/// <summary>
		/// Gets the default connection string.
		/// </summary>
		protected override string ConnectionStringDefault
		{
			get { return WebScheduleOleDbProvider.defaultConnectionString; }
		}

		#endregion // Overridden Properties

		#region Overridden Methods

		/// <summary>
		/// Creates an OleDbConnection.
		/// </summary>
		/// <param name="connectionStr">The connection string.</param>
		/// <returns>An OleDbConnection.</returns>
		protected override IDbConnection CreateConnection( String connectionStr )
		{
			return new OleDbConnection( connectionStr );
		}

        /// <summary>
        /// Used to filter the data sources to includes only AccessDataSources.
        /// </summary>
        /// <param name="source">The source being checked.</param>
        /// <returns>True if the source is an AccessDataSource; otherwise false.</returns>
        protected override bool FilterDataSource( DataSourceControl source )
		{
            return source is AccessDataSource;
        }

		/// <summary>
		/// Gets the timestamp function provided by the underlying database.
		/// </summary>
		/// <returns>The timestamp function.</returns>
		protected override string GetTimestampFunction()
		{ 
			return "Now()"; 
		}

		#endregion // Overridden Methods
	}
}
