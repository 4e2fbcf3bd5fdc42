/*
 * Reads the stored type of one work order as a WorkorderTypes value. GetItem passes the work order
 * ID through DataPortal.Fetch to DataPortal_Fetch, which fills mType, and returns only that value.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{ 
    [Serializable()]
    public class WorkorderTypeFetcher : ReadOnlyBase
    {
        private WorkorderTypes mType;

        private WorkorderTypeFetcher() { /* require use of factory methods */ }


        public static WorkorderTypes GetItem(Guid WorkorderID)
        {
            WorkorderTypeFetcher wtf = (WorkorderTypeFetcher)DataPortal.Fetch(new Criteria(WorkorderID));
            return wtf.mType;
        }

        #region Data Access
        [Serializable()]
        private class Criteria
        {
            public System.Guid WorkorderID;
            public Criteria(Guid _WorkorderID)
            {
                WorkorderID = _WorkorderID;
            }
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            //handle new workorders where there is no Workorder yet
            if (crit.WorkorderID == Guid.Empty)
            {
                this.mType = WorkorderTypes.Unknown;
                return;
            }

            SafeDataReader dr = null;
            dr = DBUtil.GetReaderFromSQLString("SELECT aWorkorder.aWorkorderType FROM aWorkorder WHERE aWorkorder.aID=@ID", crit.WorkorderID);
            // The type column is read as a 16-bit integer and cast straight to the enum. An ID
            // with no row raises ArgumentException naming that ID.
            if (dr.Read())
            {
                mType = (WorkorderTypes)dr.GetInt16("aWorkorderType");
            }
            else
            {
                throw new ArgumentException("*** GARRONEX ERROR: WorkorderTypeFetcher->The workorder ID specified [" + crit.WorkorderID.ToString() + "] was not found in the database and is not valid. ***");
            }

            if (dr != null) dr.Close();
        }
        #endregion

    }
}
