/*
 * Loads client service requests into a read-only list of row structs for display in grids and
 * reports. Static factory methods pack a filter XML string, an ID list, a row cap, a head office
 * ID and a client ID into a private Criteria object and hand it to the CSLA DataPortal, which
 * calls DataPortal_Fetch. The fetch picks one of four queries by testing the ID list first, then
 * the client ID, then the head office ID, and otherwise builds a query from the grid criteria XML
 * with an optional TOP cap and a region filter. Each returned row becomes one
 * ClientServiceRequestListInfo whose cell items pair a display text with the ID of the linked
 * request, unit, workorder or region. Lookups by position, by request ID and by equality all scan
 * the loaded inner list.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Drawing;

using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class ClientServiceRequestList : ReadOnlyCollectionBase
    {

        #region Structure
        /// <summary>
        /// One read-only row of the list; every public property just returns an internal field that
        /// DataPortal_Fetch fills, and the attributes on each property describe how it is displayed
        /// and, where given, which SQL column it maps to.
        /// </summary>
        [Serializable()]
        public struct ClientServiceRequestListInfo
        {
            [Display(DisplayType.DateTime)]
            [SqlColumnName("aClientServiceRequest.aCreated")]
            public object LT_Common_Label_Created { get { return mCreated.DBValue; } }
            [Display(DisplayType.Text)]
            [SqlColumnName("aUser.aInitials")]
            public string LT_Common_Label_Creator { get { return mCreator; } }
            [SqlColumnName("aClientServiceRequest.aTitle", "aClientServiceRequest.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientServiceRequest)]
            public GridNameValueCellItem LT_O_ClientServiceRequest { get { return mTitle; } }
            [Display(DisplayType.Text)]
            [SqlColumnName("aClient.aName")]
            public string LT_O_Client { get { return mClient; } }
            [SqlColumnName("aHeadOffice.aName")]
            [Display(DisplayType.Text)]
            public string LT_O_HeadOffice { get { return mHeadOffice; } }
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            [SqlColumnName("AUNIT.ASERIAL", "ACLIENTSERVICEREQUEST.AUNITID")]
            public GridNameValueCellItem LT_Unit_Label_Serial { get { return mSerial; } }
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItem, CompareAs = CompareType.StringToInt32)]
            [SqlColumnName("aWorkorderService.aServiceNumber", "aWorkorderItem.aWorkorderID")]
            public GridNameValueCellItem LT_O_Workorder { get { return mWorkorder; } }
            [SqlColumnName("aClientServiceRequest.ACLIENTREF")]
            [Display(DisplayType.Text)]
            public string LT_ClientServiceRequest_Label_CustomerReferenceNumber { get { return mClientRef; } }
            /// <summary>
            /// Status and priority carry no SqlColumnName attribute, unlike most of the other
            /// columns here.
            /// </summary>
            [Display(DisplayType.ListClientServiceRequestStatus)]
            public ClientServiceRequestStatus LT_ClientServiceRequest_Label_Status { get { return mStatus; } }
            [Display(DisplayType.ListClientServiceRequestPriority, Color = true, ColorField = "FIXED")]
            public ClientServiceRequestPriority LT_ClientServiceRequest_Label_Priority { get { return mPriority; } }
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }
            [SqlColumnName("aClientServiceRequest.AREQUESTEDBY")]
            [Display(DisplayType.Text)]
            public string LT_ClientServiceRequest_Label_RequestedBy { get { return mRequestedBy; } }

            //Fields
            internal SmartDate mCreated;
            internal string mCreator;
            internal GridNameValueCellItem mTitle;
            internal string mClient;
            internal string mHeadOffice;
            internal GridNameValueCellItem mSerial;
            internal GridNameValueCellItem mWorkorder;
            internal string mClientRef;
            internal ClientServiceRequestStatus mStatus;
            internal ClientServiceRequestPriority mPriority;
            internal string mRequestedBy;
            internal GridNameValueCellItem mRegion;
            /// <summary>
            /// Two rows count as equal when their title cells hold the same request ID, whatever
            /// their other fields hold; Contains relies on this.
            /// </summary>
            public bool Equals(ClientServiceRequestListInfo obj)
            {
                return mTitle.Value.Equals(obj.mTitle.Value);
            }
        }




        #endregion

        #region Indexers

        /// <summary>
        /// Returns an unboxed copy of the struct, so changing the returned value does not change
        /// the row stored in the list.
        /// </summary>
        public ClientServiceRequestListInfo this[int Item]
        {
            get
            {
                return (ClientServiceRequestListInfo)List[Item];
            }
        }
        /// <summary>
        /// Linear scan that matches the request ID in each row's title cell and returns that row's
        /// title text; an ID not in the list yields "Missing: " followed by the ID rather than null
        /// or an exception.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (ClientServiceRequestListInfo obj in this.List)
                {
                    if (obj.mTitle.Value == ItemID)
                        return obj.mTitle.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }



        /// <summary>
        /// Linear scan using the struct's Equals, so a match needs only the same request ID, not
        /// identical field values.
        /// </summary>
        public bool Contains(ClientServiceRequestListInfo obj)
        {
            foreach (ClientServiceRequestListInfo o in this.List)
            {
                if (o.Equals(obj))
                    return true;
            }
            return false;
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Protected so callers go through the factory methods; an instance made here stays empty
        /// because only DataPortal_Fetch adds rows.
        /// </summary>
        protected ClientServiceRequestList()
        {
        }

        #endregion

        #region Factory Methods

        public static string ReportKey { get { return "ClientServiceRequestList"; } }
        /// <summary>
        /// Empty string, unlike ReportKey, which returns the list's name.
        /// </summary>
        public static string DetailedReportKey { get { return ""; } }




        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.ClientServiceRequest; }
        }
        public string LocaleKey
        {
            get { return "ClientServiceRequest.Label.List"; }
        }
        public static Type ListRecordType
        {
            get { return typeof(ClientServiceRequestListInfo); }
        }
        /// <summary>
        /// Names the property whose cell item carries the request ID, so a row's ID is read from
        /// its title cell; the detailed variant reuses the same field.
        /// </summary>
        public static string IDField { get { return "LT_O_ClientServiceRequest"; } }
        public static string IDFieldDetailed { get { return IDField; } }

        /// <summary>
        /// Passes the ID list straight through with no check on its count, unlike
        /// GetListFromIDList; a non-null list sends the fetch down the ID branch, where the filter
        /// XML and MaxRecords are not used.
        /// </summary>
        internal static ClientServiceRequestList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return ((ClientServiceRequestList)(DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords, Guid.Empty, Guid.Empty))));
        }
        /// <summary>
        /// A row cap of -1 means no TOP clause is added in the grid criteria branch.
        /// </summary>
        public static ClientServiceRequestList GetList(string xmlCriteria)
        {
            return ((ClientServiceRequestList)(DataPortal.Fetch(new Criteria(xmlCriteria, null, -1, Guid.Empty, Guid.Empty))));
        }
        /// <summary>
        /// When clientID is not empty the fetch takes the client branch, so in that case
        /// xmlCriteria and MaxRecords have no effect on the query.
        /// </summary>
        public static ClientServiceRequestList GetList(string xmlCriteria, int MaxRecords, Guid clientID)
        {
            return ((ClientServiceRequestList)(DataPortal.Fetch(new Criteria(xmlCriteria, null, MaxRecords, Guid.Empty, clientID))));
        }
        public static ClientServiceRequestList GetList(string xmlCriteria, int MaxRecords)
        {
            return ((ClientServiceRequestList)(DataPortal.Fetch(new Criteria(xmlCriteria, null, MaxRecords, Guid.Empty, Guid.Empty))));
        }
        /// <summary>
        /// Empty filter XML, no ID list and an empty client ID make the fetch take the head office
        /// branch.
        /// </summary>
        public static ClientServiceRequestList GetListForHeadOffice(Guid headOfficeID)
        {
            return ((ClientServiceRequestList)(DataPortal.Fetch(new Criteria("", null, -1, headOfficeID, Guid.Empty))));
        }
        public static ClientServiceRequestList GetListForClient(Guid clientID)
        {
            return ((ClientServiceRequestList)(DataPortal.Fetch(new Criteria("", null, -1, Guid.Empty, clientID))));
        }
        public static ClientServiceRequestList GetListFromIDList(List<Guid> IDList)
        {
            //This is called when a report has key criteria but no IDlist and we don't want any data returned ever
            if (IDList.Count == 0)
                return new ClientServiceRequestList();
            // Reached only with at least one ID, so the IN clause built in the fetch always has a
            // value inside its parentheses.
            return ((ClientServiceRequestList)(DataPortal.Fetch(new Criteria("", IDList, -1, Guid.Empty, Guid.Empty))));
        }

        /// <summary>
        /// Returns an empty list without calling the DataPortal or touching the database.
        /// </summary>
        public static ClientServiceRequestList GetEmptyList()
        {
            return new ClientServiceRequestList();
        }
        #endregion
        #region Criteria
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;
            public Guid HeadOfficeID;
            public Guid ClientID;

            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords, Guid _HeadOfficeID, Guid _ClientID)
            {
                CriteriaXML = _CriteriaXML;
                MaxRecords = _MaxRecords;
                HeadOfficeID = _HeadOfficeID;
                ClientID = _ClientID;
                IDList = _IDList;
            }
        }



        #endregion

        #region Data Access

        /// <summary>
        /// Picks a query from the criteria, runs it through DBUtil, then maps every row into a
        /// ClientServiceRequestListInfo; the four queries select the same columns and joins and
        /// differ only in their WHERE and ORDER BY parts and whether a row cap applies.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                string sql = "";

                // The branches are tested in order, so a non-null ID list wins over a client ID,
                // and a client ID wins over a head office ID.
                if (crit.IDList != null)
                {
                    //Add select statement
                    StringBuilder sbwhere = new StringBuilder();
                    // Builds an IN list of quoted, braced, upper-case GUID strings, for example
                    // two IDs give "in ('{A...}','{B...}')" once the trailing comma is trimmed and
                    // the closing parenthesis added.
                    sbwhere.Append(" WHERE ACLIENTSERVICEREQUEST.aID in (");
                    foreach (Guid g in crit.IDList)
                    {
                        sbwhere.Append("'");
                        //Add the curly brackets always
                        sbwhere.Append("{");
                        sbwhere.Append(g.ToString().ToUpperInvariant());
                        sbwhere.Append("}");
                        sbwhere.Append("',");
                    }
                    //remove last comma
                    sbwhere.Length = sbwhere.Length - 1;
                    sbwhere.Append(") ");
                    sql = @"SELECT
   ACLIENTSERVICEREQUEST.*,
   AUNIT.ASERIAL,
                            AUNIT.ADESCRIPTION AS AUNITDESCRIPTION,
   AUNITMODEL.ANAME AS AUNITMODELNAME,
                            aUnitModel.aModelNumber,
   AVENDOR.ANAME AS AUNITVENDORNAME,
   AUSER.AFIRSTNAME,
   AUSER.ALASTNAME,
   AUSER.AINITIALS,
   AUSER.AEMPLOYEENUMBER,
   ACLIENT.ANAME AS ACLIENTNAME,
                            ACLIENT.aRegionID,
aRegion.aName AS aRegionName,
                            AHEADOFFICE.ANAME AS AHEADOFFICENAME,
   AWORKORDERSERVICE.ASERVICENUMBER,
                            AWORKORDERITEM.AWORKORDERID
FROM
   ACLIENTSERVICEREQUEST

   INNER JOIN AUSER ON (ACLIENTSERVICEREQUEST.ACREATOR = AUSER.AID)
   INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID)
LEFT OUTER JOIN aRegion ON aClient.aRegionID = aRegion.aID
                            
   LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)
   LEFT OUTER JOIN AUNIT ON (ACLIENTSERVICEREQUEST.AUNITID = AUNIT.AID)        
   LEFT OUTER JOIN AWORKORDERITEM ON (ACLIENTSERVICEREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID)
   LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID)
   LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID = AUNITMODEL.AID)
   LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID = AVENDOR.AID) " +

       sbwhere.ToString() + "ORDER BY ACLIENTSERVICEREQUEST.ACREATED DESC ";
                    // The ID list is written into the SQL text itself, so this call passes no
                    // parameter value.
                    dr = DBUtil.GetReaderFromSQLString(sql);
                }
                else if (crit.ClientID != Guid.Empty)
                {
                    sql = @"SELECT
   ACLIENTSERVICEREQUEST.*,
   AUNIT.ASERIAL,
                            AUNIT.ADESCRIPTION AS AUNITDESCRIPTION,
   AUNITMODEL.ANAME AS AUNITMODELNAME,
                            aUnitModel.aModelNumber,
   AVENDOR.ANAME AS AUNITVENDORNAME,
   AUSER.AFIRSTNAME,
   AUSER.ALASTNAME,
   AUSER.AINITIALS,
   AUSER.AEMPLOYEENUMBER,
   ACLIENT.ANAME AS ACLIENTNAME,
                            ACLIENT.aRegionID,
aRegion.aName AS aRegionName,
                            AHEADOFFICE.ANAME AS AHEADOFFICENAME,
   AWORKORDERSERVICE.ASERVICENUMBER,
                            AWORKORDERITEM.AWORKORDERID
FROM
   ACLIENTSERVICEREQUEST

   INNER JOIN AUSER ON (ACLIENTSERVICEREQUEST.ACREATOR = AUSER.AID)
   INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID)
LEFT OUTER JOIN aRegion ON aClient.aRegionID = aRegion.aID
                            
   LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)
   LEFT OUTER JOIN AUNIT ON (ACLIENTSERVICEREQUEST.AUNITID = AUNIT.AID)        
   LEFT OUTER JOIN AWORKORDERITEM ON (ACLIENTSERVICEREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID)
   LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID)
   LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID = AUNITMODEL.AID)
   LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID = AVENDOR.AID)
WHERE ACLIENTSERVICEREQUEST.ACLIENTID=@ID ORDER BY ACLIENTSERVICEREQUEST.ACREATED DESC ";
                    // The client ID is passed as the value for the @ID placeholder in the WHERE
                    // clause.
                    dr = DBUtil.GetReaderFromSQLString(sql, crit.ClientID);
                }
                else if (crit.HeadOfficeID != Guid.Empty)
                {
                    // This branch is the only one that sorts by client name first, then newest
                    // request first within each client.
                    sql = @"SELECT
   ACLIENTSERVICEREQUEST.*,
   AUNIT.ASERIAL,
                            AUNIT.ADESCRIPTION AS AUNITDESCRIPTION,
   AUNITMODEL.ANAME AS AUNITMODELNAME,
                            aUnitModel.aModelNumber,
   AVENDOR.ANAME AS AUNITVENDORNAME,
   AUSER.AFIRSTNAME,
   AUSER.ALASTNAME,
   AUSER.AINITIALS,
   AUSER.AEMPLOYEENUMBER,
   ACLIENT.ANAME AS ACLIENTNAME,
                            ACLIENT.aRegionID,
aRegion.aName AS aRegionName,
                            AHEADOFFICE.ANAME AS AHEADOFFICENAME,
   AWORKORDERSERVICE.ASERVICENUMBER,
                            AWORKORDERITEM.AWORKORDERID
FROM
   ACLIENTSERVICEREQUEST

   INNER JOIN AUSER ON (ACLIENTSERVICEREQUEST.ACREATOR = AUSER.AID)
   INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID)
LEFT OUTER JOIN aRegion ON aClient.aRegionID = aRegion.aID
                            
   LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)
   LEFT OUTER JOIN AUNIT ON (ACLIENTSERVICEREQUEST.AUNITID = AUNIT.AID)        
   LEFT OUTER JOIN AWORKORDERITEM ON (ACLIENTSERVICEREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID)
   LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID)
   LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID = AUNITMODEL.AID)
   LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID = AVENDOR.AID)
WHERE ACLIENT.AHEADOFFICEID=@ID ORDER BY ACLIENT.ANAME, ACLIENTSERVICEREQUEST.ACREATED DESC ";
                    dr = DBUtil.GetReaderFromSQLString(sql, crit.HeadOfficeID);
                }
                else
                {
                    // The ~MAXRECS~ token is a placeholder replaced below; the WHERE and ORDER BY
                    // parts are produced from the criteria XML by AyaBizUtils.
                    sql = @"SELECT ~MAXRECS~
   ACLIENTSERVICEREQUEST.*,
   AUNIT.ASERIAL,
                            AUNIT.ADESCRIPTION AS AUNITDESCRIPTION,
   AUNITMODEL.ANAME AS AUNITMODELNAME,
                            aUnitModel.aModelNumber,
   AVENDOR.ANAME AS AUNITVENDORNAME,
   AUSER.AFIRSTNAME,
   AUSER.ALASTNAME,
   AUSER.AINITIALS,
   AUSER.AEMPLOYEENUMBER,
   ACLIENT.ANAME AS ACLIENTNAME,
                            ACLIENT.aRegionID,
aRegion.aName AS aRegionName,
                            AHEADOFFICE.ANAME AS AHEADOFFICENAME,
   AWORKORDERSERVICE.ASERVICENUMBER,
                            AWORKORDERITEM.AWORKORDERID
FROM
   ACLIENTSERVICEREQUEST

   INNER JOIN AUSER ON (ACLIENTSERVICEREQUEST.ACREATOR = AUSER.AID)
   INNER JOIN ACLIENT ON (ACLIENTSERVICEREQUEST.ACLIENTID = ACLIENT.AID)
LEFT OUTER JOIN aRegion ON aClient.aRegionID = aRegion.aID
                            
   LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID = AHEADOFFICE.AID)
   LEFT OUTER JOIN AUNIT ON (ACLIENTSERVICEREQUEST.AUNITID = AUNIT.AID)        
   LEFT OUTER JOIN AWORKORDERITEM ON (ACLIENTSERVICEREQUEST.AWORKORDERITEMID = AWORKORDERITEM.AID)
   LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID = AWORKORDERSERVICE.AWORKORDERID)
   LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID = AUNITMODEL.AID)
   LEFT OUTER JOIN AVENDOR ON (AUNITMODEL.AVENDORID = AVENDOR.AID) " +
             AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true)
             + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
                    // A cap above zero becomes a TOP clause, for example 50 gives "SELECT TOP 50";
                    // zero or -1 removes the token and returns every matching row.
                    if (crit.MaxRecords > 0)
                        sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    else
                        sql = sql.Replace("~MAXRECS~", "");
                    // Only this branch applies the region filter, keyed on the aClient table; the
                    // ID, client and head office branches do not call it.
                    sql = DBUtil.AddRegionFilter(sql, "aClient", "");
                    dr = DBUtil.GetReaderFromSQLString(sql);
                }


                //Instantiate any referenced types here so they are loaded and localization is activated

                LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Accepted");
                // Each lookup's return value is discarded; only the calls themselves matter here.
                LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Declined");
                LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Open");
                LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestStatus.Closed");
                LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.NotUrgent");
                LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.ASAP");
                LocalizedTextTable.GetLocalizedTextDirect("ClientServiceRequestPriority.Emergency");

                //Load everything returned into the collection
                while (dr.Read())
                {
                    // A new struct per row, and InnerList.Add below boxes a copy, so each list
                    // entry is independent.
                    ClientServiceRequestListInfo info = new ClientServiceRequestListInfo();
                    // The stored created date is converted by DBUtil.ToLocal before it is kept.
                    info.mCreated = DBUtil.ToLocal(dr.GetSmartDate("ACREATED"));
                    info.mCreator = dr.GetString("AINITIALS");
                    //Click id field

                    info.mTitle = new GridNameValueCellItem(dr.GetGuid("AID"),
                        dr.GetString("ATITLE"), RootObjectTypes.ClientServiceRequest);

                    info.mClient = dr.GetString("ACLIENTNAME");

                    // The region comes from the client's region, joined with a left outer join, so
                    // a client with no region still produces a row.
                    info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"),
                        dr.GetString("aRegionName"), RootObjectTypes.Region);

                    info.mHeadOffice = dr.GetString("AHEADOFFICENAME");
                    // The unit cell keeps the unit ID as its value, and its text is built from the
                    // model number, model name, vendor name, serial and description in the format
                    // chosen by the global unit name setting.
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("AUNITID"),
                        Unit.UnitNameFormatter(
                        dr.GetString("AMODELNUMBER"),
                        dr.GetString("AUNITMODELNAME"),
                        dr.GetString("AUNITVENDORNAME"),
                        dr.GetString("ASERIAL"),
                        dr.GetString("AUNITDESCRIPTION"),
                        AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat),
                        RootObjectTypes.Unit);

                    // The cell value is the workorder ID while the text is the service number, and
                    // a service number of zero is shown as an empty string rather than "0", for
                    // example 1042 shows as "1042".
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("AWORKORDERID"),
                        dr.GetInt32("ASERVICENUMBER") == 0 ? "" : dr.GetInt32("ASERVICENUMBER").ToString(),
                        RootObjectTypes.Workorder);
                    info.mClientRef = dr.GetString("ACLIENTREF");
                    info.mRequestedBy = dr.GetString("AREQUESTEDBY");
                    // Status and priority are stored as small integers and cast straight to their
                    // enums with no range check.
                    info.mStatus = (ClientServiceRequestStatus)dr.GetInt16("ASTATUS");
                    info.mPriority = (ClientServiceRequestPriority)dr.GetInt16("APRIORITY");
                    InnerList.Add(info);
                }
            }
            finally
            {
                // The reader is closed even when a query or a row mapping throws, so a failed
                // fetch does not leave the reader open.
                if (dr != null)
                    dr.Close();
            }
        }

        #endregion

    }

}
