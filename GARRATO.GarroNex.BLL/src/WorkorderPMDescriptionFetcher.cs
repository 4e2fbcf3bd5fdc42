using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Get the object name for use on edit forms template for Workorder PM
    /// </summary>
    [Serializable()]
    public class WorkorderPMDescriptionFetcher : ReadOnlyBase
    {
        #region Business Properties and Methods

        //declare members
        private string mWorkorderNumber = "";
        public string WorkorderNumber
        {
            get { return mWorkorderNumber; }
        }
        private string mClientName = "";
        public string ClientName
        {
            get { return mClientName; }
        }
        private string mTemplateDescription = "";
        public string TemplateDescription
        {
            get { return mTemplateDescription; }
        }
        #endregion

        #region Business Methods

        /// <summary>
        /// Private constructor
        /// </summary>
        private WorkorderPMDescriptionFetcher()
        { /* require use of factory methods */
        }

        /// <summary>
        /// Retrieves  the records on the server
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public static WorkorderPMDescriptionFetcher GetItem(Guid ID)
        {
            return (WorkorderPMDescriptionFetcher)DataPortal.Fetch(new Criteria(ID));
        }


        /// <summary>
        /// Persistence
        /// </summary>
        /// <param name="Criteria"></param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            //try to fetch by PM ID, if you cant catch by calling PM ID with a workorder quality-o (easy to call wrong and causes havoc)
            bool gotit = false;
            dr = DBUtil.GetReaderFromSQLString("SELECT aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, aWorkorder.aTemplateDescription, aClient.aName AS CLIENTNAME FROM aWorkorder LEFT OUTER JOIN aWorkorderPreventiveMaintenance ON aWorkorder.aID = aWorkorderPreventiveMaintenance.aWorkorderID LEFT OUTER JOIN aClient ON aWorkorder.aClientID = aClient.aID WHERE aWorkorderPreventiveMaintenance.aID=@ID", crit.ID);
            if (dr.Read())
            {
                gotit = true;
                mClientName = dr.GetString("CLIENTNAME");
                mWorkorderNumber = dr.GetInt32("aPreventiveMaintenanceNumber").ToString();
                mTemplateDescription = dr.GetString("aTemplateDescription");
            }
            if (dr != null) dr.Close();

            if (!gotit)
            {
                //otherwise check using workorder ID
                dr = DBUtil.GetReaderFromSQLString("SELECT aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber, aWorkorder.aTemplateDescription, aClient.aName AS CLIENTNAME FROM aWorkorder LEFT OUTER JOIN aWorkorderPreventiveMaintenance ON aWorkorder.aID = aWorkorderPreventiveMaintenance.aWorkorderID LEFT OUTER JOIN aClient ON aWorkorder.aClientID = aClient.aID WHERE aWorkorderPreventiveMaintenance.aWorkorderID=@ID", crit.ID);
                if (dr.Read())
                {
                    gotit = true;
                    mClientName = dr.GetString("CLIENTNAME");
                    mWorkorderNumber = dr.GetInt32("aPreventiveMaintenanceNumber").ToString();
                    mTemplateDescription = dr.GetString("aTemplateDescription");
                }
                if (dr != null) dr.Close();
            }
        }
        #endregion

        #region private class: Criteria
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }
        #endregion

    }//eoc

}//eons
