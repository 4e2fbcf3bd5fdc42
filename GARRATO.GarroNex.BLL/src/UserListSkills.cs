using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// UserList business object
    /// </summary>
    [Serializable()]
    public class UserListSkills : ReadOnlyCollectionBase
    {
        [Serializable]
        public struct UserListSkillsInfo
        {
            internal Guid mUserID;
            public Guid UserID
            {
                get { return this.mUserID; }
            }
            internal Guid mSkillID;
            public Guid SkillID
            {
                get { return this.mSkillID; }
            }

            public bool Equals(UserListSkillsInfo obj)
            {
                return (mUserID == obj.mUserID && this.mSkillID == obj.mSkillID);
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

        protected UserListSkills()
        {
            //prevent direct creation
        }

        //indexer
        public UserListSkills.UserListSkillsInfo this[int Item]
        {
            get { return (UserListSkillsInfo)List[Item]; }
        }

        /// <summary>
        /// Get a list of objects
        /// </summary>
        public static UserListSkills GetList()
        {
            return (UserListSkills)DataPortal.Fetch(new Criteria());
        }

        /// <summary>
        /// DataPortal fetch delegate
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aUserID, aUserSkillID FROM aUserSkillAssigned");
                while (dr.Read())
                {
                    UserListSkillsInfo newUserListSkillsInfo = new UserListSkillsInfo();
                    //set the items of the struct
                    newUserListSkillsInfo.mUserID = dr.GetGuid("aUserID");
                    newUserListSkillsInfo.mSkillID = dr.GetGuid("aUserSkillID");
                    //////////////////////
                    //add, next
                    this.InnerList.Add(newUserListSkillsInfo);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

    }
}
