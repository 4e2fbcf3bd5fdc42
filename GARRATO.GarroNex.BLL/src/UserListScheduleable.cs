using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// UserListScheduleable business object
    /// </summary>
    [Serializable()]
    public class UserListScheduleable : ReadOnlyCollectionBase
    {
        [Serializable()]
        public struct UserListScheduleableInfo
        {
            //properties
            internal Guid mID;
            public Guid ID { get { return mID; } }

            internal string mLastName;
            public string LastName { get { return mLastName; } }

            internal string mFirstName;
            public string FirstName { get { return mFirstName; } }

            public string FullName { get { return mFirstName + " " + mLastName; } }

            internal string mInitials;
            public string Initials { get { return mInitials; } }

            internal string mEmployeeNumber;
            public string EmployeeNumber { get { return mEmployeeNumber; } }

            internal bool mActive;
            public bool Active { get { return mActive; } }

            internal Guid mRegionID;
            public Guid RegionID { get { return mRegionID; } }

            internal Guid mDispatchZoneID;
            public Guid DispatchZoneID { get { return mDispatchZoneID; } }

            internal int mScheduleBackColor;
            public int ScheduleBackColor { get { return mScheduleBackColor; } }

            internal string mRegionName;
            public string RegionName { get { return mRegionName; } }

            public string Name(ScheduleableUserNameDisplayFormats Format)
            {
                return User.NameFormatter(mFirstName, mLastName, mInitials, mEmployeeNumber, mRegionName, Format);
            }
            public bool Equals(UserListScheduleableInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }

        }

        //Criteria we accept and pass into the DataPortal fetch methods
        //can be any serializable object type - not necessarily a struct+enum combo
        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }


        //methods

        protected UserListScheduleable()
        {
            //prevent direct creation
        }

        //indexer
        public UserListScheduleable.UserListScheduleableInfo this[int Item]
        {
            get { return (UserListScheduleableInfo)List[Item]; }
        }

        /// <summary>
        /// Lookup the object by ID in the collection and return reference to it
        /// </summary>
        /// <param name="ID">The ID</param>
        public UserListScheduleableInfo this[System.Guid ItemID]
        {
            get
            {
                foreach (UserListScheduleableInfo TestInfo in this.List)
                {
                    if (TestInfo.mID == ItemID)
                    {
                        return TestInfo;
                    }
                }
                throw new ArgumentException("UserListScheduleable: ID not found or not a scheduleable user:\r\n" + ItemID.ToString());
            }
        }


        /// <summary>
        /// Check if an object is in the collection
        /// </summary>
        /// <param name="obj">StoreList object</param>
        /// <example>
        /// if object is in collection
        ///     mystorelist.contains(obj);
        /// </example>
        public bool Contains(UserListScheduleableInfo obj)
        {
            foreach (UserListScheduleableInfo TestInfo in this.List)
            {
                if (TestInfo.Equals(obj))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Check if an active user with the given ID is in the collection
        /// </summary>
        /// <param name="UserID">The user ID</param>
        public bool ContainsActiveUser(Guid UserID)
        {
            if (UserID == Guid.Empty)
                return false;
            foreach (UserListScheduleableInfo TestInfo in this.List)
            {
                if (TestInfo.ID.Equals(UserID) && TestInfo.Active)
                    return true;
            }
            return false;
        }


        /// <summary>
        /// Get a list of objects
        /// </summary>
        public static UserListScheduleable GetList()
        {
            return (UserListScheduleable)DataPortal.Fetch(new Criteria());
        }

        /// <summary>
        /// DataPortal fetch delegate
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT AUSER.aID AS AUSERID, AUSER.AACTIVE AS AUSERACTIVE, aFirstName, aLastName,  aInitials,  aEmployeeNumber, aRegionID, aDispatchZoneID,  aScheduleBackColor, AREGION.ANAME AS AREGIONNAME " +
                    "  FROM aUser " +
                    "  LEFT OUTER JOIN AREGION ON (AUSER.AREGIONID=AREGION.AID) " +
                    " WHERE  (aUserType = " + ((int)UserTypes.Schedulable).ToString() + ") ORDER BY ALASTNAME, AFIRSTNAME ");
                //get current user region info
                bool bCurrentUserIsInDefaultRegion = User.CurrentUserIsInDefaultRegion;
                Guid currentUserRegionID = User.CurrentUserRegionID;
                while (dr.Read())
                {
                    UserListScheduleableInfo newUserListScheduleableInfo = new UserListScheduleableInfo();
                    //set the items of the struct
                    newUserListScheduleableInfo.mID = dr.GetGuid("AUSERID");
                    newUserListScheduleableInfo.mActive = dr.GetBoolean("AUSERACTIVE");
                    newUserListScheduleableInfo.mEmployeeNumber = dr.GetString("aEmployeeNumber");
                    newUserListScheduleableInfo.mFirstName = dr.GetString("aFirstName");
                    newUserListScheduleableInfo.mLastName = dr.GetString("aLastName");
                    newUserListScheduleableInfo.mInitials = dr.GetString("aInitials");
                    newUserListScheduleableInfo.mRegionID = dr.GetGuid("aRegionID");
                    newUserListScheduleableInfo.mDispatchZoneID = dr.GetGuid("aDispatchZoneID");
                    newUserListScheduleableInfo.mScheduleBackColor = dr.GetInt32("aScheduleBackColor");
                    newUserListScheduleableInfo.mRegionName = dr.GetString("AREGIONNAME");

                    //if this user is not active the ListScheduleable view should mark this user as IN-ACTIVE.
                    //If the current user is in the default region, show all regions
                    //If the current user is not in the default region, show inactive for all other regions.
                    if (!bCurrentUserIsInDefaultRegion && newUserListScheduleableInfo.mRegionID!=Region.DefaultRegionID && newUserListScheduleableInfo.mRegionID!=currentUserRegionID)
                    {
                        newUserListScheduleableInfo.mActive = false;
                    }
                    this.InnerList.Add(newUserListScheduleableInfo);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

    } //end of class
}//end of namespace
