using System;
using System.Collections.Generic;
using System.Collections;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Return a list of workorder servce that are ready to bill
    /// that is, the parent workorder is a regular workorder, service has been completed
    /// and it has not yet been closed and the workorder service has not yet been billed (no invoice#)
    /// NOTE: does not do security check, caller is to do this
    /// </summary>
    [Serializable()]
    public class WorkorderServiceBillableList : ReadOnlyCollectionBase
    {
        #region Business Properties and Methods
        [Serializable()]
        public struct WorkorderServiceBillableListInfo
        {
            //This defines the minimum data needed to display a listbox or combobox of these items
            internal Guid mID;
            internal Guid mClientID;
            internal string mClientName;
            internal string mWorkorderStatusName;
            internal int mServiceNumber;
            internal SmartDate mServiceDate;
            internal int mStatusARGB;
            internal string mProjectName;

            public Guid ID
            {
                get { return mID; }
            }
            public Guid ClientID
            {
                get { return mClientID; }
            }
            public string Client
            {
                get { return mClientName; }
            }
            public string Status
            {
                get { return mWorkorderStatusName; }
            }
            public int ServiceNumber
            {
                get { return mServiceNumber; }
            }
            public object ServiceDate
            {
                get { return mServiceDate.DBValue; }
            }
            public int StatusARGB
            {
                get { return mStatusARGB; }
            }
            public string Project
            {
                get { return mProjectName; }
            }

            public bool Equals(WorkorderServiceBillableListInfo obj)
            {
                return mID.Equals(obj.mID);
            }

        } // end ValuesListInfo

        public WorkorderServiceBillableListInfo this[int Item]
        {
            get { return (WorkorderServiceBillableListInfo)List[Item]; }
        }

        public WorkorderServiceBillableListInfo this[Guid ItemID]
        {
            //Get row based upon ID
            get
            {
                foreach (WorkorderServiceBillableListInfo Item in List)
                {
                    if (Item.mID == ItemID)
                    {
                        return Item;
                    }
                }
                throw new ArgumentException("WorkorderServiceBillableList: ID not found:\r\n" + ItemID.ToString());
            }
        }

        //You can only get an item in the list, the list is not updated in any way
        #endregion

        #region Common Methods
        public bool Contains(WorkorderServiceBillableListInfo obj)
        {
            foreach (WorkorderServiceBillableListInfo item in List)
            {
                if (item.Equals(obj)) return true;
            }
            return false;
        }
        #endregion

        #region Factory Methods
        public static WorkorderServiceBillableList GetList(Guid WorkorderStatusID, bool Regional)
        {
            return (WorkorderServiceBillableList)DataPortal.Fetch(new Criteria(WorkorderStatusID, Regional));
        }

        public static WorkorderServiceBillableList GetEmptyList()
        {
            //There IS a constructor specifically so we can provide an empty list to comboboxes and listboxes dynamically
            return new WorkorderServiceBillableList();
        }
        #endregion

        #region Constructors
        protected WorkorderServiceBillableList()
        {
            //use factory methods and do not use direct creation.
        }

        //No user code in our constructors
        #endregion

        #region Criteria
        [Serializable()]
        // used when retrieving the list
        private class Criteria
        {
            public System.Guid WorkorderStatusID;
            public bool Regional;

            // initialize the value
            public Criteria(System.Guid _WorkorderStatusID, bool _Regional)
            {
                WorkorderStatusID = _WorkorderStatusID;
                Regional = _Regional;
            }
        }//End of criteria

        #endregion

        #region Data Access

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                string SQL = @"SELECT    
AWORKORDER.AID,AWORKORDER.ACLIENTID,
   ACLIENT.ANAME AS ACLIENTNAME, aClient.aRegionID,
   AWORKORDERSTATUS.ANAME AS ASTATUSNAME,
   AWORKORDERSTATUS.AARGB,
   AWORKORDERSERVICE.ASERVICENUMBER,
   AWORKORDERSERVICE.ASERVICEDATE,
   APROJECT.ANAME AS APROJECTNAME
FROM   
AWORKORDER   
INNER JOIN ACLIENT ON (AWORKORDER.ACLIENTID = ACLIENT.AID)   
INNER JOIN AWORKORDERSERVICE ON (AWORKORDER.AID = AWORKORDERSERVICE.AWORKORDERID)   
LEFT OUTER JOIN AWORKORDERSTATUS ON (AWORKORDERSERVICE.AWORKORDERSTATUSID = AWORKORDERSTATUS.AID)   
LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID = APROJECT.AID)
WHERE   
(AWORKORDER.AWORKORDERTYPE = @aTrue) AND    
(AWORKORDER.ASERVICECOMPLETED = @aTrue) AND    
(AWORKORDER.ACLOSED = @aFalse) AND (AWORKORDERSERVICE.AINVOICENUMBER=@AEMPTYSTRING) ";

                if (crit.WorkorderStatusID != System.Guid.Empty)
                {
                    SQL += "AND (AWORKORDERSERVICE.AWORKORDERSTATUSID=@ASTATUSID )";
                }
                GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(SQL, "aClient", "aRegionID", crit.Regional));
                cmd.AddInParameter("@aTrue", System.Data.DbType.Boolean, true);
                cmd.AddInParameter("@aFalse", System.Data.DbType.Boolean, false);
                cmd.AddInParameter("@AEMPTYSTRING", System.Data.DbType.String, string.Empty);
                if (crit.WorkorderStatusID != System.Guid.Empty)
                {
                    cmd.AddInParameter("@ASTATUSID", System.Data.DbType.Guid, crit.WorkorderStatusID);
                }

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                {
                    WorkorderServiceBillableListInfo svi = new WorkorderServiceBillableListInfo();
                    svi.mID = dr.GetGuid("aID");
                    svi.mClientID = dr.GetGuid("aClientID");
                    svi.mClientName = dr.GetString("aClientName");
                    svi.mProjectName = dr.GetString("aProjectName");
                    svi.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aServicedate"));
                    svi.mServiceNumber = dr.GetInt32("aServiceNumber");
                    svi.mStatusARGB = dr.GetInt32("aargb");
                    svi.mWorkorderStatusName = dr.GetString("aStatusName");
                    InnerList.Add(svi);
                }
            }
            finally
            {
                if (dr != null) dr.Close();
            }
        }
        #endregion
    }
}
