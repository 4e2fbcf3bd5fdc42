/*
 * Builds a read-only list of users for pick lists. DataPortal_Fetch loads it in one pass, using a
 * Criteria object that the static factory methods fill in. The fetch reads every user (or one user
 * by ID) and filters by search term in memory. It formats each display name, skips rows of user
 * type 6, can leave out non-internal user types, and shows users from other regions as inactive.
 * While reading, it counts active schedulable users and throws a SecurityException when that count
 * exceeds the licensed number.
 */
using System;
using System.Data;
using System.Collections;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.DAL;
using System.Security.Principal;
using System.Security.Cryptography;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	public class UserPickList : ReadOnlyCollectionBase
	{
		#region Factory Methods

		/// <summary>
		/// Protected so that lists come only from the static factory methods, which go through the
		/// data portal.
		/// </summary>
		protected UserPickList() { }

		/// <summary>
		/// Returns every user with no search; Regional decides whether users outside the current
		/// user's reach come back marked inactive.
		/// </summary>
		public static UserPickList GetList(bool Regional)
		{
			return (UserPickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, Regional, false));
		}

		/// <summary>
		/// Same as GetList, but with InternalOnly set, so Client, HeadOffice and Utility users are
		/// left out of the result.
		/// </summary>
		public static UserPickList GetInternalStaffOnlyList(bool Regional)
		{
			return (UserPickList)DataPortal.Fetch(new Criteria(string.Empty, Guid.Empty, Regional, true));
		}

		/// <summary>
		/// Regional and InternalOnly are off, and the fetch ignores any search term once a UserID
		/// is set. The list holds at most the one matching row, or none for an unknown ID.
		/// </summary>
		public static UserPickList GetListOfOneSpecificUser(Guid UserID)
		{
			return (UserPickList)DataPortal.Fetch(new Criteria(string.Empty, UserID, false, false));
		}

		/// <summary>The name of one user, or "-" for an ID no user holds any more (a deleted user).</summary>
		public static string GetNameOfOneSpecificUser(Guid UserID)
		{
			UserPickList upl = GetListOfOneSpecificUser(UserID);
			return upl.Count==0 ? "-" : upl[0].Name;
		}

		/// <summary>
		/// The term is matched in memory after the full query runs, against first name, last name
		/// and employee number.
		/// </summary>
		public static UserPickList GetList(string searchTerm, bool Regional)
		{
			return (UserPickList)DataPortal.Fetch(new Criteria(searchTerm, Guid.Empty, Regional, false));
		}

		#endregion

		#region Criteria
		/// <summary>
		/// Carries the factory arguments to DataPortal_Fetch; it is Serializable so it can cross
		/// the data portal.
		/// </summary>
		[Serializable()]
		private class Criteria
		{

			public string SearchTerm;
			public Guid UserID;
			public bool Regional;
			public bool InternalOnly;
			public Criteria(string _searchTerm, Guid _UserID, bool _Regional, bool _InternalOnly)
			{

				UserID = _UserID;
				Regional = _Regional;

				SearchTerm = _searchTerm;
				InternalOnly = _InternalOnly;

			}
		}




		#endregion

		#region Indexers

		public UserPickListInfo this[int Item]
		{
			get { return (UserPickListInfo)List[Item]; }
		}

		/// <summary>
		/// Returns the display name. Guid.Empty gives "", and an ID no entry holds gives a
		/// "couldn't find" message string rather than null.
		/// </summary>
		public string this[Guid ItemID]
		{
			get
			{
				if (ItemID == Guid.Empty) return "";
				foreach (UserPickListInfo i in this.List)
				{
					if (i.mID == ItemID)
					{
						return i.Name;
					}
				}
				return "UserPickList[ItemID], couldn't find: " + ItemID.ToString();
			}
		}


		/// <summary>
		/// Parses the text as a Guid, so malformed non-empty text throws FormatException. "" or the
		/// empty Guid give a blank entry, and an unmatched ID gives an entry named "USER NOT FOUND"
		/// whose ID is Guid.Empty.
		/// </summary>
		public UserPickListInfo this[string strItemID]
		{

			get
			{
				if (strItemID == "")
				{
					return new UserPickListInfo();
				}

				Guid ItemID = new Guid(strItemID);
				if (ItemID == Guid.Empty)
				{
					return new UserPickListInfo();
				}

				foreach (UserPickListInfo i in this.List)
				{
					if (i.mID == ItemID)
					{
						return i;
					}
				}

				return new UserPickListInfo() { mName = "USER NOT FOUND" };
			}
		}
		#endregion
		#region Methods

		/// <summary>
		/// Matches by ID only through UserPickListInfo.Equals, so two entries with the same ID but
		/// different names count as equal.
		/// </summary>
		public bool Contains(UserPickListInfo obj)
		{
			foreach (UserPickListInfo i in this.List)
			{
				if (i.Equals(obj))
				{
					return true;
				}
			}
			return false;
		}


		#endregion

		#region Structures

		/// <summary>
		/// The fields are internal so DataPortal_Fetch can fill them, while callers see only
		/// read-only properties.
		/// </summary>
		[Serializable()]
		public struct UserPickListInfo
		{
			internal bool mActive;
			internal string mName;
			internal UserTypes mType;
			internal Guid mID;
			internal bool mSubContractor;
			internal Guid mRegionID;

			public bool Active
			{
				get { return mActive; }
			}

			public string Name
			{
				get { return mName; }
			}

			public UserTypes Type
			{
				get { return mType; }
			}

			public Guid ID
			{
				get { return mID; }
			}

			public bool SubContractor
			{
				get { return mSubContractor; }
			}

			public Guid RegionID
			{
				get { return mRegionID; }
			}

			public bool Equals(UserPickListInfo obj)
			{
				return this.ID.Equals(obj.ID);
			}



		}

		#endregion

		#region Data Access

		protected override void DataPortal_Fetch(Object Criteria)
		{
			Criteria crit = (Criteria)Criteria;
			SafeDataReader dr = null;
			try
			{
				string SQL = "";
				string term = null;
				// With no UserID, all users are read sorted by last name, and the optional term is
				// applied row by row below. With a UserID, the single-row query runs and no term
				// is used.
				if (crit.UserID == Guid.Empty)
				{
					if (!string.IsNullOrEmpty(crit.SearchTerm))
					{
						term = crit.SearchTerm;
					}
					dr = DBUtil.GetReaderFromSQLString("SELECT aUser.aID AS AUSERID, aUser.AACTIVE AS AUSERACTIVE, aUser.aUserType, aUser.aFirstName, aUser.aLastName, aUser.aInitials, aUser.aEmployeeNumber, aUser.aRegionID AS AUSERREGION, AREGION.ANAME AS AREGIONNAME, aClient.aName  AS aCLIENTNAME, aHeadOffice.aName AS aHEADOFFICENAME, aUser.aSubContractor FROM aUser LEFT OUTER JOIN aHeadOffice ON aUser.aHeadOfficeID = aHeadOffice.aID LEFT OUTER JOIN aClient ON aUser.aClientID = aClient.aID  LEFT OUTER JOIN AREGION ON (AUSER.AREGIONID=AREGION.AID) ORDER BY aUser.aLastName");
				}
				else
				{
					dr = DBUtil.GetReaderFromSQLString("SELECT aUser.aID AS AUSERID, aUser.AACTIVE AS AUSERACTIVE, aUser.aUserType, aUser.aFirstName, aUser.aLastName, aUser.aInitials, aUser.aEmployeeNumber, aUser.aRegionID AS AUSERREGION, AREGION.ANAME AS AREGIONNAME, aClient.aName AS aCLIENTNAME, aHeadOffice.aName AS aHEADOFFICENAME, aUser.aSubContractor FROM aUser LEFT OUTER JOIN aHeadOffice ON aUser.aHeadOfficeID = aHeadOffice.aID LEFT OUTER JOIN aClient ON aUser.aClientID = aClient.aID  LEFT OUTER JOIN AREGION ON (AUSER.AREGIONID=AREGION.AID) WHERE aUser.aID=@ID", crit.UserID);
				}
				// The count covers every kept row before the regional and InternalOnly steps, so
				// those steps never change the licence count.
				long ActiveScheduleableUserCount = 0;

				// Read once before the loop, so the current user's region is not looked up for
				// every row.
				bool bUserIsInDefaultRegion = User.CurrentUserIsInDefaultRegion;
				Guid CurrUserRegion = User.CurrentUserRegionID;
				while (dr.Read())
				{
					// A null term means no filter. Otherwise a row stays when any of the three
					// fields contains the term; for example, the term "smi" keeps "Smith" by last
					// name.
					if (term != null &&
						!ContainsTerm(dr.GetString("aFirstName"), term) &&
						!ContainsTerm(dr.GetString("aLastName"), term) &&
						!ContainsTerm(dr.GetString("aEmployeeNumber"), term))
					{
						continue;
					}

					// Rows with user type 6 are neither listed nor counted.
					if (dr.GetInt16("aUserType") != 6)
					{
						UserPickListInfo obj = new UserPickListInfo();

						obj.mActive = dr.GetBoolean("AUSERACTIVE");
						obj.mID = dr.GetGuid("AUSERID");
						obj.mName = User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat);

						obj.mSubContractor = dr.GetBoolean("aSubContractor");
						obj.mType = (UserTypes)dr.GetInt16("aUserType");
						obj.mRegionID = dr.GetGuid("AUSERREGION");

						// Client and HeadOffice users get their organisation name appended after "
						// - ".
						switch (obj.mType)
						{
							case UserTypes.Client:
								obj.mName += " - " + dr.GetString("aCLIENTNAME");
								break;
							case UserTypes.HeadOffice:
								obj.mName += " - " + dr.GetString("aHEADOFFICENAME");
								break;
						}

						//Should only count active users for license compliance
						if (obj.mActive && obj.mType == UserTypes.Schedulable) ActiveScheduleableUserCount++;

						//Check user region if regional setting is on
						if (crit.Regional)
						{
							// A current user outside the default region sees only default-region
							// users and users of their own region as active. For example, a user
							// in region A sees a region B user with Active false, though that user
							// stays in the list.
							if (!bUserIsInDefaultRegion && (obj.mRegionID != Region.DefaultRegionID && obj.mRegionID != CurrUserRegion))
							{
								obj.mActive = false;
							}
						}

						if (crit.InternalOnly)
						{
							//can't assign to these user types
							if (obj.Type != UserTypes.Client && obj.Type != UserTypes.HeadOffice && obj.Type != UserTypes.Utility)
							{
								this.InnerList.Add(obj);
							}
						}
						else
						{
							this.InnerList.Add(obj);
						}
					}

				}

				//Verify that the number of ACTIVE schedulable users are
				//within the license constraints.
				//DON'T want to count techs, etc since they aren't live database users
				if (!AyaBizUtils.Lite && !User.IsAdmin && ActiveScheduleableUserCount > AyaBizUtils.GlobalX.ScheduleableUsers)
				{
					// Lite mode and admin users skip this check. Otherwise, even one active
					// schedulable user over the licence (6 against 5) aborts the whole fetch, and
					// the finally block still closes the reader.
					throw new System.Security.SecurityException("\r\nLICENSE VIOLATION\r\n\r\nGarroNex has detected an attempt to circumvent GarroNex licensing." +
					"\r\n\r\nThis database is licensed for " + AyaBizUtils.GlobalX.ScheduleableUsers.ToString() + " scheduleable users" +
					"\r\nCurrently there are " + ActiveScheduleableUserCount.ToString() + " scheduleable users active." +
					"\r\n\r\nAll GarroNex accounts other than Manager have been suspended until" +
					"\r\nthe extra scheduleable users that are not licensed are" +
					"\r\nset inactive, removed or changed to non-scheduleable users" +
					"\r\nto bring this database back into license compliance." +
					"\r\n\r\nDirectly editing the GarroNex database can lead to lost or damaged data" +
					"\r\nPlease ensure no one tampers with the GarroNex database in future." +
					"\r\n\r\n** License violations are logged for the protection of the licensee and licensor **");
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

		/// <summary>
		/// A null field never matches, and case is ignored, so "SMI" also matches "Smith".
		/// </summary>
		private static bool ContainsTerm(string value, string term)
		{
			return value != null && value.ToLower().IndexOf(term, StringComparison.CurrentCultureIgnoreCase) >= 0;
		}
		#endregion



	}
}
