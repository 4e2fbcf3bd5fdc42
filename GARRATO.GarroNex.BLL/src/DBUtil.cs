/*
 * Provides the shared database plumbing for the business layer, along with a handful of one-shot
 * maintenance operations. DBUtil holds one lazily created database object, and every helper here
 * goes through it. The helpers build command wrappers from SQL text, bind @ID or root-object
 * parameters, and return readers or scalars; other helpers splice region filters into query text,
 * maintain the keyword index, check for concurrent edits, convert times and coerce scalars. Each
 * DBManager nested class is a serializable command object: its static method passes a new instance
 * to CSLA.DataPortal.Update, which runs the instance's DataPortal_Update. Overloads that take a
 * transaction enlist in the caller's transaction, and the others run on their own.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	#region DB manager
	public partial class DBManager
	{
		public partial class Schemalizer
		{
			/// <summary>
			/// Upper-cases the whole text with the invariant culture, quoted literals included, and
			/// runs it inside the schema transaction held in _tr.
			/// </summary>
			public void DDL(string sDDL)
			{
				DBCommandWrapper dbc = DBUtil.GetCommandFromSQL(sDDL.ToUpperInvariant());
				DBUtil.DB.ExecuteNonQuery(dbc, _tr);
			}
			/// <summary>
			/// Same as DDL, but sends the text with its case unchanged, for statements whose
			/// literals or identifiers must keep their case.
			/// </summary>
			public void DDLNoUpper(string sDDL)
			{
				DBCommandWrapper dbc = DBUtil.GetCommandFromSQL(sDDL);
				DBUtil.DB.ExecuteNonQuery(dbc, _tr);
			}
			/// <summary>
			/// Upper-cases like DDL but runs without _tr, so the statement is not committed or
			/// rolled back together with the pending schema work.
			/// </summary>
			public void DDLNoTrans(string sDDL)
			{
				DBCommandWrapper dbc = DBUtil.GetCommandFromSQL(sDDL.ToUpperInvariant());
				DBUtil.DB.ExecuteNonQuery(dbc);

			}

			/// <summary>
			/// Adds a newly introduced right to every existing security group
			/// with the given default security level
			/// </summary>
			private void AddNewUserRightToAllSecurityGroups(string sRight, SecurityLevelTypes defaultSecurityLevel)
			{
				//retrieve a list of all security groups
				SafeDataReader dr = null;
				// The group IDs are collected into a list and the reader is closed before any
				// insert runs, so inserts never execute while the reader is still reading on the
				// same transaction.
				System.Collections.ArrayList oGroupIDs = new System.Collections.ArrayList();
				try
				{
					dr = DBUtil.GetReaderFromSQLString("SELECT aID FROM aSecurityGroup", _tr);
					while (dr.Read())
					{
						oGroupIDs.Add(dr.GetGuid("aID"));
					}
					dr.Close();
					foreach (Guid oGroup in oGroupIDs)
					{
						// Each group gets one new row with a fresh aID. Creator and modifier are
						// both the administrator, and created and modified are both the current
						// working time converted to UTC. If there are no groups, nothing is
						// inserted.
						DBCommandWrapper dbc = DBUtil.GetCommandFromSQL("INSERT INTO aUserRight (aID, aSecurityGroupID, aRight, aSecurityLevel, aCreated,aModified,aCreator,aModifier) VALUES (@ID,@SecurityGroupID,@Right,@SecurityLevel,@Created,@Modified,@CurrentUserID, @CurrentUserID)");
						dbc.AddInParameter("@ID", DbType.Guid, Guid.NewGuid());
						dbc.AddInParameter("@SecurityGroupID", DbType.Guid, oGroup);
						dbc.AddInParameter("@Right", DbType.String, sRight);
						// The enum is cast to int and bound as an Int16 parameter.
						dbc.AddInParameter("@SecurityLevel", DbType.Int16, (int)defaultSecurityLevel);
						dbc.AddInParameter("@CurrentUserID", DbType.Guid, User.AdministratorID);
						dbc.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
						dbc.AddInParameter("@Modified", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
						DBUtil.DB.ExecuteNonQuery(dbc, _tr);
					}

				}
				finally
				{
					// Closes the reader when reading or inserting throws before the normal Close
					// is reached.
					if (dr != null)
					{
						dr.Close();
					}
				}
			}


		}

		/// <summary>
		/// Sets the user column to null on every scheduled-user row of work order items: there is
		/// no WHERE clause and no transaction.
		/// </summary>
		[Serializable()]
		[System.ComponentModel.Browsable(false)]
		public class UnscheduleAllUsers
		{
			public UnscheduleAllUsers()
			{
			}
			/// <summary>
			/// Sends a new instance through the data portal, which then runs DataPortal_Update
			/// below.
			/// </summary>
			public static void Unschedule()
			{
				CSLA.DataPortal.Update(new UnscheduleAllUsers());
			}
			public void DataPortal_Update()
			{
				DBCommandWrapper dbc = null;

				dbc = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemScheduledUser SET AUSERID=null");
				DBUtil.DB.ExecuteNonQuery(dbc);
			}
		}
		/// <summary>
		/// Works like UnscheduleAllUsers, but writes one fixed ID literal into the user column of
		/// every scheduled-user row instead of null.
		/// </summary>
		[Serializable()]
		[System.ComponentModel.Browsable(false)]
		public class UnscheduleAllUsersToLite
		{
			public UnscheduleAllUsersToLite()
			{
			}
			public static void UnscheduleToLite()
			{
				CSLA.DataPortal.Update(new UnscheduleAllUsersToLite());
			}
			public void DataPortal_Update()
			{
				DBCommandWrapper dbc = null;
				dbc = DBUtil.GetCommandFromSQL("UPDATE aWorkorderItemScheduledUser SET AUSERID='{0A6AF710-366D-4CA8-BBC7-FCC75F0D1BD3}'");
				DBUtil.DB.ExecuteNonQuery(dbc);
			}
		}

		/// <summary>
		/// Repoints every reference to the source client so it refers to the destination client
		/// instead. Only the referencing rows are updated: the source client's own row is left in
		/// place.
		/// </summary>
		[Serializable()]
		[System.ComponentModel.Browsable(false)]
		public class MergeClients
		{
			/// <summary>
			/// Both IDs are set only by the constructor and are read during DataPortal_Update.
			/// </summary>
			private Guid _src; //SOURCE FROM WHICH TO MOVE
			private Guid _dest; //DESTINATION
			public MergeClients(Guid SourceClientID, Guid DestClientID)
			{
				_src = SourceClientID;
				_dest = DestClientID;
			}

			/// <summary>
			/// Entry point: it wraps the two IDs in an instance and runs the merge through the data
			/// portal.
			/// </summary>
			public static void Merge(Guid SourceClientID, Guid DestClientID)
			{
				CSLA.DataPortal.Update(new MergeClients(SourceClientID, DestClientID));
			}
			public void DataPortal_Update()
			{
				using (IDbConnection cn = DBUtil.DB.GetConnection())
				{
					cn.Open();
					// All six updates share this transaction, so any failure rolls back every
					// update made before it, and the exception is then rethrown to the caller.
					IDbTransaction tr = cn.BeginTransaction();
					try
					{
						DBCommandWrapper dbc = null;

						// Each statement gets a new command wrapper, so the @SOURCEID and @DESTID
						// bindings from the previous table are not carried over.
						dbc = DBUtil.DB.GetSqlStringCommandWrapper("UPDATE ACLIENTNOTE SET ACLIENTID=@DESTID WHERE ACLIENTID=@SOURCEID");
						dbc.AddInParameter("@SOURCEID", DbType.Guid, _src);
						dbc.AddInParameter("@DESTID", DbType.Guid, _dest);
						DBUtil.DB.ExecuteNonQuery(dbc, tr);
						dbc = DBUtil.DB.GetSqlStringCommandWrapper("UPDATE ACLIENTSERVICEREQUEST SET ACLIENTID=@DESTID WHERE ACLIENTID=@SOURCEID");
						dbc.AddInParameter("@SOURCEID", DbType.Guid, _src);
						dbc.AddInParameter("@DESTID", DbType.Guid, _dest);
						DBUtil.DB.ExecuteNonQuery(dbc, tr);
						// Purchase orders refer to the client through the drop-ship column, not
						// through ACLIENTID.
						dbc = DBUtil.DB.GetSqlStringCommandWrapper("UPDATE APURCHASEORDER SET ADROPSHIPTOCLIENTID=@DESTID WHERE ADROPSHIPTOCLIENTID=@SOURCEID");
						dbc.AddInParameter("@SOURCEID", DbType.Guid, _src);
						dbc.AddInParameter("@DESTID", DbType.Guid, _dest);
						DBUtil.DB.ExecuteNonQuery(dbc, tr);
						dbc = DBUtil.DB.GetSqlStringCommandWrapper("UPDATE AUNIT SET ACLIENTID=@DESTID WHERE ACLIENTID=@SOURCEID");
						dbc.AddInParameter("@SOURCEID", DbType.Guid, _src);
						dbc.AddInParameter("@DESTID", DbType.Guid, _dest);
						DBUtil.DB.ExecuteNonQuery(dbc, tr);
						dbc = DBUtil.DB.GetSqlStringCommandWrapper("UPDATE AUSER SET ACLIENTID=@DESTID WHERE ACLIENTID=@SOURCEID");
						dbc.AddInParameter("@SOURCEID", DbType.Guid, _src);
						dbc.AddInParameter("@DESTID", DbType.Guid, _dest);
						DBUtil.DB.ExecuteNonQuery(dbc, tr);
						dbc = DBUtil.DB.GetSqlStringCommandWrapper("UPDATE AWORKORDER SET ACLIENTID=@DESTID WHERE ACLIENTID=@SOURCEID");
						dbc.AddInParameter("@SOURCEID", DbType.Guid, _src);
						dbc.AddInParameter("@DESTID", DbType.Guid, _dest);
						DBUtil.DB.ExecuteNonQuery(dbc, tr);

						// Commit happens only after all six updates have succeeded.
						tr.Commit();
					}
					catch (Exception ex)
					{
						tr.Rollback();
						throw ex;
					}
					finally
					{
						// The connection is closed on both the success path and the failure path,
						// before the using block disposes it.
						cn.Close();
					}
				}
			}
		}



		/// <summary>
		/// Clears the cached global settings on the side where the data portal runs, which a local
		/// assignment on the calling side would not reach.
		/// </summary>
		[Serializable()]
		[System.ComponentModel.Browsable(false)]
		public class ResetCacheInDataPortal
		{
			public ResetCacheInDataPortal()
			{
			}
			/// <summary>
			/// Clears the cached global settings so they are reloaded on next use
			/// </summary>
			public static void Reset()
			{
				CSLA.DataPortal.Update(new ResetCacheInDataPortal());
			}
			public void DataPortal_Update()
			{
				// Both cached references are set to null here.
				AyaBizUtils._GlobalX = null;
				AyaBizUtils.GlobalSettings = null;
			}
		}//eoc
		//'--------------------------------------------------------------
		//' FBRecomputeStats
		//'
		//' Recomputes the statistics in the database
		//'
		//' recommended to do this if massive insertions have occurred (i.e tstdata population when seeding)
		//'--------------------------------------------------------------
		[Serializable()]
		[System.ComponentModel.Browsable(false)]
		public class FBRecomputeStats
		{
			/// <summary>
			/// Must be constructible without arguments, because Recompute creates an instance just
			/// to hand it to the data portal.
			/// </summary>
			public FBRecomputeStats()
			{
			}
			public static void Recompute()
			{
				CSLA.DataPortal.Update(new FBRecomputeStats());
			}
			public void DataPortal_Update()
			{
				// The index names are read into a list and the reader is closed first, so each SET
				// STATISTICS runs only after the read has finished.
				SafeDataReader dr = null;
				try
				{
					//open a reader consisting of all indices
					List<string> names = new List<string>();
					dr = DBUtil.GetReaderFromSQLString("SELECT RDB$INDEX_NAME FROM RDB$INDICES");


					while (dr.Read())
					{
						string s = dr[0].ToString();
						// Names carrying the RDB$ prefix, which the system tables use, are
						// skipped, so only the application's own indices are recomputed.
						if (!s.StartsWith("RDB$"))
						{
							names.Add(s);
						}
					}
					dr.Close();


					DBCommandWrapper dbc = null;
					foreach (string name in names)
					{
						// The name is concatenated directly into the statement, and each statement
						// runs on its own with no transaction, so a failure part-way leaves the
						// earlier indices already recomputed.
						dbc = DBUtil.GetCommandFromSQL("SET STATISTICS INDEX " + name + ";");
						DBUtil.DB.ExecuteNonQuery(dbc);
					}


				}
				finally
				{
					if (dr != null)
					{
						dr.Close();
					}
				}
			}
		}//eoc




	}//eoc
	#endregion
	//------------------------------------------ DBUTIL ------------------------------------------------------
	public class DBUtil
	{
		/// <summary>
		/// Set on the first read of DB and reused for the rest of the process.
		/// </summary>
		private static GARRATODatabase _DB = null;
		public DBUtil()
		{
		}
		static DBUtil()
		{
		}
		internal static GARRATODatabase DB
		{
			get
			{
				// The factory reads GarroNexConnectionSetting only on this first call, so later
				// changes to that setting do not reach an already created instance.
				if (_DB == null)
				{
					_DB = GARRATODatabaseFactory.CreateDatabase(AyaBizUtils.GarroNexConnectionSetting);
				}
				return _DB;
			}
		}
		#region STANDARD LOADERS
		/// <summary>
		/// Every reader helper wraps the result of ExecuteReader in a SafeDataReader, and the
		/// caller owns the reader and must close it.
		/// </summary>
		internal static CSLA.Data.SafeDataReader GetReaderFromSQLString(string SqlCommandString)
		{
			DBCommandWrapper dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);

			return new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc));
		}

		/// <summary>
		/// Enlists the reader in the caller's transaction so it can see rows written earlier in
		/// that transaction.
		/// </summary>
		internal static CSLA.Data.SafeDataReader GetReaderFromSQLString(string SqlCommandString, IDbTransaction tr)
		{
			DBCommandWrapper dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);

			return new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc, tr));
		}


		internal static CSLA.Data.SafeDataReader GetReaderFromSQLString(string SqlCommandString, Guid ID)
		{
			DBCommandWrapper dbc;
			dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);
			dbc.AddInParameter("@ID", DbType.Guid, ID);
			return new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc));
		}
		//for the benefit of some sql strings that were built to allow for multiple ID lookups but also to simply find a single one!
		//when that @ID is empty
		internal static CSLA.Data.SafeDataReader GetReaderFromSQLStringParameterlessly(string SqlCommandString, Guid ID)
		{
			// An empty Guid is bound as a normal parameter. Any other ID replaces every "@ID" in
			// the text with a quoted, braced, upper-case literal: for example, ID
			// a1b2c3d4-0000-0000-0000-000000000001 becomes
			// '{A1B2C3D4-0000-0000-0000-000000000001}'.
			if (ID == System.Guid.Empty)
			{
				return GetReaderFromSQLString(SqlCommandString, ID);
			}
			else
			{
				string SID = "'{" + ID.ToString().ToUpper() + "}'";
				DBCommandWrapper dbc;
				dbc = DB.GetSqlStringCommandWrapper(SqlCommandString.Replace("@ID", SID));

				return new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc));
			}
		}

		internal static CSLA.Data.SafeDataReader GetReaderFromSQLString(string SqlCommandString, Guid ID, IDbTransaction tr)
		{
			DBCommandWrapper dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);
			dbc.AddInParameter("@ID", DbType.Guid, ID);
			return new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc, tr));
		}

		/// <summary>
		/// The scalar helpers return the raw value, which can be null or DBNull when there is no
		/// row or the column is empty, so callers pass it through the Scalar* converters below.
		/// </summary>
		internal static object GetScalarFromSQLString(string SqlCommandString, Guid ID)
		{
			DBCommandWrapper dbc;
			dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);
			dbc.AddInParameter("@ID", DbType.Guid, ID);
			return DB.ExecuteScalar(dbc);
		}
		internal static object GetScalarFromSQLString(string SqlCommandString, Guid ID, IDbTransaction tr)
		{
			DBCommandWrapper dbc;
			dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);
			dbc.AddInParameter("@ID", DbType.Guid, ID);
			return DB.ExecuteScalar(dbc, tr);
		}
		internal static object GetScalarFromSQLString(string SqlCommandString)
		{
			return DB.ExecuteScalar(DB.GetSqlStringCommandWrapper(SqlCommandString));
		}
		internal static object GetScalarFromSQLString(string SqlCommandString, IDbTransaction tr)
		{
			return DB.ExecuteScalar(DB.GetSqlStringCommandWrapper(SqlCommandString), tr);
		}
		/// <summary>
		/// Reads one integer column from the row whose aID matches the ID, using the transaction
		/// when one is given. The field and table are concatenated into the SQL, so they must be
		/// real column and table names.
		/// </summary>
		internal static Int32 GetIdentity(string field, string table, Guid ID, IDbTransaction tr)
		{
			DBCommandWrapper dbc;
			dbc = DB.GetSqlStringCommandWrapper("SELECT " + field + " FROM " + table + " WHERE aID=@ID;");
			dbc.AddInParameter("@ID", DbType.Guid, ID);
			SafeDataReader dr = null;
			if (tr == null)
			{
				dr = new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc));
			}
			else
			{
				dr = new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc, tr));
			}
			// A missing row raises a FetchException through ThrowFetchError, so the code below
			// only runs when a row was read.
			if (!dr.Read())
			{
				DBUtil.ThrowFetchError("DBUtil:GetIdentity for " + table + "." + field + " ID=" + ID.ToString());
			}
			Int32 iRes = dr.GetInt32(field);
			dr.Close();
			// A stored value of zero is also treated as an error and raises an
			// ApplicationException that names the table, field and ID.
			if (iRes == 0) //got a serious problem
			{
				throw new ApplicationException("ERROR - DBUtil:GetIdentity for " + table + "." + field + " ID=" + ID.ToString() + " RETURNED 0");
			}
			return iRes;
		}

		internal static CSLA.Data.SafeDataReader GetReaderFromSQLString(string SqlCommandString, Guid RootObjectID, RootObjectTypes objectType)
		{
			DBCommandWrapper dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);
			dbc.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
			dbc.AddInParameter("@RootObjectType", DbType.Int16, (int)objectType);
			return new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc));
		}
		internal static object GetScalarFromSQLString(string SqlCommandString, Guid RootObjectID, RootObjectTypes objectType)
		{
			DBCommandWrapper dbc;
			dbc = DB.GetSqlStringCommandWrapper(SqlCommandString);
			dbc.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
			dbc.AddInParameter("@RootObjectType", DbType.Int16, (int)objectType);
			return DB.ExecuteScalar(dbc);
		}
		#endregion

		#region  CLIENTREGION FILTERING
		/// <summary>
		/// Returns an empty string for users in the default region. For any other user, it returns
		/// an AND clause that limits aClient.aRegionID to a fixed region literal plus the user's
		/// own region. Because the clause starts with AND, the query it is appended to must already
		/// have a WHERE.
		/// </summary>
		internal static string RegionAClientClause
		{
			get
			{
				if (User.CurrentUserRegionID == Region.DefaultRegionID)
				{
					return "";
				}
				else
				{
					return " AND (aClient.aRegionID IN " + "('{8236E8D1-CAB1-4797-9C34-93861954AE6A}'" + ",'{" + User.CurrentUserRegionID.ToString().ToUpperInvariant() + "}')) ";
				}
			}
		}
		/// <summary>
		/// Passing empty table and column names makes the three-argument version fall back to
		/// aClient.aRegionID.
		/// </summary>
		internal static string AddRegionFilter(string q)
		{
			return AddRegionFilter(q, "", "");

		}
		/// <summary>
		/// When Regional is false the query comes back unchanged.
		/// </summary>
		internal static string AddRegionFilter(string q, string sTable, string sColumn, bool Regional)
		{
			//Only add the filter if the class it set to the flag, otherwise pass it straight through
			if (!Regional)
			{
				return q;
			}
			else
			{
				return AddRegionFilter(q, sTable, sColumn);
			}

		}

		/// <summary>
		/// The query is returned untouched for users in the default region and for client and
		/// head-office users. Everyone else gets the filter.
		/// </summary>
		internal static string AddRegionFilter(string q, string sTable, string sColumn)
		{
			//Add the region filter clause and return it
			if (User.CurrentUserRegionID == Region.DefaultRegionID)
			{
				return q;
			}

			if (User.CurrentUserType == UserTypes.Client || User.CurrentUserType == UserTypes.HeadOffice)
			{
				return q;
			}

			if (string.IsNullOrEmpty(sTable))
			{
				sTable = "aClient";
			}
			if (string.IsNullOrEmpty(sColumn))
			{
				sColumn = "aRegionID";
			}


			System.Text.StringBuilder sb = new System.Text.StringBuilder();
			int iOrderLoc;
			int iWhereLoc;
			iOrderLoc = -1;
			iWhereLoc = -1;



			// RightToLeft makes the match find the last WHERE that has whitespace on both sides,
			// so a tab or line break before the keyword is also recognised.
			iOrderLoc = q.LastIndexOf("ORDER BY", StringComparison.InvariantCultureIgnoreCase);
			//the WHERE may follow a line break or tab as well as a space
			System.Text.RegularExpressions.Match mWhere = System.Text.RegularExpressions.Regex.Match(q, @"\sWHERE\s", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.RightToLeft);
			iWhereLoc = mWhere.Success ? mWhere.Index : -1;

			// An ORDER BY that comes before the last WHERE is not the query's final sort, so the
			// filter is appended at the end instead. If there is no WHERE, the index is -1, and an
			// existing ORDER BY still counts.
			if (iOrderLoc < iWhereLoc)
			{
				iOrderLoc = -1;
			}

			// The clause opens with WHERE when no WHERE was found, and with AND otherwise.
			if (iWhereLoc == -1)
			{
				//no where clause
				sb.Append(" WHERE (");
			}
			else
			{
				sb.Append(" AND (");
			}
			sb.Append(sTable);
			sb.Append(".");
			sb.Append(sColumn);

			sb.Append(" IN ('{8236E8D1-CAB1-4797-9C34-93861954AE6A}'" + ",'{");
			sb.Append(User.CurrentUserRegionID.ToString().ToUpperInvariant());
			sb.Append("}')) ");

			if (iOrderLoc == -1)
			{

				q += sb.ToString();
				return q;
			}
			else
			{
				// The filter is inserted just before ORDER BY. For "... WHERE x=1 ORDER BY aName",
				// the Substring keeps everything up to the space before ORDER BY and drops that
				// space, the clause is added with its own spaces, and "ORDER BY aName" follows.
				return q.Substring(0, iOrderLoc - 1) + sb.ToString() + q.Substring(iOrderLoc);
			}
		}
		#endregion
		#region KEYWORD ROUTINES
		/// <summary>
		/// Rebuilds the search keys of one root object inside the given transaction. For an
		/// existing record, the old keys are deleted first. A null or empty keyword string then
		/// stops the method, which leaves the record with no keys.
		/// </summary>
		internal static void ProcessKeywords(IDbTransaction transaction, Guid RootObjectID, RootObjectTypes RootObjectType, bool NewRecord, string Keywords)
		{
			if (!NewRecord)
			{
				DBCommandWrapper dbc = GetCommandFromSQL("DELETE FROM aSearchKey WHERE (aSourceObjectID=@RootObjectID AND aSourceObjectType=@RootObjectType);");
				dbc.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
				// The enum value is passed as an Int16 parameter.
				dbc.AddInParameter("@RootObjectType", DbType.Int16, RootObjectType);
				DB.ExecuteNonQuery(dbc, transaction);
			}
			if (Keywords == null)
			{
				return;
			}
			if (Keywords == "")
			{
				return;
			}

			// Each row pairs a word with its dictionary ID. Guid.Empty means the word was not
			// found and still has to be added to the dictionary.
			DataTable dt = new DataTable("WORDDATA");
			dt.Columns.Add("WORD", typeof(string));
			dt.Columns.Add("WORDID", typeof(Guid));

			DBCommandWrapper dbe = DB.GetSqlStringCommandWrapper("SELECT aID FROM aSearchDictionary WHERE aWord = @Word;");

			//foreach keyword
			foreach (string Word in Keywords.Split(','))
			{
				DataRow dr = dt.NewRow();
				dr["WORD"] = Word;

				//look it up in the searchdict adding to tmp table

				dbe.Command.Parameters.Clear();
				dbe.AddInParameter("@Word", DbType.String, Word);
				SafeDataReader dr2 = new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbe, transaction));
				if (dr2.Read())
				{
					dr["WORDID"] = dr2.GetGuid("aID");
				}
				else
				{
					dr["WORDID"] = System.Guid.Empty;
				}
				dr2.Close();
				dt.Rows.Add(dr);
			}

			//For each WORD not in the dictionary, add it

			DBCommandWrapper dbc0;
			// Only rows still holding Guid.Empty are inserted. Each gets a new ID, which is
			// written back to the row so the key insert below can use it.
			dbc0 = GetCommandFromSQL("INSERT INTO aSearchDictionary (aWord, aID) VALUES (@Word, @WordID);");
			foreach (DataRow dr00 in dt.Rows)
			{

				if (((Guid)dr00["WORDID"]).Equals(Guid.Empty))
				{
					Guid ID = System.Guid.NewGuid();
					dbc0.Command.Parameters.Clear();
					dbc0.AddInParameter("@Word", DbType.String, (string)dr00["WORD"]);
					dbc0.AddInParameter("@WordID", DbType.Guid, ID);
					DB.ExecuteNonQuery(dbc0, transaction);
					//return id value to table
					dr00["WORDID"] = ID;
				}
			}

			//Add key entries for the file, referencing the dictionary entries
			DBCommandWrapper dbc1;
			// One key row is written for every table row, linking the word's dictionary ID to this
			// root object and its type.
			dbc1 = GetCommandFromSQL("INSERT INTO aSearchKey (aWordID,  aSourceObjectID,  aSourceObjectType) VALUES (@WordID, @RootObjectID, @RootObjectType)");

			foreach (DataRow dr1 in dt.Rows)
			{
				dbc1.Command.Parameters.Clear();

				dbc1.AddInParameter("@WordID", DbType.Guid, (Guid)dr1["WORDID"]);
				dbc1.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
				dbc1.AddInParameter("@RootObjectType", DbType.Int16, RootObjectType);
				DB.ExecuteNonQuery(dbc1, transaction);
			}
		}


		internal static DBCommandWrapper GetCommandFromSQL(string SqlCommandString)
		{
			return DB.GetSqlStringCommandWrapper(SqlCommandString);
		}

		/// <summary>
		/// Deletes every search key of the given root object, inside the caller's transaction.
		/// </summary>
		internal static void RemoveKeywords(IDbTransaction transaction, RootObjectTypes RootObjectType, Guid RootObjectID)
		{
			DBCommandWrapper dbc = GetCommandFromSQL("DELETE FROM aSearchKey WHERE (aSourceObjectID=@RootObjectID AND aSourceObjectType=@RootObjectType);");
			dbc.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
			dbc.AddInParameter("@RootObjectType", DbType.Int16, RootObjectType);
			DB.ExecuteNonQuery(dbc, transaction);
		}
		#endregion
		#region ASSIGNED FILES KEYWORD ROUTINES
		/// <summary>
		/// Cleans up the documents and wiki pages attached to a root object, all inside the
		/// caller's transaction. First the keywords of each attached document are removed, then the
		/// document rows are deleted, then each wiki page is deleted through WikiPage.DeleteItem.
		/// </summary>
		internal static void RemoveDocs(IDbTransaction transaction, RootObjectTypes RootObjectType, Guid RootObjectID)
		{
			//First delete the file key entries
			SafeDataReader dr = null;
			ArrayList oIDs = new ArrayList();
			try
			{
				// The document IDs are collected before any deletion, because they are needed to
				// remove each document's keys, which are stored under the AssignedDocument type.
				dr = GetReaderFromSQLString("SELECT aID FROM AASSIGNEDDOC WHERE aRootObjectID=@ID", RootObjectID, transaction);
				while (dr.Read())
				{
					oIDs.Add(dr.GetGuid("aID"));
				}
				dr.Close();
				foreach (Guid o in oIDs)
				{
					RemoveKeywords(transaction, RootObjectTypes.AssignedDocument, o);
				}
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}
			}

			// This delete runs after the key removal above, since the IDs that removal needs come
			// from these rows.
			DBCommandWrapper dbc = GetCommandFromSQL("DELETE FROM AASSIGNEDDOC WHERE (aRootObjectID=@RootObjectID and aRootObjectType=@RootObjectType)");
			dbc.AddInParameter("@RootObjectID", DbType.Guid, RootObjectID);
			dbc.AddInParameter("@RootObjectType", DbType.Int16, RootObjectType);
			DB.ExecuteNonQuery(dbc, transaction);

			ArrayList oWikis = new ArrayList();
			try
			{
				// The dr variable is reused for the wiki page query, and the finally below closes
				// this second reader.
				dr = GetReaderFromSQLString("SELECT aID FROM AWIKIPAGE WHERE aRootObjectID=@ID", RootObjectID, transaction);
				while (dr.Read())
				{
					oWikis.Add(dr.GetGuid("aID"));
				}
				dr.Close();
				foreach (Guid o in oWikis)
				{
					WikiPage.DeleteItem(o, transaction);
				}
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}
			}
		}
		#endregion
		#region CHANGED/UPDATED
		/// <summary>
		/// Compares the two times down to whole seconds only. For example, 10:15:30.999 and
		/// 10:15:30.001 are equal, but 10:15:30.999 and 10:15:31.000 are not.
		/// </summary>
		public static bool DatesAreEqualish(DateTime dt1, DateTime dt2)
		{
			//return of the two dates are equal disregardings second and sub seconds
			DateTime d1 = new DateTime(dt1.Year, dt1.Month, dt1.Day, dt1.Hour, dt1.Minute, dt1.Second, 0);
			DateTime d2 = new DateTime(dt2.Year, dt2.Month, dt2.Day, dt2.Hour, dt2.Minute, dt2.Second, 0);
			return d1.Equals(d2);
		}

		/// <summary>
		/// On a single-user connection there is no check. Otherwise it runs the same check outside
		/// any transaction.
		/// </summary>
		internal static void CheckSafeToUpdate(DateTime LastUpdated, Guid ID, string table)
		{
			if (AyaBizUtils.GarroNexConnectionSetting.SingleUserConnection)
			{
				//no eed to do this for single user, only concurrent multiuser
				return;
			}
			CheckSafeToUpdateInsideTransaction(LastUpdated, ID, table, null);
		}
		internal static void CheckSafeToUpdateInsideTransaction(DateTime LastUpdated, Guid ID, string table, IDbTransaction tr)
		{
			if (AyaBizUtils.GarroNexConnectionSetting.SingleUserConnection)
			{
				//no eed to do this for single user, only concurrent multiuser
				return;
			}
			// The table name is concatenated into the SQL, so it must be a real table that has
			// aModified and aModifier columns.
			DBCommandWrapper dbc = DB.GetSqlStringCommandWrapper("SELECT aModified, aModifier FROM " + table + " WHERE aID = @ID;");
			dbc.AddInParameter("@ID", DbType.Guid, ID);
			SafeDataReader dr = null;
			try
			{
				if (tr != null)
				{
					dr = new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc, tr));
				}
				else
				{
					dr = new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc));
				}
				// If no row is found, the method returns without error.
				if (dr.Read())
				{
					//Problem when milliseconds expressed by sql server 2005 doesn't compare against those 
					//stored in.NET DateTIme object with those stored for DateTime in last updated.  An exception is incorrectly
					//thrown after storing the first element - no errors hit while using SQL Server 2000 so the DateTIme stored
					//in Modified match the LastUpdated "exactly" (or "mostly" anyway...)
					if (!DatesAreEqualish(DBUtil.ToUTC(LastUpdated), dr.GetSmartDate("aModified").Date))
					{
						// The caller's LastUpdated is converted to UTC and compared with the
						// stored aModified to whole seconds. A mismatch means the row was saved by
						// someone else, so the modifier's ID is read before the reader is closed.
						Guid u = dr.GetGuid("aModifier");
						dr.Close();


						// The same command is reused to look up that modifier's name, with its
						// parameters cleared and its text replaced.
						dbc.Command.Parameters.Clear();
						dbc.AddInParameter("@ID", DbType.Guid, u);
						dbc.Command.CommandText = "SELECT aFirstName, aLastName FROM aUser WHERE aID = @ID";
						if (tr != null)
						{
							dr = new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc, tr));
						}
						else
						{
							dr = new CSLA.Data.SafeDataReader(DB.ExecuteReader(dbc));
						}
						// The message names the user when the user is found, and shows the raw
						// modifier ID when not. Either way an AyConcurrencyException is thrown.
						if (dr.Read())
						{
							string u2 = dr.GetString("aFirstName") + " " + dr.GetString("aLastName");
							dr.Close();
							throw new AyConcurrencyException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), table, u2));
						}
						throw new AyConcurrencyException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.RecordModifiedExternally"), table, u.ToString()));
					}
				}
			}
			catch
			{
				throw;
			}
			finally
			{
				if (dr != null)
				{
					dr.Close();
				}
			}
		}
		#endregion
		#region ERROR CATCHING AND ISSUES
		/// <summary>
		/// Always throws a FetchException, using the localized fetch-error text formatted with
		/// ExtraInfo.
		/// </summary>
		internal static void ThrowFetchError(string ExtraInfo)
		{
			throw new FetchException(string.Format(LocalizedTextTable.GetLocalizedTextDirect("Error.DB.FetchError"), ExtraInfo));
		}



		#endregion
		#region DATE CONVERSIONS
		/// <summary>
		/// An empty SmartDate is returned unchanged. Without an override, the machine's time zone
		/// is used; with one, TimeZoneOffset hours are subtracted. For example, with an offset of
		/// -5, 10:00 becomes 15:00.
		/// </summary>
		public static CSLA.SmartDate ToUTC(CSLA.SmartDate sd)
		{
			if (sd.IsEmpty)
				return sd;

			if (!AyaBizUtils.OverrideTimeZone)
				return new CSLA.SmartDate(sd.Date.ToUniversalTime());
			else
				return new CSLA.SmartDate(sd.Date.AddHours(AyaBizUtils.TimeZoneOffset * -1));
		}
		/// <summary>
		/// This is the reverse of ToUTC: with an override, TimeZoneOffset hours are added, so with
		/// an offset of -5, 15:00 becomes 10:00.
		/// </summary>
		public static CSLA.SmartDate ToLocal(CSLA.SmartDate sd)
		{
			if (sd.IsEmpty)
				return sd;

			if (!AyaBizUtils.OverrideTimeZone)
				return new CSLA.SmartDate(sd.Date.ToLocalTime());
			else
				return new CSLA.SmartDate(sd.Date.AddHours(AyaBizUtils.TimeZoneOffset));
		}
		/// <summary>
		/// DateTime version with no empty check. Without an override, ToUniversalTime follows the
		/// value's Kind, so a value already marked UTC comes back unchanged.
		/// </summary>
		public static System.DateTime ToUTC(System.DateTime sd)
		{
			if (!AyaBizUtils.OverrideTimeZone)
				return sd.ToUniversalTime();
			else
				return sd.AddHours(AyaBizUtils.TimeZoneOffset * -1);
		}
		public static System.DateTime ToLocal(System.DateTime sd)
		{
			if (!AyaBizUtils.OverrideTimeZone)
				return sd.ToLocalTime();
			else
				return sd.AddHours(AyaBizUtils.TimeZoneOffset);
		}
		/// <summary>
		/// Without an override this is the machine's local now. With one, it is UTC now shifted by
		/// TimeZoneOffset: for example, at 14:00 UTC with an offset of 2 it returns 16:00.
		/// </summary>
		public static System.DateTime CurrentWorkingDateTime
		{
			get
			{
				System.DateTime t = System.DateTime.Now;
				if (!AyaBizUtils.OverrideTimeZone)
					return t;
				else
					return t.ToUniversalTime().AddHours(AyaBizUtils.TimeZoneOffset);
			}
		}
		/// <summary>
		/// Gives the same value as CurrentWorkingDateTime, wrapped in a SmartDate.
		/// </summary>
		public static CSLA.SmartDate CurrentWorkingDateTimeAsSmartDate
		{
			get
			{
				DateTime t = System.DateTime.Now;
				if (!AyaBizUtils.OverrideTimeZone)
				{
					return new CSLA.SmartDate(t);
				}
				else
				{
					return new CSLA.SmartDate(t.ToUniversalTime().AddHours(AyaBizUtils.TimeZoneOffset));
				}
			}
		}


		#endregion

		#region DB SCALAR CONVERSION ROUTINES
		/// <summary>
		/// A Guid is returned as is, null and DBNull become Guid.Empty, and a string is parsed by
		/// the Guid constructor, which throws on malformed text. Any other type raises an
		/// ApplicationException.
		/// </summary>
		internal static Guid ToGuid(object o)
		{
			if (o is Guid)
			{
				return (Guid)o;
			}
			else if (o == null || o == DBNull.Value)
			{
				return Guid.Empty;
			}
			else if (o is string)
			{
				return new Guid((string)o);
			}
			else
			{
				throw new ApplicationException("DBUtil.ToGuid - Cannot convert type " + o.GetType().ToString() + " to Guid value.");
			}
		}
		/// <summary>
		/// Accepts only strings, null and DBNull, which becomes an empty string. Any other type
		/// throws.
		/// </summary>
		internal static string ScalarToString(object o)
		{
			if (o is string)
			{
				return (string)o;
			}
			else if (o == null || o == DBNull.Value)
			{
				return "";
			}
			else
			{
				throw new ApplicationException("DBUtil.ToString - Cannot convert type " + o.GetType().ToString() + " to Guid value.");
			}
		}
		/// <summary>
		/// The numeric and boolean converters all follow one rule: a value of the exact type is
		/// returned directly, null and DBNull give zero or false, and anything else goes through
		/// Convert, which can throw. For example, an int value of 5 gives 5L.
		/// </summary>
		internal static long ScalarToLong(object o)
		{
			if (o is long)
			{
				return (long)o;
			}
			else if (o == null || o == DBNull.Value)
			{
				return 0;
			}
			else
			{
				return Convert.ToInt64(o);
			}
		}

		internal static decimal ScalarToDecimal(object o)
		{
			if (o is decimal)
			{
				return (decimal)o;
			}
			else if (o == null || o == DBNull.Value)
			{
				return decimal.Zero;
			}
			else
			{
				return Convert.ToDecimal(o);
			}
		}
		internal static bool ScalarToBool(object o)
		{
			if (o is bool)
			{
				return (bool)o;
			}
			else if (o == null || o == DBNull.Value)
			{
				return false;
			}
			else
			{
				return Convert.ToBoolean(o);
			}
		}
		/// <summary>
		/// A value outside the int range, such as a long of 3000000000, makes Convert.ToInt32 throw
		/// an OverflowException.
		/// </summary>
		internal static int ScalarToInt(object o)
		{
			if (o is int)
			{
				return (int)o;
			}
			else if (o == null || o == DBNull.Value)
			{
				return 0;
			}
			else
			{
				return Convert.ToInt32(o);
			}
		}


		/// <summary>
		/// Null and DBNull become DateTime.MinValue. A string goes through Convert.ToDateTime,
		/// which parses it with the current culture.
		/// </summary>
		internal static System.DateTime ScalarToDate(object o)
		{
			if (o is System.DateTime)
			{
				return (System.DateTime)o;
			}
			else if (o == null || o == DBNull.Value)
			{
				return System.DateTime.MinValue;
			}
			else
			{
				return Convert.ToDateTime(o);
			}
		}
		#endregion

		#region unused
		internal static void AllowIdentityInsert()
		{
			throw new ApplicationException("DBUtil:AllowIdentityInsert: STUB");
		}
		#endregion
	}
}
