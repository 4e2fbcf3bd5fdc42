/*
 * Loads a short, newest-first list of the memos addressed to the current user, plus the total
 * number of such memos, for a report. GetList sends the row limit through the CSLA DataPortal to
 * DataPortal_Fetch. That method first counts all of the user's memos with a scalar query, then
 * reads at most MaxRecords rows and turns each into a MemoListRiInfo with display strings already
 * formatted. The total is carried on the first row only.
 */
using GARRATO.Data;
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// A smaller list of unread memo's for the report instance
    /// 
    /// </summary>
    [Serializable()]
    public class MemoListRi : ReadOnlyCollectionBase
    {
        public MemoListRiInfo this[int Item]
        {
            get
            {
                return (MemoListRiInfo)List[Item];
            }
        }

        public string this[Guid ItemID]
        {
            get
            {
                // Scans in order and returns the plain subject, or "Missing: " followed by the ID
                // when no entry matches.
                foreach (MemoListRiInfo info in List)
                    if (info.ID == ItemID)
                        return info.mSubject;
                return "Missing: " + ItemID.ToString();
            }
        }

        public Boolean Contains(MemoListRiInfo obj)
        {
            // Matches by memo ID only, through MemoListRiInfo.Equals.
            foreach (MemoListRiInfo info in List)
                if (info.Equals(obj))
                    return true;
            return false;
        }

        protected MemoListRi() { }

        /// <summary>
        /// Dates and names are stored as formatted strings, so they are ready to display and not
        /// meant for sorting or calculation.
        /// </summary>
        [Serializable()]
        public struct MemoListRiInfo
        {
            internal Guid mID;
            internal string mCreated;
            internal string mSubject;
            internal string mFrom;
            internal bool mViewed;
            internal bool mReplied;
            /// <summary>
            /// Nonzero only on the first entry; every later entry keeps the default of 0.
            /// </summary>
            internal decimal mTotal;
            
            public Guid ID
            {
                get { return mID; }
            }

            public string Created
            {
                get { return mCreated; }
            }

            public string From
            {
                get { return mFrom; }
            }


            public string Subject
            {
                get { return mSubject; }
            }


            public bool Viewed
            {
                get { return mViewed; }
            }

            public bool Replied
            {
                get { return mReplied; }
            }

            public decimal Total
            {
                get { return mTotal; }
            }

            
            /// <summary>
            /// Two entries are equal when their memo IDs match; the other fields are ignored.
            /// </summary>
            public bool Equals(MemoListRiInfo obj)
            {
                return this.ID.Equals(obj.ID);
            }
        }



        /// <summary>
        /// Gets one list entry with a count field and the latest entries
        /// </summary>
        public static MemoListRi GetList(int MaxRecords)
        {
            // A MaxRecords of zero or less reads every memo for the user with no TOP limit.
            return (MemoListRi)DataPortal.Fetch(new Criteria(MaxRecords));
        }

        protected override void DataPortal_Fetch(Object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            
            SafeDataReader dr = null;
            try
            {
                //get total for this user
                decimal memoTotal = DBUtil.ScalarToDecimal( DBUtil.GetScalarFromSQLString("SELECT COUNT(AID) FROM aMemo WHERE aMemo.aToID=@ID", CurrentUserID));
                
                // Rows are sorted newest first, so a limit such as TOP 5 keeps the five most
                // recent memos.
                string cmdtext = ("SELECT ~MAXRECS~ aMemo.aID, aMemo.aCreated, aMemo.aViewed, aMemo.aReplied, aMemo.aSubject, aMemo.aFromID, aUser.aFirstName, aUser.aLastName, aUser.aInitials, AREGION.ANAME AS AREGIONNAME, aUser.aEmployeeNumber FROM aMemo  LEFT OUTER JOIN aUser ON aMemo.aFromID = aUser.aID  LEFT OUTER JOIN AREGION ON (AUSER.AREGIONID=AREGION.AID) WHERE (aMemo.aToID = @ID) ORDER BY AMEMO.ACREATED DESC;");
                if (crit.MaxRecords > 0)
                    cmdtext = cmdtext.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                else
                    cmdtext = cmdtext.Replace("~MAXRECS~", "");
                dr = DBUtil.GetReaderFromSQLString(cmdtext, this.CurrentUserID);
                //only gets set once
                bool bFirstIteration = true;
                while (dr.Read())
                {
                    // Built with new, which sets mTotal to 0 for every row that does not receive
                    // the count.
                    MemoListRiInfo M = new MemoListRiInfo();
                    M.mID = dr.GetGuid("aID");

                    // The creation date is converted to local time, then to text.
                    M.mCreated = DBUtil.ToLocal(dr.GetSmartDate("aCreated")).ToString();
                    M.mFrom = User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat);
                    M.mSubject = dr.GetString("aSubject");
                    M.mViewed = dr.GetBoolean("aViewed");
                    M.mReplied = dr.GetBoolean("aReplied");

                    //a little hack to get this value shoved in here without adding another field to the SQL statement for the sake of 1 row out of many
                    if (bFirstIteration)
                    {
                        M.mTotal = memoTotal;
                        bFirstIteration = false;
                    }
                    

                    this.InnerList.Add(M);
                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }


        [Serializable()]
        private class Criteria
        {
            public int MaxRecords;

            /// <summary>
            /// Holds only the row limit passed to GetList.
            /// </summary>
            public Criteria(int _MaxRecords)
            {
                MaxRecords = _MaxRecords;
            }
        }
    }
}
