using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class DashboardReminderListRI : ReadOnlyBase
	{
		#region Business Properties and Methods


		public long _Count;
		public Dictionary<Guid, string> list;


		#endregion


		#region Authorization Rules
		#endregion

		protected DashboardReminderListRI()
		{/* Require use of factory methods */
		}

		///<returns>a dictionary of AID, DateStr (localized date)</returns>
		public static Dictionary<Guid, string> GetList(int MaxRecords = 3)
		{
			var obj = (DashboardReminderListRI)DataPortal.Fetch(new Criteria(false, MaxRecords));
			return obj.list;
		}

		///<returns>a count of all items</returns>
		public static long GetCount()
		{
			var obj = (DashboardReminderListRI)DataPortal.Fetch(new Criteria(true, 0));
			return obj._Count;
		}


		[Serializable()]
		private class Criteria
		{
			public bool Count;

			public int MaxRecords;

			public Criteria(bool count, int maxRecords)
			{
				MaxRecords = maxRecords;
				Count = count;
			}
		}


		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;

			DBCommandWrapper cm = null;
			SafeDataReader dr = null;


			//iterate schedule markers for all schedule markers in the future
			//		- test each schedule marker for if is matched to this user respresentation 
			//if yes, add to reminder list if within displayable times

			UserListScheduleable uls = UserListScheduleable.GetList();

			Guid currentUserId = User.CurrentThreadUserID;


			try
			{
				//FETCH ALL REMINDERS IN THE FUTURE
				string sCommand = "SELECT ~MAXRECS~ AID, ANAME, ASTARTDATE, ASOURCEID, ASCHEDULEMARKERSOURCETYPE " +
					"FROM ASCHEDULEMARKER WHERE (ASTARTDATE > @RIGHTNOW) ORDER BY ASTARTDATE ";

				sCommand = sCommand.Replace("~MAXRECS~", "");
				cm = DBUtil.DB.GetSqlStringCommandWrapper(sCommand);
				cm.AddInParameter("@RIGHTNOW", System.Data.DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));

				if (!crit.Count)
					list = new Dictionary<Guid, string>(crit.MaxRecords);

				//If doing a count do not allocate string, stuff count in item and stuff in string.empty
				//https://stackoverflow.com/questions/2087686/dictionary-keyvalue-without-keyvalue-pair
				//Seems like it'd be the way to go for efficientcy but then I have to have two in any routine calling this and while count is all that
				//is wanted there can be a lot of elements so no point in storing empty strings for no good reason that I can see.


				while (dr.Read())
				{


					if (relevantScheduleMarker(currentUserId, (ScheduleMarkerSourceTypes)dr.GetInt16("aScheduleMarkerSourceType"), dr.GetGuid("ASOURCEID"), uls))
					{

						_Count++;
						if (!crit.Count)
						{
							list.Add(dr.GetGuid("AID"), DBUtil.ToLocal(dr.GetSmartDate("ASTARTDATE")).ToString() + " " + dr.GetString("ANAME"));

							if (_Count >= crit.MaxRecords)
								return;//short circuit
						}
					}
				}
			}
			finally
			{
				if (dr != null)
					dr.Close();
			}






		}

		private static bool relevantScheduleMarker(Guid activeUserId, ScheduleMarkerSourceTypes appliesToObjectType, Guid appliesToObjectId, UserListScheduleable uls)
		{
			//void active user means nobody to apply to
			if (activeUserId == Guid.Empty)
				return false;


			//if currentuser matches SM criteria then return, otherwise, skip thmis marker



			switch (appliesToObjectType)
			{
				case ScheduleMarkerSourceTypes.User:
					if (appliesToObjectId == activeUserId)
						return true;
					break;
				case ScheduleMarkerSourceTypes.Regional:
					if (uls[activeUserId].RegionID == appliesToObjectId)
						return true;
					break;
				case ScheduleMarkerSourceTypes.DispatchZone:
					if (uls[activeUserId].DispatchZoneID == appliesToObjectId)
						return true;
					break;
				case ScheduleMarkerSourceTypes.ScheduleableUserGroup:
					if (ScheduleableUserGroupUsersList.GetList(appliesToObjectId).Contains(activeUserId))
						return true;
					break;
				case ScheduleMarkerSourceTypes.Global:
					return true;
				default:
					break;
			}

			return false;
		}

	}
}
