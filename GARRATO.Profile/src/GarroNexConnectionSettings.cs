/*
 * Holds the settings that decide whether the program reaches its data through a database
 * connection string or through a data portal server, and loads them from an XML config.txt beside
 * the assembly. GetConnectionData must run first to fill the connection type, database type and
 * connection string or portal server. The read-only properties then derive their answers from
 * those fields, and SingleUserConnection caches its answer on first read. TrialLiteFlip edits the
 * same config.txt as raw text, swapping the database file name between its two forms.
 */
using System;
using System.Xml;
using System.IO;
namespace GARRATO.Profile
{
	[Serializable]
	public class GarroNexConnectionSettings
	{
		public enum DataBaseType
		{
			UnknownDBType,
			FireBird,
			MSSQL,
			Oracle
		}
		
		public enum ConnectionType
		{
			UnknownConnectionType,
			DataPortal,
			DataBase
		}
		
		private DataBaseType _dbType=DataBaseType.UnknownDBType;
		private ConnectionType _cnType=ConnectionType.UnknownConnectionType;
		/// <summary>
		/// Null means not yet computed; SingleUserConnection fills it on first read and keeps that
		/// answer.
		/// </summary>
		private bool? _IsSingleUser=null;
		

		
		/// <summary>
		/// True only for DataPortal, giving the same answer as UsingDataPortal; an unknown type
		/// counts as not remote.
		/// </summary>
		public bool IsRemote
		{
			get
			{
				return (_cnType==ConnectionType.DataPortal);
			}
		}
		
		private string _DataBaseConnectionString="";
		
		private string _DataPortalConnection="";
		
		public GarroNexConnectionSettings()
		{
			
		}
		
		
		
		
		public override string ToString()
		{
			System.Text.StringBuilder sb=new System.Text.StringBuilder();
			sb.Append("\r\n\tGarroNex Connection:");
			sb.Append("\r\n\t");
			sb.Append(_cnType.ToString());
			sb.Append(" - ");
			if(_cnType==ConnectionType.DataBase)
			{
				sb.Append(_DataBaseConnectionString);
				//token it and display anything different
				if(_DataBaseConnectionString !=DataBaseConnectionStringUnTokenized)
				{
					sb.Append(" ("+DataBaseConnectionStringUnTokenized+")");
				}
			}
			else
			{
				sb.Append(_DataPortalConnection);
			}
			
			sb.Append("\r\n");
			
			
			return sb.ToString();
		}
		
		public DataBaseType DBType
		{
			get
			{
				return _dbType;
			}
			set
			{
				_dbType=value;
			}
		}
		
		public ConnectionType CNType
		{
			get
			{
				return _cnType;
			}
			set
			{
				_cnType=value;
			}
		}
		
		public bool UsingDataPortal
		{
			get
			{
				return (_cnType==ConnectionType.DataPortal);
			}
		}
		
		public string DataBaseConnectionString
		{
			get
			{
				return _DataBaseConnectionString;
			}
			set
			{
				_DataBaseConnectionString=value;
			}
		}
		
		public string DataBaseConnectionStringUnTokenized
		{
			get
			{
				//this token handler will do it for database file connections syntax
				string sToken="%AllUsersProfile%";
				
				// The case-insensitive search expands only the last occurrence; for example
				// "Database=%allusersprofile%\db\x.fdb" becomes "Database=" plus the common
				// application data folder plus "\db\x.fdb".
				int nIndex=_DataBaseConnectionString.LastIndexOf(sToken,StringComparison.InvariantCultureIgnoreCase);
				if(nIndex!=-1)
				{
					return _DataBaseConnectionString.Substring(0,nIndex) + System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) + _DataBaseConnectionString.Substring(nIndex+sToken.Length);
				}
				return _DataBaseConnectionString;
				
			}
		}
		
		public string DataPortalConnection
		{
			get
			{
				return _DataPortalConnection;
			}
			set
			{
				_DataPortalConnection=value;
			}
		}
		
		public bool SingleUserConnection
		{
			get
			{
				if(_IsSingleUser==null)
				{
					// Spaces are stripped and the text lowercased first, so "ServerType = 1"
					// matches as well as "servertype=1".
					if(_DataBaseConnectionString.Replace(" ","").ToLowerInvariant().Contains("servertype=1"))
						_IsSingleUser=true;
					else
						_IsSingleUser=false;
				}

				return (bool)_IsSingleUser;
			}
		}
		
		
		public void GetConnectionData()
		{
			
			XmlDocument xmlDoc=new XmlDocument();
			// With no resolver, loading does not fetch external resources that the XML refers to.
			xmlDoc.XmlResolver=null;
			string sFile;
			XmlNode xmNode;
			
			//look first at the current directory
			sFile=System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)+System.IO.Path.DirectorySeparatorChar.ToString()+ "config.txt";

			

			// The assembly's load location can differ from its code base directory, so the code
			// base directory is tried second before failing.
			if(!System.IO.File.Exists(sFile))
			{
				//now look where the exe is
				sFile=System.IO.Path.GetDirectoryName(new System.Uri(System.Reflection.Assembly.GetExecutingAssembly().EscapedCodeBase).LocalPath)+System.IO.Path.DirectorySeparatorChar.ToString()+ "config.txt";
				
				if(!System.IO.File.Exists(sFile))
				{
					throw new System.ApplicationException("Error config.txt file is missing. \r\nIt should be here:\r\n" + sFile);			
				}
			}
			
			xmlDoc.Load(sFile);
			
			// The path is wrapped in parentheses only so that it can be appended to the error
			// messages below.
			sFile="("+sFile+")";
			
			
			xmNode=xmlDoc.SelectSingleNode("/configuration/ConnectionType");
			if(xmNode==null || string.IsNullOrEmpty(xmNode.InnerText))
			{
				throw new System.ApplicationException("Required setting ConnectionType is not set in configuration file\r\n"+sFile);			
			}
			
			// Matching is exact and case-sensitive, so "database" is rejected with the list of
			// valid values.
			switch(xmNode.InnerText)
			{
				case "DataBase":
					_cnType = ConnectionType.DataBase;
					break;
				case "DataPortal":
					_cnType = ConnectionType.DataPortal;
					break;
				default:
					throw new System.ApplicationException("Connection type: \""+xmNode.InnerText+"\" not valid in configuration file\r\nValid values are: DataBase or DataPortal\r\n"+sFile);			
				
			}
			
			
			if(_cnType==ConnectionType.DataBase)
			{
				
				xmNode=xmlDoc.SelectSingleNode("/configuration/DataBaseType");
				if(xmNode==null || string.IsNullOrEmpty(xmNode.InnerText))
				{
					throw new System.ApplicationException("Required setting DataBaseType is not set in configuration file\r\n"+sFile);			
				}
				
				// Only MSSQL and FireBird are accepted here, so Oracle is never set by this
				// loader.
				switch(xmNode.InnerText)
				{
					case "MSSQL":
						_dbType = DataBaseType.MSSQL;
						break;
					case "FireBird":
						_dbType = DataBaseType.FireBird;
						break;
					default:
						throw new System.ApplicationException("Database type: \""+xmNode.InnerText+"\" not valid in application configuration file\r\nValid values are: MSSQL or FireBird\r\n"+sFile);			
				}
				//Get connection string
				xmNode=xmlDoc.SelectSingleNode("/configuration/DataBaseConnectionString");
				if(xmNode==null || string.IsNullOrEmpty(xmNode.InnerText))
				{
					throw new System.ApplicationException("Required setting DataBaseConnectionString is not set in configuration file\r\n"+sFile);			
				}
				_DataBaseConnectionString=xmNode.InnerText;
				
			}
			else
			{
				// In the portal branch the database type and connection string keep whatever
				// values they had before this call.
				xmNode=xmlDoc.SelectSingleNode("/configuration/PortalServer");
				if(xmNode==null || string.IsNullOrEmpty(xmNode.InnerText))
				{
					throw new System.ApplicationException("Required setting PortalServer is not set in configuration file\r\n"+sFile);			
				}
				_DataPortalConnection=xmNode.InnerText;
			}
				
		}
		
		public void TrialLiteFlip()
		{
			string sFile,sLine;

			// Uses the same two-step lookup for config.txt as GetConnectionData.
			sFile=System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)+System.IO.Path.DirectorySeparatorChar.ToString() + "config.txt";
			
		
			if(!System.IO.File.Exists(sFile))
			{
				//now look where the exe is
				sFile=System.IO.Path.GetDirectoryName(new System.Uri(System.Reflection.Assembly.GetExecutingAssembly().EscapedCodeBase).LocalPath)+System.IO.Path.DirectorySeparatorChar.ToString()+ "config.txt";
				if(!System.IO.File.Exists(sFile))
				{
					throw new System.ApplicationException("Error config.txt file is missing. \r\nIt should be here:\r\n" + sFile);			
				}
			}
			
			
		

			//open the lite or pro config.txt file and read it then close it
			System.IO.StreamReader sr=new StreamReader(sFile);
			sLine=sr.ReadToEnd();
			sr.Close();
			
			// "garronex.fdb" is not a substring of "garronexlite.fdb", so the two checks tell the
			// forms apart; if both appear, the first branch wins and every match is replaced.
			if(sLine.IndexOf("garronex.fdb",StringComparison.InvariantCultureIgnoreCase)>=0)
			{
				sLine=System.Text.RegularExpressions.Regex.Replace(sLine,"garronex.fdb","garronexlite.fdb",System.Text.RegularExpressions.RegexOptions.IgnoreCase);
			}
			else if(sLine.IndexOf("garronexlite.fdb", StringComparison.InvariantCultureIgnoreCase) >= 0)
			{
				sLine=System.Text.RegularExpressions.Regex.Replace(sLine,"garronexlite.fdb","garronex.fdb",System.Text.RegularExpressions.RegexOptions.IgnoreCase);
			}
			else
			{
				throw new System.ApplicationException("Error config.txt file does not contain a reference to GarroNex.fdb or GarroNexLite.fdb");			
			}
			
			//Now open the config file again and write out the new named one and close it.
			StreamWriter sw=new StreamWriter(sFile);			
			sw.Write(sLine);
			sw.Close();
		}
	}
}
