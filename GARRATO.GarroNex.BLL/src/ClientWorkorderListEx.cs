/*
 * Builds a service work order history list for one client, or for every client under a head
 * office, and can leave out closed work orders. The two factory methods put either the client ID
 * or the head office ID into Criteria and leave the other as Guid.Empty; DataPortal_Fetch treats a
 * non-empty ClientID as the client case. Each row joins service, work order, client, head office
 * and wiki page data. A separate UnitPickList fetch then runs for each work order to build its
 * text of unit names. The report members give reporting code a key, a record type and a locale key
 * for this list.
 */
using System;
using System.Collections.Generic;
using System.Text;
using GARRATO.Data;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Readonly Client Workorder list for viewing client service job history
    /// </summary>
    [Serializable()]
    public class ClientWorkorderListEx : CSLA.ReadOnlyCollectionBase
    {
        [Serializable()]
        public struct ClientWorkorderListExInfo
        {
            /// <summary>
            /// Filled from ASERVICENUMBER; the by-ID indexer returns this number as text.
            /// </summary>
            internal int mWorkorder;
            public int LT_O_Workorder { get { return mWorkorder; } }

            internal string mInvoice;
            public string LT_WorkorderService_Label_InvoiceNumber { get { return mInvoice; } }

            /// <summary>
            /// Holds only the date part; the time of day is dropped when the row is read.
            /// </summary>
            internal DateTime mServiceDate;
            public DateTime LT_WorkorderService_Label_ServiceDate { get { return mServiceDate; } }

            internal bool mClosed;
            public bool LT_Workorder_Label_Closed { get { return mClosed; } }

            internal string mClientRef;
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return mClientRef; } }

            internal string mClientContact;
            public string LT_Workorder_Label_CustomerContactName { get { return mClientContact; } }

            internal string mClient;
            public string LT_O_Client { get { return mClient; } }

            internal string mHeadOffice;
            public string LT_O_HeadOffice { get { return mHeadOffice; } }

            internal string mSummary;
            public string LT_Workorder_Label_Summary { get { return mSummary; } }

            internal Guid mID;
            public Guid ID { get { return mID; } }

            /// <summary>
            /// True when the LEFT OUTER JOIN found an AWIKIPAGE row for this work order.
            /// </summary>
            internal bool mHasWikiPage;
            public bool HasWikiPage { get { return mHasWikiPage; } }

            /// <summary>
            /// Unit names joined by "&lt;br/&gt;", or an empty string when the work order has no
            /// unit with a name.
            /// </summary>
            internal string mUnits;
            public string LT_O_Unit { get { return mUnits; } }

            public bool Equals(ClientWorkorderListExInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }
        }

        /// <summary>
        /// Indexer
        /// </summary>
        public ClientWorkorderListExInfo this[int Item]
        {
            get
            {
                return (ClientWorkorderListExInfo)(List[Item]);
            }
        }

        /// <summary>
        /// Get ByID
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                // Linear search by work order ID; an unknown ID yields "Missing: " plus the GUID.
                foreach (ClientWorkorderListExInfo info in this.List)
                {
                    if (info.mID == ItemID) { return info.mWorkorder.ToString(); }
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        protected ClientWorkorderListEx() {/* require new */}

        /// <summary>
        /// Does the list contain an item with the same unique key fields as passed item
        /// </summary>
        public bool Contains(ClientWorkorderListExInfo obj)
        {
            foreach (ClientWorkorderListExInfo info in this.List)
            {
                if (info.Equals(obj)) { return true; }
            }
            return false;
        }


        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// The factory methods set only one of HeadOfficeID and ClientID; if both were
            /// non-empty, ClientID would win.
            /// </summary>
            public Guid HeadOfficeID;
            public Guid ClientID;
            public bool IncludeClosed;

            public Criteria(Guid _HeadOfficeID, Guid _ClientID, bool _IncludeClosed)
            {
                this.HeadOfficeID = _HeadOfficeID;
                this.ClientID = _ClientID;
                this.IncludeClosed = _IncludeClosed;
            }
        }

        #region Report context
        public static string ReportKey { get { return "ClientWorkorderListEx"; } }
        public static string DetailedReportKey { get { return string.Empty; } }

        public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.Nothing;
            }
        }

        public string LocaleKey
        {
            get
            {
                return "WorkorderService.Label.List";
            }
        }

        public static Type ListRecordType { get { return typeof(GARRATO.GarroNex.BLL.ClientWorkorderListEx.ClientWorkorderListExInfo); } }
        #endregion

        /// <summary>
        /// The head office query reaches work orders through ACLIENT.AHEADOFFICEID, so it covers
        /// all clients of that head office.
        /// </summary>
        public static ClientWorkorderListEx GetListForHeadOffice(Guid headOfficeID, bool includeClosed)
        {
            return (ClientWorkorderListEx)CSLA.DataPortal.Fetch(new Criteria(headOfficeID, Guid.Empty, includeClosed));

        }

        public static ClientWorkorderListEx GetListForClient(Guid clientID, bool includeClosed)
        {
            return (ClientWorkorderListEx)CSLA.DataPortal.Fetch(new Criteria(Guid.Empty, clientID, includeClosed));

        }


        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            string sExtraClause = "";
            // The extra AND clause needs an @False parameter, which is added further down under
            // this same condition.
            if (!crit.IncludeClosed)
                sExtraClause = " AND (AWORKORDER.ACLOSED=@False) ";

            SafeDataReader dr = null;
            try
            {
                string sql = "";
                // The two queries differ only in the WHERE test: AWORKORDER.ACLIENTID for a
                // client, ACLIENT.AHEADOFFICEID for a head office. Both keep work order type 1 and
                // sort by service number, highest first.
                if (crit.ClientID != Guid.Empty)
                    sql = "SELECT " +
                    "AWORKORDERSERVICE.ASERVICENUMBER, " +
                    "AWORKORDERSERVICE.AINVOICENUMBER, " +
                    "AWORKORDERSERVICE.ASERVICEDATE, " +
                    "AWORKORDER.ACLOSED, " +
                    "AWORKORDER.ACUSTOMERREFERENCENUMBER, " +
                    "AWORKORDER.ACUSTOMERCONTACTNAME, " +
                    "ACLIENT.ANAME AS ACLIENTNAME, " +
                    "AHEADOFFICE.ANAME AS AHEADOFFICENAME, " +
                    "AWORKORDER.AID, AWORKORDER.ASUMMARY," +
                    " AWIKIPAGE.AID AS AWIKIID" +
                    " FROM " +
                    "AWORKORDERSERVICE " +
                    "INNER JOIN AWORKORDER ON (AWORKORDERSERVICE.AWORKORDERID = AWORKORDER.AID) " +
                    "INNER JOIN ACLIENT ON (AWORKORDER.ACLIENTID = ACLIENT.AID) " +
                    "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)" +
                     " LEFT OUTER JOIN AWIKIPAGE ON (AWIKIPAGE.AROOTOBJECTID = AWORKORDER.AID)" +
                    " WHERE " +
                    "(AWORKORDER.AWORKORDERTYPE = 1) AND AWORKORDER.ACLIENTID=@ID " + sExtraClause + " " +
                    " ORDER BY AWORKORDERSERVICE.ASERVICENUMBER DESC ";
                else
                    sql = "SELECT " +
                    "AWORKORDERSERVICE.ASERVICENUMBER, " +
                    "AWORKORDERSERVICE.AINVOICENUMBER, " +
                    "AWORKORDERSERVICE.ASERVICEDATE, " +
                    "AWORKORDER.ACLOSED, " +
                    "AWORKORDER.ACUSTOMERREFERENCENUMBER, " +
                    "AWORKORDER.ACUSTOMERCONTACTNAME, " +
                    "ACLIENT.ANAME AS ACLIENTNAME, " +
                    "AHEADOFFICE.ANAME AS AHEADOFFICENAME, " +
                    "AWORKORDER.AID, AWORKORDER.ASUMMARY," +
                    " AWIKIPAGE.AID AS AWIKIID" +
                    " FROM " +
                    "AWORKORDERSERVICE " +
                    "INNER JOIN AWORKORDER ON (AWORKORDERSERVICE.AWORKORDERID = AWORKORDER.AID) " +
                    "INNER JOIN ACLIENT ON (AWORKORDER.ACLIENTID = ACLIENT.AID) " +
                    "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)" +
                     " LEFT OUTER JOIN AWIKIPAGE ON (AWIKIPAGE.AROOTOBJECTID = AWORKORDER.AID)" +
                    " WHERE " +
                    "(AWORKORDER.AWORKORDERTYPE = 1) AND ACLIENT.AHEADOFFICEID=@ID " + sExtraClause + " " +
                    " ORDER BY AWORKORDERSERVICE.ASERVICENUMBER DESC ";

                GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(sql);

                // This must use the same test as the query choice above, so that @ID carries the
                // ID the chosen WHERE clause compares against.
                if (crit.ClientID != Guid.Empty)
                    cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.ClientID);
                else
                    cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.HeadOfficeID);

                // Passed as a typed Boolean parameter rather than written into the SQL text.
                if (!crit.IncludeClosed)
                    cmd.AddInParameter("@False", System.Data.DbType.Boolean, false);

                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));
                while (dr.Read())
                {
                    ClientWorkorderListExInfo info = new ClientWorkorderListExInfo();
                    info.mWorkorder = dr.GetInt32("ASERVICENUMBER");
                    info.mInvoice = dr.GetString("AINVOICENUMBER");
                    // DBUtil.ToLocal converts the stored date, then .Date drops the time, so 2:30
                    // PM on a day becomes 00:00 of that same day.
                    info.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("ASERVICEDATE")).Date;
                    info.mClosed = dr.GetBoolean("ACLOSED");
                    info.mClientRef = dr.GetString("ACUSTOMERREFERENCENUMBER");
                    info.mClientContact = dr.GetString("ACUSTOMERCONTACTNAME");
                    info.mClient = dr.GetString("ACLIENTNAME");
                    // The head office name comes from a LEFT OUTER JOIN, so a client without a
                    // head office still gives a row here.
                    info.mHeadOffice = dr.GetString("AHEADOFFICENAME");
                    info.mSummary = dr.GetString("ASUMMARY");
                    info.mID = dr.GetGuid("AID");
                    // With no wiki page the joined AWIKIID is null, which SafeDataReader returns
                    // as Guid.Empty, so the flag is false.
                    info.mHasWikiPage = (dr.GetGuid("AWIKIID") != Guid.Empty);

                    //UNITS
                    info.mUnits = "";
                    // One extra fetch runs for every work order row read here.
                    UnitPickList upl = UnitPickList.GetListByWorkorder(info.mID);
                    if (upl.Count > 0)
                    {
                        System.Text.StringBuilder units = new System.Text.StringBuilder();
                        foreach (UnitPickList.UnitPickListInfo u in upl)
                        {
                            // Units with a blank or whitespace-only name are skipped, so no empty
                            // entry sits between separators.
                            if (!String.IsNullOrWhiteSpace(u.UnitName()))
                            {
                                units.Append(u.UnitName());
                                units.Append("<br/>");
                            }
                        }
                        //strip off last <br/>
                        if (units.Length > 5)
                            units.Length -= 5;
                        // The check above removes the trailing "<br/>", which is five characters
                        // long: for units A and B the text goes from "A<br/>B<br/>" to "A<br/>B".
                        // When every name was blank the builder is empty and stays empty.
                        info.mUnits = units.ToString();
                    }
                    this.InnerList.Add(info);
                }
            }
            finally
            {
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }



    }
}
