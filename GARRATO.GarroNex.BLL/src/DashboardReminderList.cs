/*
 * Builds a read-only list of upcoming schedule markers for a dashboard, filtered to those the
 * current user should see. GetList passes a Criteria holding the item cap through the CSLA data
 * portal to DataPortal_Fetch. That method queries markers that start after the current working
 * time, in start order, and drops user and regional markers that do not match the current user.
 * Each remaining row is stored as a DashboardReminderListInfo value. Items can be read by position
 * or looked up by source marker ID, and equality compares only that ID.
 */
using System;
using System.Data;
using System.Security.Cryptography;
using CSLA;
using CSLA.Data;
using CSLA.Server;
using GARRATO.Data;
using System.Collections;
using System.Collections.Generic;

namespace GARRATO.GarroNex.BLL
{
	
	[Serializable()]
	public class DashboardReminderList : CSLA.ReadOnlyCollectionBase
	{
		#region Data structure
		[Serializable]
		public struct DashboardReminderListInfo
		{
			internal bool mIsEmpty;
			internal RootObjectTypes mAppliesToObjectType;
			internal Guid mAppliesToObjectID;
			internal RootObjectTypes mSourceObjectType;
			internal Guid mSourceObjectID;
			internal string mSubject;
			internal string mDetails;
			internal DateTime mStartDateTime;
			internal DateTime mEndDateTime;
			internal bool mAllDay;
			internal bool mShowPriorityFlag;
			internal int mPriorityARGB;
			internal int mBackColorARGB;

			public bool IsEmpty
			{
				get { return mIsEmpty; }
				set { mIsEmpty = value; }
			}

			public RootObjectTypes AppliesToObjectType { get { return mAppliesToObjectType; } }

			public Guid AppliesToObjectID { get { return mAppliesToObjectID; } }

			public RootObjectTypes SourceObjectType { get { return mSourceObjectType; } }

			public Guid SourceObjectID { get { return mSourceObjectID; } }

			public string Subject { get { return mSubject; } }

			public string Details { get { return mDetails; } }

			public DateTime StartDateTime { get { return mStartDateTime; } }

			public DateTime EndDateTime { get { return mEndDateTime; } }

			public bool AllDay { get { return mAllDay; } }

			public int PriorityARGB { get { return mPriorityARGB; } }

			public bool ShowPriorityFlag { get { return mShowPriorityFlag; } }

			public int BackColorARGB { get { return mBackColorARGB; } }

			/// <summary>
			/// Only the marker ID is compared, so two entries for the same marker count as equal
			/// even if their other fields differ; Contains depends on this.
			/// </summary>
			public bool Equals(DashboardReminderListInfo obj)
			{
				return this.mSourceObjectID.Equals(obj.mSourceObjectID);
			}
		}
		#endregion

		#region Business Properties & Methods


		//---GETTER SETTER
		public DashboardReminderListInfo this[int Item]
		{
			get
			{
				return (DashboardReminderListInfo)(List[Item]);
			}
		}

		//FIND the item matching the sourceObjectID
		public DashboardReminderListInfo this[System.Guid o]
		{
			get
			{
				// Linear scan returning the first match; a missing ID throws ArgumentException
				// instead of returning an empty value.
				foreach (DashboardReminderListInfo s in List)
				{
					if (s.mSourceObjectID == o)
						return s;
				}
				throw new System.ArgumentException("DashboardReminderList: SourceObjectID not found\r\n");
			}
		}

		public bool Contains(DashboardReminderListInfo obj)
		{
			foreach (DashboardReminderListInfo objData in List)
			{
				if (objData.Equals(obj))
					return true;
			}
			return false;
		}

		#endregion
		#region Factory Methods

		protected DashboardReminderList()
		{ /* require use of factory methods */ }

		//---------------GetList---------------------------
		public static DashboardReminderList GetList(int MaximumItemsToRetrieve)
		{
			// A cap of zero or less means no limit, because the cap check in DataPortal_Fetch only
			// applies when it is positive.
			return (DashboardReminderList)(DataPortal.Fetch(new Criteria(MaximumItemsToRetrieve)));
		}

		#endregion		
		#region Data Access Code

		//---------------DataPortal_Fetch------------------
		[Serializable]
		private class Criteria
		{
			public int MaximumItemsToRetrieve;
			public Criteria(int _MaximumItemsToRetrieve)
			{
				MaximumItemsToRetrieve = _MaximumItemsToRetrieve;
			}
		}



		protected override void DataPortal_Fetch(object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			UserListScheduleable.GetList();

			try
			{
				DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(
#region SQL
				"SELECT aScheduleMarkerSourceType, aSourceID,aID,aNotes,aName, aStopDate,aStartDate, AARGB FROM aScheduleMarker WHERE (aStartDate > @CurrentDateTime) ORDER BY ASTARTDATE ");
#endregion
				// The working time is converted to UTC for the query, and the stored dates are
				// converted back to local time below. The strict comparison excludes markers
				// already in progress or starting exactly now.
				cmd.AddInParameter("@CurrentDateTime", System.Data.DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
				
				dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
				while (dr.Read())
				{
					DashboardReminderListInfo item = new DashboardReminderListInfo();
					item.mAllDay = false;
					item.mIsEmpty = false;
					ScheduleMarkerSourceTypes rot = (ScheduleMarkerSourceTypes)dr.GetInt16("aScheduleMarkerSourceType");
					item.mAppliesToObjectID = dr.GetGuid("aSourceID");
					switch (rot)
					{
						case ScheduleMarkerSourceTypes.User:
							item.mAppliesToObjectType = RootObjectTypes.User;
							
							// A user marker with an empty ID or the global source ID is kept for
							// everyone; any other user ID is kept only if it equals the current
							// thread user, otherwise continue drops the row before it is added.
							if((item.mAppliesToObjectID != Guid.Empty)
								&& (item.mAppliesToObjectID != ScheduleMarker.ScheduleMarkerGlobalSourceID))
							{
								if ( (item.mAppliesToObjectID != User.CurrentThreadUserID) )
								{
									// no membership --> skip this one
									continue;
								}

								
							}
							break;
						case ScheduleMarkerSourceTypes.Regional:

							// A regional marker is kept if it targets the default region, if the
							// user is in the default region, or if it targets the user's own
							// region. Example: a user in region R sees a marker for region S only
							// when S or R is the default region.
							if (item.mAppliesToObjectID != Region.DefaultRegionID           //not the system default "applies to all regions"
								&& User.CurrentUserRegionID != Region.DefaultRegionID       //not a user assigned to the default group (not region dependant)
								&& item.mAppliesToObjectID != User.CurrentUserRegionID	//not the current users assigned region
								)
								continue;
							item.mAppliesToObjectType = RootObjectTypes.Region;
							break;
						// Global, dispatch zone and group markers are not filtered per user; a
						// source type not listed here leaves the applies-to type at its default
						// value.
						case ScheduleMarkerSourceTypes.Global:
							item.mAppliesToObjectType = RootObjectTypes.Global;
							break;
						case ScheduleMarkerSourceTypes.DispatchZone:
							item.mAppliesToObjectType = RootObjectTypes.DispatchZone;
							break;
						case ScheduleMarkerSourceTypes.ScheduleableUserGroup:
							item.mAppliesToObjectType = RootObjectTypes.ScheduleableUserGroup;
							break;
					}
					item.mSourceObjectType = RootObjectTypes.ScheduleMarker;
					item.mSourceObjectID = dr.GetGuid("aID");
					item.mDetails = dr.GetString("aNotes");
					item.mSubject = dr.GetString("aName");
					item.mEndDateTime = DBUtil.ToLocal(dr.GetDateTime("aStopDate"));
					item.mStartDateTime = DBUtil.ToLocal(dr.GetDateTime("aStartDate"));
					
					// Markers carry no priority, so the flag is off and its colour is zero.
					item.mShowPriorityFlag = false;
					item.mPriorityARGB = 0;
					item.mBackColorARGB = dr.GetInt32("AARGB");
					InnerList.Add(item);
					// Only kept rows count toward the cap. Example: with a cap of 5, the loop
					// stops after the fifth kept row, and the ORDER BY makes these the
					// earliest-starting ones.
					if (crit.MaximumItemsToRetrieve > 0 && InnerList.Count >= crit.MaximumItemsToRetrieve)
						break;
				}
			}
			finally
			{
				// The reader is closed even when reading or casting a row throws.
				if (dr != null) dr.Close();
			}

		}



		#endregion		
	}

}
