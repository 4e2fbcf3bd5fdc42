using System;
using System.Collections;
using System.ComponentModel;
using CSLA;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// List of user follow up items for this user with date beyond the current time - used for deleting or deactivating a user, list is sent as a memo to whoever is deleting or deactivating this user
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
    public class FollowUpListForUser : CSLA.ReadOnlyCollectionBase
    {
        #region   Business Methods

        //passed in from factory methods


        public FollowUpListForUserInfo this[int Item]
        {
            get
            {
                return (FollowUpListForUserInfo)this.List[Item];
            }
        }


        public FollowUpListForUserInfo this[Guid ItemID]
        {
            get
            {
                foreach (FollowUpListForUserInfo MyItem in this.List)
                {
                    if (MyItem.mID == ItemID)
                    {
                        return MyItem;
                    }
                }
                throw new ArgumentException("FollowUpListForUser: ID not found:\r\n" + ItemID.ToString());
            }
        }



        #endregion

        #region     Business Methods

        public bool Contains(FollowUpListForUserInfo obj)
        {
            foreach (FollowUpListForUserInfo MyItem in this.List)
            {
                if (MyItem.Equals(obj)) return true;
            }
            return false;
        }

        #endregion
        #region Constructors

        protected FollowUpListForUser()
        { /* Prevent direct creation */ }
        #endregion

        #region   Business Methods
        #endregion

        #region Factory Methods
        /// <summary>
        /// Sends the user's upcoming follow up items as a memo to the administrator
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
        public static void SendListViaMemoToManager(Guid userID)
        {

            System.Text.StringBuilder stb = new System.Text.StringBuilder();

            //non authorization required, all users can read

            if (userID == Guid.Empty)
            {
                throw new ApplicationException("FollowUpListForUser->GetList: Error userID is empty");
            }
            string Name = UserPickList.GetListOfOneSpecificUser(userID)[0].Name;

            //fetch the list
            FollowUpListForUser CList = (FollowUpListForUser)DataPortal.Fetch(new Criteria(userID));

            if (CList.Count > 0)
            {

                stb.AppendLine("User " + Name + " was set inactive and has these upcoming follow up items:");

                foreach (FollowUpListForUserInfo ri in CList)
                {

                    stb.Append(ri.StartDateTime.ToString());
                    stb.Append(" - ");
                    stb.Append(ri.EndDateTime.ToString());
                    stb.Append(": ");

                    stb.Append(ri.FollowObjectName);
                    stb.Append(" \"");

                    stb.Append(ri.Name);
                    stb.AppendLine("\"");
                }//foreach


                //write this as a memo to the manager
                Memo memo = Memo.NewItem();

                memo.FromID = User.CurrentThreadUserID;
                memo.ToID = User.AdministratorID;
                memo.Subject = "Deactivated user " + Name + " list of active follow ups";
                memo.Message = stb.ToString();

                memo.Save();

            }

            


        }
        #endregion

        #region Data Access

        /// <summary>
        /// Criteria used for retrieving a FollowUpListForUser object
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public System.Guid userID;
            public Criteria(System.Guid _userID)
            {
                userID = _userID;
            }
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            //we need the user list for doing a name lookup
            UserPickList UP = UserPickList.GetList(false);
            Criteria MyCriteria = (Criteria)Criteria;

            //look for the item in the database
            DBCommandWrapper CW = DBUtil.DB.GetSqlStringCommandWrapper(
            @"SELECT * FROM ASCHEDULEMARKER WHERE (ASOURCEID = @FID) AND ASTOPDATE > @ANOW AND AFOLLOWID IS NOT NULL ORDER BY ASTARTDATE");
            System.DateTime DTDiff = DBUtil.CurrentWorkingDateTime.AddDays(-1);

            CW.AddInParameter("@ANOW", System.Data.DbType.DateTime, DBUtil.ToUTC(DTDiff));
            CW.AddInParameter("@FID", System.Data.DbType.Guid, MyCriteria.userID);

            using (CSLA.Data.SafeDataReader dr = new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(CW)))
            {

                while (dr.Read())
                {

                    FollowUpListForUserInfo pli = new FollowUpListForUserInfo();
                    pli.mID = dr.GetGuid("AID");
                    pli.mName = dr.GetString("ANAME");
                    pli.mARGB = dr.GetInt32("AARGB");
                    pli.mEndDateTime = DBUtil.ToLocal(dr.GetDateTime("ASTOPDATE"));
                    pli.mStartDateTime = DBUtil.ToLocal(dr.GetDateTime("ASTARTDATE"));
                    //AFOLLOWID UNIQUEIDENTIFIER NULL, AFOLLOWTYPE SMALLINT NULL, 
                    pli.mFollowObject = new TypeAndID((RootObjectTypes)(int)dr.GetInt16("AFOLLOWTYPE"), dr.GetGuid("AFOLLOWID"));
                    pli.mFollowObjectName = NameFetcher.GetItem(pli.mFollowObject).RecordName;


                    pli.mNotes = dr.GetString("ANOTES");
                    //ASOURCEID UNIQUEIDENTIFIER NULL,
                    Guid SRCID = dr.GetGuid("ASOURCEID");
                    if (SRCID != Guid.Empty)
                    {
                        pli.mTechName = UP[SRCID];
                    }
                    else
                    {
                        pli.mTechName = string.Empty;
                    }

                    //Add record to list:
                    this.InnerList.Add(pli);

                }
            }//using

        }



        /// <summary>
        /// Nested Class to provide the read only FollowUpListForUser-specific properties
        /// </summary>
        [Serializable()]
        public struct FollowUpListForUserInfo
        {
            //Create a member variable for each property returned in this list, then expose each 
            //as a public readonly property.

            internal Guid mID;
            internal string mName;
            internal string mNotes;
            internal string mTechName;
            internal string mFollowObjectName;
            internal TypeAndID mFollowObject;
            internal int mARGB;
            internal DateTime mStartDateTime;
            internal DateTime mEndDateTime;


            public Guid ID
            {
                get { return this.mID; }
            }

            public string Name
            {
                get { return this.mName; }
            }

            public string Notes
            {
                get { return this.mNotes; }
            }

            public string TechName
            {
                get { return this.mTechName; }
            }
            public string FollowObjectName
            {
                get { return this.mFollowObjectName; }
            }

            public TypeAndID FollowObject
            {
                get { return this.mFollowObject; }
            }






            public int ARGB
            {
                get { return this.mARGB; }
            }

            public DateTime StartDateTime
            {
                get { return this.mStartDateTime; }
            }


            public DateTime EndDateTime
            {
                get { return this.mEndDateTime; }
            }



            public bool Equals(FollowUpListForUserInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }

        }


        #endregion
    }
}
