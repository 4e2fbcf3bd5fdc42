/*
 * Reads open service work order items that have a scheduled-user row, either counting them or
 * returning a short display list, for one of five named dashboard views. GetList and GetCount both
 * go through the data portal with a Criteria. DataPortal_Fetch builds one SQL string from a shared
 * SELECT and FROM/WHERE, then lets the view name choose the extra filters, the region filter, the
 * sort order and the bound parameters. Count mode selects COUNT(*) into _Count; list mode fills
 * list keyed by the scheduled-user row id and counts rows as it adds them.
 */
using System.Collections.Generic;
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Security.Authentication;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class DashBoardScheduledUserListRI : ReadOnlyBase
	{
		#region Business Properties and Methods


		/// <summary>
		/// Holds the single COUNT(*) value in count mode, or the number of rows added to list in
		/// list mode.
		/// </summary>
		public long _Count;
		/// <summary>
		/// Stays null in count mode; only list mode allocates it.
		/// </summary>
		public Dictionary<Guid, string> list;

		#endregion


		#region Authorization Rules

		#endregion

		protected DashBoardScheduledUserListRI()
		{/* Require use of factory methods */
		}

		///<returns>a dictionary of AID, mm-dd-yyyy(or dd-mm-yyyy)-hh:mm from name</returns>
		public static Dictionary<Guid, string> GetList(string List, int MaxRecords = 3)
		{
			// A MaxRecords of 0 or less removes the TOP clause, so every matching row is returned.
			var obj = (DashBoardScheduledUserListRI)DataPortal.Fetch(new Criteria(List, false, MaxRecords));
			return obj.list;
		}

		public static long GetCount(string List)
		{
			// Passes 0 for MaxRecords because count mode never reads it.
			var obj = (DashBoardScheduledUserListRI)DataPortal.Fetch(new Criteria(List, true, 0));
			return obj._Count;
		}



		[Serializable()]
		private class Criteria
		{
			public bool Count;
			public string List;
			public int MaxRecords;

			public Criteria(string list, bool count, int maxRecords)
			{
				MaxRecords = maxRecords;
				Count = count;
				List = list;
			}
		}
		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;

			// Converted to UTC before it is bound to @RIGHTNOW, this splits overdue from
			// scheduled: a start at or before now is overdue, a start after now is scheduled.
			SmartDate dtNow = new SmartDate(DBUtil.CurrentWorkingDateTime);
			Guid myId = User.CurrentThreadUserID;


			DBCommandWrapper cm = null;
			SafeDataReader dr = null;



			try
			{
				string sCommand = "";

				if (crit.Count)
					sCommand = "SELECT COUNT(*) ";
				else
					sCommand = "SELECT ~MAXRECS~ AWORKORDERSERVICE.ASERVICENUMBER AS AWORKORDERNUMBER,  ACLIENT.ANAME AS ACLIENTNAME,  AWORKORDERITEM.ASUMMARY AS AWORKORDERITEMSUMMARY,  AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE,  AWORKORDERITEMSCHEDULEDUSER.AID AS AWORKORDERITEMSCHEDULEDUSERID ";

				// Keeps only rows of work order type 1 not marked service completed, and drops
				// items with no scheduled-user row, which the left joins would otherwise return
				// with nulls.
				sCommand +=
								" FROM  AWORKORDER " +
								" LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) " +
								" LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID=AWORKORDERSERVICE.AWORKORDERID) " +
								" LEFT OUTER JOIN ACLIENT ON (AWORKORDER.ACLIENTID=ACLIENT.AID) " +
								" LEFT OUTER JOIN AWORKORDERITEMSCHEDULEDUSER ON (AWORKORDERITEM.AID=AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID) " +
								" WHERE (AWORKORDER.AWORKORDERTYPE = 1) AND (AWORKORDER.ASERVICECOMPLETED = 0) " +
								" AND (AWORKORDERITEMSCHEDULEDUSER.AID IS NOT NULL) ";

				// The ~MAXRECS~ token appears only in the list-mode SELECT, so count mode skips
				// the replacement; with MaxRecords 3 the query starts SELECT TOP 3.
				if (!crit.Count)
				{
					if (crit.MaxRecords > 0)
						sCommand = sCommand.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
					else
						sCommand = sCommand.Replace("~MAXRECS~", "");
				}

				// Each case appends its filters and the region filter before any ORDER BY, which
				// has to end the statement; only list mode adds a sort.
				switch (crit.List)
				{
					case "myOverdue":
						//is for me, has a start date and is due now or earlier
						sCommand += " AND (AWORKORDERITEMSCHEDULEDUSER.AUSERID=@USERID)";
						sCommand += " AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE IS NOT NULL) AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE <= @RIGHTNOW)";
						sCommand = DBUtil.AddRegionFilter(sCommand);
						if (!crit.Count)
							sCommand += " ORDER BY AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE ASC";

						cm = DBUtil.DB.GetSqlStringCommandWrapper(sCommand);
						cm.AddInParameter("@RIGHTNOW", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow).DBValue);
						cm.AddInParameter("@USERID", System.Data.DbType.Guid, myId);
						break;

					case "myScheduled":
						sCommand += " AND (AWORKORDERITEMSCHEDULEDUSER.AUSERID=@USERID)";
						sCommand += " AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE IS NOT NULL) AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE > @RIGHTNOW)";
						sCommand = DBUtil.AddRegionFilter(sCommand);
						if (!crit.Count)
							sCommand += " ORDER BY AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE ASC";

						cm = DBUtil.DB.GetSqlStringCommandWrapper(sCommand);
						cm.AddInParameter("@RIGHTNOW", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow).DBValue);
						cm.AddInParameter("@USERID", System.Data.DbType.Guid, myId);

						break;

					// Picks scheduled-user rows with no user assigned, latest start first, and
					// binds no parameters because its filter uses neither the user nor the time.
					case "compNotAssigned":
						sCommand += " AND (AWORKORDERITEMSCHEDULEDUSER.AUSERID IS NULL)";
						sCommand = DBUtil.AddRegionFilter(sCommand);
						if (!crit.Count)
							sCommand += " ORDER BY AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE DESC";
						cm = DBUtil.DB.GetSqlStringCommandWrapper(sCommand);
						break;

					// The company views have no user filter, so they cover every user's rows that
					// the region filter keeps.
					case "compOverdue":
						sCommand += " AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE IS NOT NULL) AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE <= @RIGHTNOW)";
						sCommand = DBUtil.AddRegionFilter(sCommand);
						if (!crit.Count)
							sCommand += " ORDER BY AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE ASC";
						cm = DBUtil.DB.GetSqlStringCommandWrapper(sCommand);
						cm.AddInParameter("@RIGHTNOW", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow).DBValue);
						break;

					case "compScheduled":
						sCommand += " AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE IS NOT NULL) AND (AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE > @RIGHTNOW)";
						sCommand = DBUtil.AddRegionFilter(sCommand);
						if (!crit.Count)
							sCommand += " ORDER BY AWORKORDERITEMSCHEDULEDUSER.ASTARTDATE ASC";
						cm = DBUtil.DB.GetSqlStringCommandWrapper(sCommand);
						cm.AddInParameter("@RIGHTNOW", System.Data.DbType.DateTime, DBUtil.ToUTC(dtNow).DBValue);
						break;
					default:
						// An unknown list name throws before any query runs.
						throw new ArgumentOutOfRangeException("The list type of: \"" + crit.List + "\" was not recognized");
				}

				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));

				// MaxRecords only sets the initial capacity; with 0 the dictionary simply grows.
				if (!crit.Count)
					list = new Dictionary<Guid, string>(crit.MaxRecords);

				//If doing a count do not allocate string, stuff count in item and stuff in string.empty
				//https://stackoverflow.com/questions/2087686/dictionary-keyvalue-without-keyvalue-pair
				//Seems like it'd be the way to go for efficientcy but then I have to have two in any routine calling this and while count is all that
				//is wanted there can be a lot of elements so no point in storing empty strings for no good reason that I can see.

				while (dr.Read())
				{
					if (crit.Count)
					{
						var o = dr.GetValue(0);
						// COUNT(*) returns a single row, so this assignment runs once.
						_Count = long.Parse(o.ToString());

					}
					else
					{
						// Each value is local start time, work order number, client name and item
						// summary joined by spaces; carriage returns become spaces and line feeds
						// are dropped, so a summary of "Fix\r\npump" shows as "Fix pump". Add
						// throws if the same scheduled-user id is read twice.
						list.Add(dr.GetGuid("AWORKORDERITEMSCHEDULEDUSERID"), DBUtil.ToLocal(dr.GetSmartDate("ASTARTDATE")).ToString() + " " + dr.GetInt32("AWORKORDERNUMBER").ToString() + " " + dr.GetString("ACLIENTNAME") + " " + dr.GetString("AWORKORDERITEMSUMMARY").Replace('\r', ' ').Replace("\n", ""));
						_Count++;
					}


				}
			}
			finally
			{
				// Closes the reader even when a read or an Add throws.
				if (dr != null)
					dr.Close();
			}
		}



	}
}
