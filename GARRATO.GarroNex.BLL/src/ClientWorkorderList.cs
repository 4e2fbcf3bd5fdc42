/*
 * Loads service workorders for one client or for every client under one head office into a
 * read-only list of row structs for display. The two factory methods build a private Criteria
 * holding a head office ID and a client ID and send it through the CSLA DataPortal to
 * DataPortal_Fetch. The fetch runs one of two fixed queries, both limited to workorders whose type
 * is 1, and maps each row into a ClientWorkorderListInfo. Lookups by position, by workorder ID and
 * by equality scan the loaded list.
 */
using System;
using System.Collections;
using System.Text;
using CSLA;
using CSLA.Data;
using CSLA.Validation;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class ClientWorkorderList : ReadOnlyCollectionBase
    {

        #region Structure
        /// <summary>
        /// One read-only row; each public property returns an internal field that DataPortal_Fetch
        /// fills, and the attributes give the display type and, for some columns, the SQL column
        /// name.
        /// </summary>
        [Serializable()]
        public struct ClientWorkorderListInfo
        {
            [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItem, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_Workorder { get { return mWorkorder; } }
            [Display(DisplayType.Text)]
            public string LT_WorkorderService_Label_InvoiceNumber { get { return mInvoice; } }
            [Display(DisplayType.DateTime)]
            [SqlColumnName("AWORKORDERSERVICE.ASERVICEDATE")]
            public object LT_WorkorderService_Label_ServiceDate { get { return mServiceDate.DBValue; } }
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Closed { get { return mClosed; } }
            [SqlColumnName("aWorkorder.aCustomerReferenceNumber")]
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber { get { return mClientRef; } }
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName { get { return mClientContact; } }
            [Display(DisplayType.Text)]
            [SqlColumnName("aClient.aName")]
            public string LT_O_Client { get { return mClient; } }
            [SqlColumnName("aHeadOffice.aName")]
            [Display(DisplayType.Text)]
            public string LT_O_HeadOffice { get { return mHeadOffice; } }
            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary { get { return mSummary; } }

            //Fields
            internal GridNameValueCellItem mWorkorder;
            internal string mInvoice;
            internal SmartDate mServiceDate;
            internal bool mClosed;
            internal string mClientRef;
            internal string mClientContact;
            internal string mClient;
            internal string mHeadOffice;
            internal string mSummary;
            /// <summary>
            /// Rows compare equal when their workorder cells hold the same workorder ID, regardless
            /// of the other fields.
            /// </summary>
            public bool Equals(ClientWorkorderListInfo obj)
            {
                return mWorkorder.Value.Equals(obj.mWorkorder.Value);
            }
        }




        #endregion

        #region Indexers

        public ClientWorkorderListInfo this[int Item]
        {
            get
            {
                return (ClientWorkorderListInfo)List[Item];
            }
        }
        /// <summary>
        /// Linear scan that returns the service number text of the row whose workorder ID matches;
        /// an unknown ID yields "Missing: " followed by the ID.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (ClientWorkorderListInfo obj in this.List)
                {
                    if (obj.mWorkorder.Value == ItemID)
                        return obj.mWorkorder.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }



        /// <summary>
        /// Uses the struct's Equals, so any row with the same workorder ID counts as contained.
        /// </summary>
        public bool Contains(ClientWorkorderListInfo obj)
        {
            foreach (ClientWorkorderListInfo o in this.List)
            {
                if (o.Equals(obj))
                    return true;
            }
            return false;
        }

        #endregion

        #region Constructors
        protected ClientWorkorderList()
        {
        }

        #endregion

        #region Factory Methods

        public static string ReportKey { get { return "ClientWorkorderList"; } }
        public static string DetailedReportKey { get { return ""; } }




        public static RootObjectTypes BaseObjectType
        {
            // Unlike the service request list, this list reports no base object type and defines
            // no ID field property.
            get { return RootObjectTypes.Nothing; }
        }
        public string LocaleKey
        {
            get { return "WorkorderService.Label.List"; }
        }
        public static Type ListRecordType
        {
            get { return typeof(ClientWorkorderListInfo); }
        }
        /// <summary>
        /// Passing Guid.Empty as the client ID makes the fetch fall through to the head office
        /// query.
        /// </summary>
        public static ClientWorkorderList GetListForHeadOffice(Guid headOfficeID)
        {
            return ((ClientWorkorderList)(DataPortal.Fetch(new Criteria(headOfficeID, Guid.Empty))));
        }
        public static ClientWorkorderList GetListForClient(Guid clientID)
        {
            return ((ClientWorkorderList)(DataPortal.Fetch(new Criteria(Guid.Empty, clientID))));
        }
        #endregion
        #region Criteria
        [Serializable()]
        private class Criteria
        {
            public Guid HeadOfficeID;
            public Guid ClientID;


            /// <summary>
            /// Both values travel through the DataPortal, which is why the class is serializable.
            /// </summary>
            public Criteria(Guid _HeadOfficeID, Guid _ClientID)
            {
                HeadOfficeID = _HeadOfficeID;
                ClientID = _ClientID;
            }
        }



        #endregion

        #region Data Access

        /// <summary>
        /// Chooses the client query when ClientID is set and otherwise the head office query, then
        /// maps every row into the collection, newest service number first.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                // Any non-empty ClientID wins; when it is empty the head office query runs with
                // whatever HeadOfficeID holds, including Guid.Empty.
                if (crit.ClientID != Guid.Empty)
                {
                    dr = DBUtil.GetReaderFromSQLString(@"SELECT
   AWORKORDERSERVICE.ASERVICENUMBER,
   AWORKORDERSERVICE.AINVOICENUMBER,
   AWORKORDERSERVICE.ASERVICEDATE,
   AWORKORDER.ACLOSED,
   AWORKORDER.ACUSTOMERREFERENCENUMBER,
   AWORKORDER.ACUSTOMERCONTACTNAME,
   ACLIENT.ANAME AS ACLIENTNAME,
   AHEADOFFICE.ANAME AS AHEADOFFICENAME,
   AWORKORDER.AID, AWORKORDER.ASUMMARY
FROM
   AWORKORDERSERVICE
   INNER JOIN AWORKORDER ON (AWORKORDERSERVICE.AWORKORDERID = AWORKORDER.AID)
   INNER JOIN ACLIENT ON (AWORKORDER.ACLIENTID = ACLIENT.AID)
   LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)
WHERE
   (AWORKORDER.AWORKORDERTYPE = 1) AND AWORKORDER.ACLIENTID=@ID
   ORDER BY AWORKORDERSERVICE.ASERVICENUMBER DESC ", crit.ClientID);
                }
                else
                {
                    dr = DBUtil.GetReaderFromSQLString(@"SELECT
   AWORKORDERSERVICE.ASERVICENUMBER,
   AWORKORDERSERVICE.AINVOICENUMBER,
   AWORKORDERSERVICE.ASERVICEDATE,
   AWORKORDER.ACLOSED,
   AWORKORDER.ACUSTOMERREFERENCENUMBER,
   AWORKORDER.ACUSTOMERCONTACTNAME,
   ACLIENT.ANAME AS ACLIENTNAME,
   AHEADOFFICE.ANAME AS AHEADOFFICENAME,
   AWORKORDER.AID, AWORKORDER.ASUMMARY
FROM
   AWORKORDERSERVICE
   INNER JOIN AWORKORDER ON (AWORKORDERSERVICE.AWORKORDERID = AWORKORDER.AID)
   INNER JOIN ACLIENT ON (AWORKORDER.ACLIENTID = ACLIENT.AID)
   LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)
WHERE
   (AWORKORDER.AWORKORDERTYPE = 1) AND ACLIENT.AHEADOFFICEID=@ID
   ORDER BY AWORKORDERSERVICE.ASERVICENUMBER DESC ", crit.HeadOfficeID);
                }

                //Load everything returned into the collection
                ClientWorkorderListInfo info;
                while (dr.Read())
                {
                    info = new ClientWorkorderListInfo();
                    // The cell value is the workorder ID and its text is the service number, with
                    // zero shown as an empty string, for example 87 shows as "87".
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("AID"), dr.GetInt32("ASERVICENUMBER") == 0 ? "" : dr.GetInt32("ASERVICENUMBER").ToString(), RootObjectTypes.Workorder);

                    info.mInvoice = dr.GetString("AINVOICENUMBER");
                    // The service date is converted by DBUtil.ToLocal before it is stored.
                    info.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("ASERVICEDATE"));
                    info.mClosed = dr.GetBoolean("ACLOSED");
                    info.mClientRef = dr.GetString("ACUSTOMERREFERENCENUMBER");
                    info.mClientContact = dr.GetString("ACUSTOMERCONTACTNAME");
                    info.mClient = dr.GetString("ACLIENTNAME");
                    info.mHeadOffice = dr.GetString("AHEADOFFICENAME");
                    info.mSummary = dr.GetString("ASUMMARY");
                    // Adding boxes a copy of the struct, so reusing the same info variable on the
                    // next pass does not alter rows already added.
                    InnerList.Add(info);
                }
            }
            finally
            {
                // The reader is closed in every case, including when a query or mapping throws.
                if (dr != null)
                    dr.Close();
            }
        }

        #endregion


    }

}
