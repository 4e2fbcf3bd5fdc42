using CSLA;
using GARRATO.Data;
using System;
using System.Collections;
using System.Data;
namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// List the integration log
    /// </summary>
    [Serializable()]
    public class IntegrationLogList : CSLA.ReadOnlyCollectionBase
    {
        #region   Business Methods

        public IntegrationLogListInfo this[int Item]
        {
            get
            {
                return (IntegrationLogListInfo)this.List[Item];
            }
        }
        #endregion

        #region Constructors
        protected IntegrationLogList()
        { /* Prevent direct creation */ }
        #endregion

        #region Factory Methods

        //used for report by key implementation
        public static string ReportKey
        {
            get
            {
                return "IntegrationLogList";
            }
        }
        public static IntegrationLogList GetList()
        {
            return (IntegrationLogList)DataPortal.Fetch(new Criteria());
        }
        public static IntegrationLogList GetEmptyList()
        {
            return new IntegrationLogList();
        }
        #endregion

        #region Data Access
        /// <summary>
        /// Criteria used for retrieving an IntegrationLogList object
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public Criteria()
            {
            }
        }
        protected override void DataPortal_Fetch(object Criteria)
        {
            //get the userlist for name lookups
            UserPickList UP = UserPickList.GetList(false);

            Criteria  MyCriteria = (Criteria)Criteria;

            using (CSLA.Data.SafeDataReader dr = DBUtil.GetReaderFromSQLString(@"SELECT * FROM aIntegrationLog ORDER BY acreated"))
            {
                while (dr.Read())
                {
                    IntegrationLogListInfo pli = new IntegrationLogListInfo();

                    pli.mLogEntry = DBUtil.ToLocal(dr.GetSmartDate("ACREATED")).ToString();
                    pli.mLogEntry += "|";
                    pli.mLogEntry += dr.GetGuid("AINTEGRATIONID").ToString();
                    pli.mLogEntry += "|";
                    pli.mLogEntry += dr.GetString("AMESSAGE");


                    this.InnerList.Add(pli);


                }//while
            }//using
        }

        /// <summary>
        /// Nested Class to provide the IntegrationLogListInfo-specific properties
        /// </summary>
        [Serializable()]
        public struct IntegrationLogListInfo
        {
            //Create a member variable for each property returned in this list, then expose each 
            //as a public readonly property.

            internal string mLogEntry;


            public string LogEntry
            {
                get { return this.mLogEntry; }
            }

        }
        #endregion

    }
}
