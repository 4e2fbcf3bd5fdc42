/*
 * Loads client service requests into a read-only collection of display rows, joined with their
 * creator, client, region, head office, unit, unit model, vendor and linked work order. Static
 * factories build a Criteria and send it through CSLA.DataPortal.Fetch, which calls
 * DataPortal_Fetch. That method picks one query by precedence: an ID list, then a client ID, then
 * a head office ID, otherwise the grid filter XML with an optional row limit and a region filter.
 * Each result row becomes a ClientClientServiceRequestListInfo struct whose status and priority
 * are shown as localized text. The indexers and Contains then read the finished list by position
 * or by request ID.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class ClientClientServiceRequestList : CSLA.ReadOnlyCollectionBase
    {


        /// <summary>
        /// One display row; its fields are filled only by DataPortal_Fetch, and the properties
        /// expose them read-only.
        /// </summary>
        [Serializable()]
        public struct ClientClientServiceRequestListInfo
        {
            internal DateTime mCreated;
            internal String mCreator;
            internal String mTitle;
            internal String mClient;
            internal String mHeadOffice;
            internal String mUnit;
            /// <summary>
            /// Holds the work order's service number, which reads as 0 when no work order is
            /// linked.
            /// </summary>
            internal Int32 mWorkorder;
            internal String mClientRef;
            internal String mStatus;
            internal String mPriority;
            internal Guid mID;
            internal Guid mWorkorderID;
            internal String mRegion;
            internal String mRequestedBy;

            public DateTime LT_Common_Label_Created { get { return mCreated; } }
            public String LT_Common_Label_Creator { get { return mCreator; } }
            public String LT_O_ClientServiceRequest { get { return mTitle; } }
            public String LT_O_Client { get { return mClient; } }
            public String LT_O_HeadOffice { get { return mHeadOffice; } }
            public String LT_Unit_Label_Serial { get { return mUnit; } }
            public Int32 LT_O_Workorder { get { return mWorkorder; } }
            public String LT_ClientServiceRequest_Label_CustomerReferenceNumber { get { return mClientRef; } }
            public String LT_ClientServiceRequest_Label_Status { get { return mStatus; } }
            public String LT_ClientServiceRequest_Label_Priority { get { return mPriority; } }
            public Guid ID { get { return mID; } }
            public Guid WorkorderID { get { return mWorkorderID; } }
            public String LT_O_Region { get { return mRegion; } }
            public String LT_ClientServiceRequest_Label_RequestedBy { get { return mRequestedBy; } }

            //this is so that the dropdown's in the UI can find the right IndexOf
            public bool Equals(ClientClientServiceRequestListInfo obj)
            {
                // Identity is the request ID alone, so two rows with the same ID but different
                // titles compare equal.
                return this.mID.Equals(obj.mID);
            }

        }//eoc

        //Fields and joins shared by every service request query
        private const string CSR_SQL_BODY = "   ACLIENTSERVICEREQUEST.*,   AUNIT.ASERIAL, AUNIT.ADESCRIPTION,   AUNITMODEL.ANAME AS AUNITMODELNAME, aUnitModel.aModelNumber,   AVENDOR.ANAME AS AUNITVENDORNAME,   AUSER.AFIRSTNAME,   AUSER.ALASTNAME,   AUSER.AINITIALS,   AUSER.AEMPLOYEENUMBER,   ACLIENT.ANAME AS ACLIENTNAME,  ACLIENT.aRegionID, aRegion.aName AS aRegionName,   AHEADOFFICE.ANAME AS AHEADOFFICENAME,   AWORKORDERSERVICE.ASERVICENUMBER,  AWORKORDERITEM.AWORKORDERID FROM   ACLIENTSERVICEREQUEST   INNER JOIN AUSER ON (ACLIENTSERVICEREQUEST.ACREATOR = AUSER.AID)   INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID)   LEFT OUTER JOIN aRegion ON aClient.aRegionID = aRegion.aID   LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)   LEFT OUTER JOIN AUNIT ON (ACLIENTSERVICEREQUEST.AUNITID = AUNIT.AID)   LEFT OUTER JOIN AWORKORDERITEM ON (ACLIENTSERVICEREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID)   LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID)   LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID = AUNITMODEL.AID)   LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID = AVENDOR.AID) ";



        //Common overrides
        public ClientClientServiceRequestListInfo this[int Item]
        {
            get
            {
                // Lookup by position; an out-of-range index throws from the underlying list.
                return (ClientClientServiceRequestListInfo)List[Item];
            }
        }


        public string this[Guid ItemID]
        {
            get
            {
                // Linear scan by request ID that returns the title; an unknown ID gives "Missing:
                // " plus the ID instead of null or an exception.
                foreach (ClientClientServiceRequestListInfo s in List)
                {
                    if (s.mID == ItemID)
                        return s.mTitle;
                }

                return "Missing: " + ItemID.ToString();
            }
        }

        //Common methods
        public bool Contains(ClientClientServiceRequestListInfo obj)
        {
            // Matches by request ID through the struct's typed Equals, so a row with the same ID
            // counts as contained.
            foreach (ClientClientServiceRequestListInfo b in List)
            {
                if (b.Equals(obj))
                    return true;
            }
            return false;
        }

        #region Constructor
        /// <summary>
        /// Protected so instances come only from the factories or the data portal.
        /// </summary>
        protected ClientClientServiceRequestList() { }
        #endregion Constructor
        #region "Fetch"

        /// <summary>
        /// A non-null IDList takes precedence in DataPortal_Fetch over Filter and MaxRecords; pass
        /// null to use the filter.
        /// </summary>
        internal static ClientClientServiceRequestList Get(string Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList)
        {
            return (ClientClientServiceRequestList)CSLA.DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords, Guid.Empty, Guid.Empty));
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="xmlCriteria"></param>
        /// <returns></returns>
        public static ClientClientServiceRequestList GetList(string xmlCriteria)
        {
            // A MaxRecords of -1 means no TOP clause; the XML supplies the WHERE and ORDER BY text
            // through AyaBizUtils.
            return (ClientClientServiceRequestList)CSLA.DataPortal.Fetch(new Criteria(xmlCriteria, null, -1, Guid.Empty, Guid.Empty));
        }


        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public static ClientClientServiceRequestList GetListForClient(Guid clientID)
        {
            // Only ClientID is set, so the fetch takes the client branch, newest requests first.
            return (ClientClientServiceRequestList)CSLA.DataPortal.Fetch(new Criteria("", null, -1, Guid.Empty, clientID));
        }

        /// <summary>
        /// 
        /// </summary>
        /// <returns></returns>
        public static ClientClientServiceRequestList GetListForHeadOffice(Guid headOfficeID)
        {
            // Takes the head office branch, ordered by client name and then newest first.
            return (ClientClientServiceRequestList)CSLA.DataPortal.Fetch(new Criteria("", null, -1, headOfficeID, Guid.Empty));
        }

        /// <summary>
        /// 
        /// </summary>
        /// <param name="IDList"></param>
        /// <returns></returns>
        public static ClientClientServiceRequestList GetListFromIDList(System.Collections.Generic.List<Guid> IDList)
        {
            // An empty ID list returns an empty collection without a query, since the IN clause
            // built in DataPortal_Fetch needs at least one ID; a null list throws
            // NullReferenceException here.
            if (IDList.Count == 0)
            {
                return new ClientClientServiceRequestList();
            }
            else
            {
                return (ClientClientServiceRequestList)CSLA.DataPortal.Fetch(new Criteria("", IDList, -1, Guid.Empty, Guid.Empty));
            }
        }

        public static ClientClientServiceRequestList GetEmptyList()
        {
            return new ClientClientServiceRequestList();
        }
        #endregion Fetch

        #region "Criteria"

        /// <summary>
        /// Marked Serializable so the data portal can carry it to DataPortal_Fetch.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// A non-null IDList overrides every other field, and Guid.Empty in ClientID or
            /// HeadOfficeID means that field is unused.
            /// </summary>
            public System.Collections.Generic.List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;
            public Guid HeadOfficeID;
            public Guid ClientID;
            public Criteria(string _CriteriaXML, System.Collections.Generic.List<Guid> _IDList, int _MaxRecords, Guid _HeadOfficeID, Guid _ClientID)
            {
                this.CriteriaXML = _CriteriaXML;
                this.MaxRecords = _MaxRecords;
                this.HeadOfficeID = _HeadOfficeID;
                this.ClientID = _ClientID;
                this.IDList = _IDList;

            }

        }
        #endregion Criteria

        #region "DataAccess"
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria criteria = (Criteria)Criteria;

            CSLA.Data.SafeDataReader dr = null;

            try
            {
                string sSQL = "";

                // The branch order sets the precedence: ID list, then client, then head office,
                // then the XML grid criteria.
                if (criteria.IDList != null)
                {
                    //Fetch list from selection
                    System.Text.StringBuilder sbIDS = new System.Text.StringBuilder();
                    // Each ID is written as a quoted, braced, upper-case literal, so two IDs
                    // produce IN ('{ID1}','{ID2}').
                    sbIDS.Append(" WHERE ACLIENTSERVICEREQUEST.aID in (");
                    foreach (Guid g in criteria.IDList)
                    {
                        sbIDS.Append("'");
                        sbIDS.Append("{");
                        sbIDS.Append(g.ToString().ToUpperInvariant());
                        sbIDS.Append("}");
                        sbIDS.Append("'");
                        sbIDS.Append(",");
                    }
                    // Drops the trailing comma after the last ID.
                    sbIDS.Length = sbIDS.Length - 1;
                    sbIDS.Append(") ");
                    sSQL = "SELECT " + CSR_SQL_BODY +
                sbIDS.ToString() + "ORDER BY ACLIENTSERVICEREQUEST.ACREATED DESC ";

                    dr = DBUtil.GetReaderFromSQLString(sSQL);

                }
                else if (criteria.ClientID != Guid.Empty)
                {
                    // The client ID is bound to @ID instead of being written into the SQL text.
                    sSQL = "SELECT " + CSR_SQL_BODY +
                        "WHERE ACLIENTSERVICEREQUEST.ACLIENTID=@ID ORDER BY ACLIENTSERVICEREQUEST.ACREATED DESC ";


                    dr = DBUtil.GetReaderFromSQLString(sSQL, criteria.ClientID);
                }
                else if (criteria.HeadOfficeID != Guid.Empty)
                {
                    sSQL = "SELECT " + CSR_SQL_BODY +
                  "WHERE ACLIENT.AHEADOFFICEID=@ID ORDER BY ACLIENT.ANAME, ACLIENTSERVICEREQUEST.ACREATED DESC ";

                    dr = DBUtil.GetReaderFromSQLString(sSQL, criteria.HeadOfficeID);

                }
                else
                {

                    // ~MAXRECS~ is a placeholder replaced below: MaxRecords 50 gives SELECT TOP 50
                    // followed by the body, and 0 or -1 leaves no limit; CSR_SQL_BODY begins with
                    // spaces, so TOP N stays separate from the column list.
                    sSQL = "SELECT ~MAXRECS~" + CSR_SQL_BODY +
                      AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML);

                    //apply max records
                    if (criteria.MaxRecords > 0)
                        sSQL = sSQL.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
                    else
                        sSQL = sSQL.Replace("~MAXRECS~", "");


                    // Only this grid-criteria branch passes through DBUtil.AddRegionFilter with
                    // the aClient table; the ID, client and head office branches do not.
                    sSQL = DBUtil.AddRegionFilter(sSQL, "aClient", "");
                    dr = DBUtil.GetReaderFromSQLString(sSQL);

                }//end if dynamic list

                //This could be static but if user every changes something it would require change here as well, it's small cost
                String sAccepted = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Accepted");
                String sDeclined = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Declined");
                String sOpen = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Open");
                String sClosed = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Closed");

                String sNotUrgent = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.NotUrgent");
                String sAsap = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.ASAP");
                String sEmergency = LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.Emergency");


                // The status and priority labels above are read once per fetch and reused for
                // every row.
                while (dr.Read())
                {
                    ClientClientServiceRequestListInfo b = new ClientClientServiceRequestListInfo();

                    // The creation time is converted by DBUtil.ToLocal and cut to its date part,
                    // so rows show no time of day.
                    b.mCreated = DBUtil.ToLocal(dr.GetSmartDate("ACREATED")).Date;
                    b.mCreator = dr.GetString("AINITIALS");
                    b.mID = dr.GetGuid("AID");

                    b.mTitle = dr.GetString("ATITLE");
                    b.mClient = dr.GetString("ACLIENTNAME");
                    b.mRegion = dr.GetString("aRegionName");
                    b.mHeadOffice = dr.GetString("AHEADOFFICENAME");

                    // The unit text is built by Unit.UnitNameFormatter in the global default
                    // format from model number, model name, vendor, serial and description, all of
                    // which come from outer joins and may be empty.
                    b.mUnit = Unit.UnitNameFormatter(
                           dr.GetString("aModelNumber"),
                           dr.GetString("AUNITMODELNAME"),
                           dr.GetString("AUNITVENDORNAME"),
                           dr.GetString("ASERIAL"),
                           dr.GetString("ADESCRIPTION"),
                           AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat
                           );

                    // With CSLA's SafeDataReader, a request without a work order reads as
                    // Guid.Empty and service number 0.
                    b.mWorkorderID = dr.GetGuid("AWORKORDERID");
                    b.mWorkorder = dr.GetInt32("ASERVICENUMBER");

                    b.mClientRef = dr.GetString("ACLIENTREF");

                    b.mRequestedBy = dr.GetString("AREQUESTEDBY");

                    // A status value outside the four listed cases leaves mStatus null.
                    switch ((ClientServiceRequestStatus)dr.GetInt16("ASTATUS"))
                    {
                        case ClientServiceRequestStatus.Accepted:
                            b.mStatus = sAccepted;
                            break;
                        case ClientServiceRequestStatus.Declined:
                            b.mStatus = sDeclined;
                            break;
                        case ClientServiceRequestStatus.Open:
                            b.mStatus = sOpen;
                            break;
                        case ClientServiceRequestStatus.Closed:
                            b.mStatus = sClosed;
                            break;
                    }

                    // Likewise, a priority outside the three listed cases leaves mPriority null.
                    switch ((ClientServiceRequestPriority)dr.GetInt16("APRIORITY"))
                    {
                        case ClientServiceRequestPriority.ASAP:
                            b.mPriority = sAsap;
                            break;
                        case ClientServiceRequestPriority.Emergency:
                            b.mPriority = sEmergency;
                            break;
                        case ClientServiceRequestPriority.NotUrgent:
                            b.mPriority = sNotUrgent;
                            break;
                    }

                    // Rows are appended in the order the query returns them.
                    this.InnerList.Add(b);

                }//end while

            }
            finally
            {
                // The reader is closed even when the query or a row read throws.
                if (dr != null)
                    dr.Close();

            }

        }

        #endregion DAL

    }

}
