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
    public class UserListCertifications : ReadOnlyCollectionBase
    {
        [Serializable]
        public struct UserListCertificationsInfo
        {
            internal Guid mUserID;
            public Guid UserID
            {
                get { return this.mUserID; }
            }
            internal Guid mCertificationID;
            public Guid CertificationID
            {
                get { return this.mCertificationID; }
            }

            public bool Equals(UserListCertificationsInfo obj)
            {
                return (mUserID == obj.mUserID && CertificationID == obj.mCertificationID);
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

        protected UserListCertifications()
        {
            //prevent direct creation
        }

        //indexer
        public UserListCertifications.UserListCertificationsInfo this[int Item]
        {
            get { return (UserListCertificationsInfo)List[Item]; }
        }

        /// <summary>
        /// Get a list of objects
        /// </summary>
        public static UserListCertifications GetList()
        {
            return (UserListCertifications)DataPortal.Fetch(new Criteria());
        }

        /// <summary>
        /// DataPortal fetch delegate
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            SafeDataReader dr = null;
            try
            {
                dr = DBUtil.GetReaderFromSQLString("SELECT aUserID, aUserCertificationID FROM aUserCertificationAssigned");
                while (dr.Read())
                {
                    UserListCertificationsInfo newUserListCertificationsInfo = new UserListCertificationsInfo();
                    //set the items of the struct
                    newUserListCertificationsInfo.mUserID = dr.GetGuid("aUserID");
                    newUserListCertificationsInfo.mCertificationID = dr.GetGuid("aUserCertificationID");
                    //////////////////////
                    //add, next
                    this.InnerList.Add(newUserListCertificationsInfo);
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
