/*
 * Loads preventive-maintenance work order rows, one per work order item joined to its client,
 * unit, status and custom fields, into a read-only list that a grid or report can bind to. Each
 * static factory packs its arguments into a private Criteria object and passes it to
 * DataPortal.Fetch, which runs DataPortal_Fetch. That method fills a WorkorderPMCustomListInfo
 * struct from each row and adds it to the list. The WHERE clause comes from one of two sources. If
 * Criteria.IDList is set, it filters on those work order item IDs. Otherwise it uses the grid
 * column criteria and sort order parsed from the XML string.
 */
using System;
using System.Collections;
using CSLA;
using CSLA.Data;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Custom PM list with custom fields but no details
    /// (Well, kind of a detail, the unit service type but that is just an extension of unit)
    /// </summary>
    [Serializable()]
    public class WorkorderPMCustomList : ReadOnlyCollectionBase
    {
        #region Business Properties and Methods

        /// <summary>
        /// Set once in the constructor from the current user's language, so each list instance is
        /// bound to the language active when it was created.
        /// </summary>
        private RelativeTimeFormatter rtfm;

        /// <summary>
        /// Constructor
        /// </summary>
        protected WorkorderPMCustomList()
        {
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }

        /// <summary>
        /// Get item by index
        /// </summary>
        /// <param name="Item">The item's index</param>
        /// <returns></returns>
        public WorkorderPMCustomListInfo this[Int32 Item]
        {
            // Positional access simply unboxes the stored struct. The caller gets a copy, so
            // changing it does not change the list.
            get { return (WorkorderPMCustomListInfo)List[Item]; }
        }



        /// <summary>
        /// Get details for this item by ID
        /// </summary>
        /// <param name="ItemID">The item's ID</param>
        /// <returns></returns>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (WorkorderPMCustomListInfo obj in List)
                {
                    // mWorkorder is keyed by the work order ID, not the work order item ID, and
                    // its Display holds the PM number. Passing a work order ID therefore returns
                    // that PM number as text. The first matching row wins, even if the work order
                    // has several item rows.
                    if (obj.mWorkorder.Value.Equals(ItemID))
                        return obj.mWorkorder.Display;
                }
                // On no match this returns a placeholder string instead of null or throwing. For
                // example, an unknown ID yields "Missing: " followed by that Guid.
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Does this grid contain this object? (December 17, 2011 3.0.3722 .Net 2.0)
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public bool Contains(WorkorderPMCustomListInfo obj)
        {
            // Linear scan over the rows. Because the argument is typed as
            // WorkorderPMCustomListInfo, item.Equals binds to the struct's typed Equals, so the
            // match is on work order item ID alone.
            foreach (WorkorderPMCustomListInfo item in List)
            {
                if (item.Equals(obj))
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Report stuff
        /// </summary>
        /// <returns></returns>
        public static string ReportKey
        {
            get
            {
                // Constant key that identifies this list type to the reporting code.
                return "WorkorderPMCustomList";
            }
        }

        public static string DetailedReportKey
        {
            get
            {
                return "";
            }
        }

        /// <summary>
        /// These static descriptors let other code treat the list generically: the root object type
        /// it belongs to, and the struct type that each record has.
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.WorkorderPreventiveMaintenance; }
        }

        public static System.Type ListRecordType
        {
            get { return typeof(WorkorderPMCustomListInfo); }
        }

        public string LocaleKey
        {
            get { return "WorkorderItem.Label.CustomFields"; }
        }

        /// <summary>
        /// Names the struct's hidden LT_WorkorderItem_Label_ID property. This makes the work order
        /// item ID the row key, the same ID the IN-list filter in DataPortal_Fetch uses.
        /// </summary>
        public static string IDField
        {
            get { return "LT_WorkorderItem_Label_ID"; }
        }

        public static string IDFieldDetailed
        {
            // Defers to WorkorderPMList so both lists report the same detailed ID field.
            get { return WorkorderPMList.IDFieldDetailed; }
        }

        #endregion

        #region Business Methods

        /// <summary>
        /// For use with GLOBALSEARCH, pass in a list of IDs and maximum number of records to retrieve with this object
        /// </summary>
        /// <param name="Filter"></param>
        /// <param name="MaxRecords"></param>
        /// <param name="IDList"></param>
        /// <returns></returns>
        internal static WorkorderPMCustomList Get(string Filter, Int32 MaxRecords, List<Guid> IDList)
        {
            // With a non-null IDList the fetch takes the ID branch, and Filter, stored as
            // CriteriaXML, is not read. It only shapes the query if IDList is null. MaxRecords
            // above zero limits the result with TOP n.
            return (WorkorderPMCustomList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// Get list using XmlDocument for column settings and person ID for report
        /// Max records to return if 0 is all records
        /// </summary>
        /// <param name="xmlCriteria"></param>
        /// <returns></returns>
        public static WorkorderPMCustomList GetList(string xmlCriteria)
        {
            // MaxRecords of -1 fails the greater-than-zero test in the fetch, so no TOP clause is
            // added. The null IDList sends the fetch down the grid-criteria branch.
            return (WorkorderPMCustomList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }


        /// <summary>
        /// used for list form to fetch the single details record using the lightweight list object
        /// </summary>
        /// <param name="WorkorderItemID"></param>
        /// <returns></returns>
        public static WorkorderPMCustomList GetListForSingleItem(Guid WorkorderItemID)
        {
            // Wraps the single work order item ID in a one-element list. GetListFromIDList then
            // always goes to the database, and the result holds that item's row, or no rows if it
            // is not a PM item.
            List<Guid> l = new List<Guid>();
            l.Add(WorkorderItemID);
            return WorkorderPMCustomList.GetListFromIDList(l);
        }


        /// <summary>
        /// Get a list record from an ID list (Export)
        /// </summary>
        /// <param name="IDList"></param>
        /// <returns></returns>
        public static WorkorderPMCustomList GetListFromIDList(List<Guid> IDList)
        {
            // An empty ID list returns an empty collection with no database round trip. The fetch
            // therefore never receives an empty ID list from this factory.
            if (IDList.Count == 0)
                return new WorkorderPMCustomList();
            else
                return (WorkorderPMCustomList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        /// <summary>
        /// constructor for empty list
        /// </summary>

        public static WorkorderPMCustomList GetEmptyList()
        {
            // Builds the list locally with no fetch. Its only state is the formatter set in the
            // constructor.
            return new WorkorderPMCustomList();
        }

        /// <summary>
        /// Runs where DataPortal executes the fetch. It builds one SQL statement from the Criteria,
        /// reads every returned row into a struct, and appends each to InnerList. It also works
        /// when the collection already holds rows, because it only appends.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {

            // The parameter shadows the nested Criteria type's name, so the cast uses the type
            // while the argument keeps the name Criteria.
            Criteria crit = (Criteria)Criteria;

            DateTime dtNow = DBUtil.CurrentWorkingDateTime;

            // The INNER JOIN to aWorkorderPreventiveMaintenance keeps only work orders that have a
            // PM record. Every other join is LEFT OUTER, so a missing client, unit or status gives
            // nulls instead of dropping the row. Joining to AWORKORDERITEM yields one row per
            // item, so a work order with three items gives three rows. The statement already ends
            // in a WHERE on aWorkorderType = 2, so every filter appended later must begin with
            // AND.
            string sql = "SELECT ~MAXRECS~ ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aWorkorder.aInternalReferenceNumber,  aWorkorder.aCustomerReferenceNumber,  aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName,  aRegion.aID AS aRegionID, aWorkorder.aOnsite,  aWorkorder.aClosed, aWorkorder.aServiceCompleted,  aWorkorder.aCustomerContactName,  aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID,  aWorkorder.aFromQuoteID, ACLIENT.aDispatchZoneID,  aDispatchZone.aName AS aDispatchZoneName,  ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID,  aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID,  AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB, AWORKORDERITEM.aUnitID,  aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber,  aUnitModelVendor.aName AS aUnitVendorName,  aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID,  aUnitServiceType.aName AS aWIUnitServiceTypeName,  AWORKORDERITEM.aTechNotes, AWORKORDERITEM.aWarrantyService,  AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderPreventiveMaintenance.aCreated,  aWorkorderPreventiveMaintenance.aStopGeneratingDate,  aWorkorderPreventiveMaintenance.aDayOfTheWeek,  aWorkorderPreventiveMaintenance.AACTIVE,  aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber,  aWorkorderPreventiveMaintenance.aNextServiceDate,  aWorkorderPreventiveMaintenance.aGenerateSpan,  aWorkorderPreventiveMaintenance.aGenerateSpanUnit,  aWorkorderPreventiveMaintenance.aThresholdSpan,  aWorkorderPreventiveMaintenance.aThresholdSpanUnit,  aWorkorderStatus.aName AS aWorkorderStatusName,  aWorkorderStatus.AARGB, aWorkorderPreventiveMaintenance.aWorkorderID,  AWORKORDERITEM.aCustom1,  AWORKORDERITEM.aCustom3, AWORKORDERITEM.aCustom2,  AWORKORDERITEM.aCustom4,  AWORKORDERITEM.aCustom5, AWORKORDERITEM.aCustom6,  AWORKORDERITEM.aCustom7, AWORKORDERITEM.aCustom9,  AWORKORDERITEM.aCustom8,  AWORKORDERITEM.aCustom0 FROM  AWORKORDER  LEFT OUTER JOIN AWORKORDERITEM  ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)  LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON (AWORKORDERITEM.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID)  LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)  LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID)  LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID)  LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)  LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)  LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)  LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)  LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)  LEFT OUTER JOIN APROJECT ON (AWORKORDER.APROJECTID=APROJECT.AID)  INNER JOIN aWorkorderPreventiveMaintenance ON (aWorkorderPreventiveMaintenance.AWORKORDERID=AWORKORDER.AID)  LEFT OUTER JOIN aWorkorderStatus ON (aWorkorderStatus.aID = aWorkorderPreventiveMaintenance.aWorkorderStatusID)  LEFT OUTER JOIN ACLIENT  ON (AWORKORDER.ACLIENTID=ACLIENT.AID)  LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)  LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)  LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) WHERE (aWorkorder.aWorkorderType = 2) ";


            // The ~MAXRECS~ placeholder sits right after SELECT. With MaxRecords 50 the query
            // starts "SELECT TOP 50 ACLIENT.aName ...". With 0 or -1 the placeholder is removed
            // and every matching row is returned.
            if (crit.MaxRecords > 0)
                sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                sql = sql.Replace("~MAXRECS~", "");

            //Just fetch one item
            //dynamic where clause stuff goes in the SQL
            //The grid where clause construction will need the SQL prepared and then
            //an " and XXXXX " can be appended to it since there will always be at least one where clauses
            string sqlOrderBy = " aWorkorder.aID ";

            // Exactly one of the two branches below assigns the command. In the ID branch the
            // order is fixed to the work order ID. In the grid branch, GetGridColumnCriteria and
            // GetGridSortOrderColumns build the extra WHERE terms and the sort from the XML, and
            // only this branch goes through DBUtil.AddRegionFilter.
            GARRATO.Data.DBCommandWrapper dbcomm = null;
            if (crit.IDList != null)
            {

                //This query uses the static sql as is except swaps the order by to aID since there will never be more than one JOB here
                StringBuilder swhere = new StringBuilder();
                // Each Guid is written in upper case, wrapped in braces and single quotes,
                // followed by a comma. Two IDs give " AND (aWorkorderItem.aID in
                // ('{AAAA...}','{BBBB...}')) ".
                swhere.Append(" AND (aWorkorderItem.aID in (");
                foreach (Guid id in crit.IDList)
                {
                    swhere.Append("'");
                    swhere.Append("{");
                    swhere.Append(id.ToString().ToUpperInvariant());
                    swhere.Append("}");
                    swhere.Append("',");
                }
                // Drops the comma left after the last quoted ID so the closing parentheses follow
                // the final value directly.
                swhere.Length--;
                swhere.Append(")) ");
                // The IN-list fragment goes between the base SELECT, which already has its WHERE,
                // and the ORDER BY. Placing it after ORDER BY would produce invalid SQL.
                dbcomm = DBUtil.DB.GetSqlStringCommandWrapper(sql + swhere.ToString() + " ORDER BY " + sqlOrderBy);
            }
            else
            {
                //Tack on the gridcolumn WHERE criteria from the XML that's passed to the DAL
                dbcomm = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(sql + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
            }

            // Declared outside the try so the finally block can close the reader even when
            // ExecuteReader or a field read throws.
            SafeDataReader dr = null;
            try
            {
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbcomm));
                while (dr.Read())
                {
                    // WorkorderPMCustomListInfo is a struct, so InnerList.Add at the end stores a
                    // boxed copy. Every field has to be set on this local before that Add.
                    var item = new WorkorderPMCustomListInfo();

                    item.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // The cell's value is the work order ID but its display text is the PM number
                    // converted to a string. This pairing is what the Guid indexer relies on when
                    // it matches on Value and returns Display.
                    item.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aPreventiveMaintenanceNumber").ToString(), RootObjectTypes.Workorder);
                    // All three PM dates, and the request date further down, are read as SmartDate
                    // and passed through DBUtil.ToLocal before being stored.
                    item.mStopGeneratingDate = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate"));
                    item.mNextServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate"));
                    item.mCreatedDate = DBUtil.ToLocal(dr.GetSmartDate("aCreated"));
                    // The day of week and both span units are stored as small integers and cast
                    // straight to their enums. Any number the database holds is accepted even if
                    // it has no named enum member.
                    item.mDayOfTheWeek = (AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek");
                    item.mActive = dr.GetBoolean("AACTIVE");
                    // Each span count is paired with its own unit field two lines down. Read them
                    // together: a GenerateSpan of 3 only has meaning with its GenerateSpanUnit.
                    item.mGenerateSpan = dr.GetInt32("aGenerateSpan");
                    item.mThresholdSpan = dr.GetInt32("aThresholdSpan");
                    item.mGenerateSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aGenerateSpanUnit");
                    item.mThresholdSpanUnit = (AyaUnitsOfTime)dr.GetInt16("aThresholdSpanUnit");
                    // Each GridNameValueCellItem pairs an ID, display text and RootObjectTypes
                    // value, so the grid can show the name and open the matching object.
                    item.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    item.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    item.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    item.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
                    item.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
                    item.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                    item.mCustomerContactName = dr.GetString("aCustomerContactName");
                    item.mSummary = dr.GetString("aSummary");
                    item.mOnsite = dr.GetBoolean("aOnsite");
                    item.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
                    item.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
                    item.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    item.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    item.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    item.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    item.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    item.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    item.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    // Kept as a raw integer. The status column's Display attribute names
                    // WorkorderItemStatusARGB as its ColorField, so this value tints that cell.
                    item.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");

                    // The display text is built by Unit.UnitNameFormatter from the model number,
                    // model name, vendor, serial and description. It follows the global
                    // DefaultUnitNameDisplayFormat, so changing that setting changes how this
                    // column reads.
                    item.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"),
                        Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"),
                        dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    // Keyed by the unit's model ID, with the model number appended to the text
                    // produced for the model name.
                    item.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    item.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    item.mWarrantyService = dr.GetBoolean("aWarrantyService");

                    // Custom fields are read by column name, so the mixed order of aCustom0 to
                    // aCustom9 in the SELECT list does not matter.
                    item.mCustom0 = dr.GetString("aCustom0");
                    item.mCustom1 = dr.GetString("aCustom1");
                    item.mCustom2 = dr.GetString("aCustom2");
                    item.mCustom3 = dr.GetString("aCustom3");
                    item.mCustom4 = dr.GetString("aCustom4");
                    item.mCustom5 = dr.GetString("aCustom5");
                    item.mCustom6 = dr.GetString("aCustom6");
                    item.mCustom7 = dr.GetString("aCustom7");
                    item.mCustom8 = dr.GetString("aCustom8");
                    item.mCustom9 = dr.GetString("aCustom9");
                    // InnerList is the underlying storage of the read-only base collection. Adding
                    // through it bypasses the public read-only surface, which is why only the
                    // fetch fills the list.
                    InnerList.Add(item);
                }
            }
            finally
            {
                // Runs on success and on failure. The null check covers an exception thrown before
                // the reader was created.
                if (dr != null) dr.Close();
            }
        }
        #endregion

        #region Workorder list item struct object

        /// <summary>
        /// One immutable row. Internal fields are set only by DataPortal_Fetch, and each public
        /// property returns one field. The Display attribute controls how the grid shows a column.
        /// SqlColumnName gives the SQL columns the grid criteria code uses for that column, with a
        /// second argument for the ID column of button cells.
        /// </summary>
        [Serializable()]
        public struct WorkorderPMCustomListInfo
        {
            /// <summary>
            /// Holds the same Guid as mWorkorder.Value but exposes it as a hidden column of its
            /// own.
            /// </summary>
            internal Guid mWorkorderID;

            [Display(DisplayType.Hidden)]
            public Guid LT_Workorder_Label_ID
            {
                get { return mWorkorderID; }
            }
            internal GridNameValueCellItem mWorkorder;


            /// <summary>
            /// The display text is the PM number turned into a string, and the CompareAs setting on
            /// this column relates to that string holding a number.
            /// </summary>
            [SqlColumnName("aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber", "aWorkorder.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderPreventiveMaintenance, CompareAs = CompareType.StringToInt32)]
            public GridNameValueCellItem LT_O_WorkorderPreventiveMaintenance
            {
                get { return mWorkorder; }
            }

            internal GridNameValueCellItem mClient;

            [SqlColumnName("aClient.aName", "aClient.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client
            {
                get { return mClient; }
            }

            internal GridNameValueCellItem mProject;

            [SqlColumnName("aProject.aName", "aProject.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            public GridNameValueCellItem LT_O_Project
            {
                get { return mProject; }
            }

            internal GridNameValueCellItem mRegion;

            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region
            {
                get { return mRegion; }
            }

            internal GridNameValueCellItem mCategory;

            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            public GridNameValueCellItem LT_O_WorkorderCategory
            {
                get { return mCategory; }
            }


            internal string mInternalReferenceNumber;

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_InternalReferenceNumber
            {
                get { return mInternalReferenceNumber; }
            }


            internal string mCustomerReferenceNumber;

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerReferenceNumber
            {
                get { return mCustomerReferenceNumber; }
            }



            internal string mCustomerContactName;

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_CustomerContactName
            {
                get { return mCustomerContactName; }
            }


            internal string mSummary;

            [Display(DisplayType.Text)]
            public string LT_Workorder_Label_Summary
            {
                get { return mSummary; }
            }


            internal bool mOnsite;

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite
            {
                get { return mOnsite; }
            }


            internal bool mServiceCompleted;

            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted
            {
                get { return mServiceCompleted; }
            }

            internal GridNameValueCellItem mClientGroup;

            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            public GridNameValueCellItem LT_O_ClientGroup
            {
                get { return mClientGroup; }
            }

            internal GridNameValueCellItem mDispatchZone;

            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            public GridNameValueCellItem LT_O_DispatchZone
            {
                get { return mDispatchZone; }
            }

            internal CSLA.SmartDate mStopGeneratingDate;

            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_StopGeneratingDate
            {
                // Returns SmartDate.DBValue as object, so an empty date reaches the grid as a
                // database null instead of a placeholder date. The other date properties follow
                // the same pattern.
                get { return mStopGeneratingDate.DBValue; }
            }

            internal CSLA.SmartDate mNextServiceDate;

            [Display(DisplayType.DateTime)]
            public object LT_WorkorderPreventiveMaintenance_Label_NextServiceDate
            {
                get { return mNextServiceDate.DBValue; }
            }

            internal CSLA.SmartDate mCreatedDate;

            [SqlColumnName("aWorkorderPreventiveMaintenance.aCreated")]
            [Display(DisplayType.DateTime)]
            public object LT_Common_Label_Created
            {
                get { return mCreatedDate.DBValue; }
            }

            internal AyaDayOfWeek mDayOfTheWeek;

            [Display(DisplayType.ListAyaDayOfWeek)]
            public AyaDayOfWeek LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek
            {
                get { return mDayOfTheWeek; }
            }

            internal bool mActive;

            [SqlColumnName("aWorkorderPreventiveMaintenance.AACTIVE")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Common_Label_Active
            {
                get { return mActive; }
            }

            internal int mGenerateSpan;

            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_GenerateSpan
            {
                get { return mGenerateSpan; }
            }

            internal int mThresholdSpan;

            [Display(DisplayType.WholeNumber)]
            public int LT_WorkorderPreventiveMaintenance_Label_ThresholdSpan
            {
                get { return mThresholdSpan; }
            }

            internal AyaUnitsOfTime mGenerateSpanUnit;

            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit
            {
                get { return mGenerateSpanUnit; }
            }

            internal AyaUnitsOfTime mThresholdSpanUnit;

            [Display(DisplayType.ListAyaUnitsOfTime)]
            public AyaUnitsOfTime LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit
            {
                get { return mThresholdSpanUnit; }
            }

            internal Guid mWorkorderItemID;

            [Display(DisplayType.Hidden)]
            public Guid LT_WorkorderItem_Label_ID
            {
                get { return mWorkorderItemID; }
            }

            internal string mWorkorderItemSummary;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Summary
            {
                get { return mWorkorderItemSummary; }
            }

            internal GridNameValueCellItem mWorkorderItemType;

            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID
            {
                get { return mWorkorderItemType; }
            }

            internal CSLA.SmartDate mRequestDate;

            [Display(DisplayType.DateTime)]
            public object LT_WorkorderItem_Label_RequestDate
            {
                get { return mRequestDate.DBValue; }
            }

            internal GridNameValueCellItem mPriority;

            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID
            {
                get { return mPriority; }
            }

            internal GridNameValueCellItem mWorkorderItemStatus;

            /// <summary>
            /// Color and ColorField tie this cell's colour to the WorkorderItemStatusARGB property
            /// below, so renaming either side breaks the link.
            /// </summary>
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID
            {
                get { return mWorkorderItemStatus; }
            }

            internal int mWorkorderItemStatusARGB;

            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB
            {
                get { return mWorkorderItemStatusARGB; }
            }


            internal GridNameValueCellItem mSerial;

            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial
            {
                get { return mSerial; }
            }

            internal GridNameValueCellItem mUnitModel;

            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel
            {
                get { return mUnitModel; }
            }

            internal GridNameValueCellItem mWorkorderItemUnitServiceType;

            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
            public GridNameValueCellItem LT_O_UnitServiceType
            {
                get { return mWorkorderItemUnitServiceType; }
            }

            internal bool mWarrantyService;

            [Display(DisplayType.TrueFalse)]
            public bool LT_WorkorderItem_Label_WarrantyService
            {
                get { return mWarrantyService; }
            }

            internal string mCustom1;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom1
            {
                get { return mCustom1; }
            }

            internal string mCustom2;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom2
            {
                get { return mCustom2; }
            }

            internal string mCustom3;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom3
            {
                get { return mCustom3; }
            }

            internal string mCustom4;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom4
            {
                get { return mCustom4; }
            }

            internal string mCustom5;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom5
            {
                get { return mCustom5; }
            }

            internal string mCustom6;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom6
            {
                get { return mCustom6; }
            }

            internal string mCustom7;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom7
            {
                get { return mCustom7; }
            }

            internal string mCustom8;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom8
            {
                get { return mCustom8; }
            }

            internal string mCustom9;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom9
            {
                get { return mCustom9; }
            }

            internal string mCustom0;

            [Display(DisplayType.Text)]
            public string LT_WorkorderItem_Label_Custom0
            {
                get { return mCustom0; }
            }



            /// <summary>
            /// Used by BindingList Find method (December 20, 2011 3.0.3722 .Net 2.0)
            /// </summary>
            /// <param name="obj"></param>
            /// <returns></returns>
            public bool Equals(WorkorderPMCustomListInfo obj)
            {
                // Equality looks only at the work order item ID. Two rows with different PM or
                // client data but the same item count as equal, and Contains depends on this.
                return (mWorkorderItemID.Equals(obj.mWorkorderItemID));
            }

        }
        #endregion
        #region private class: Criteria

        /// <summary>
        /// Carries the fetch arguments through DataPortal, which is why it is marked Serializable.
        /// A non-null IDList selects the ID-filter branch. Otherwise CriteriaXML drives the grid
        /// filter and sort.
        /// </summary>
        [Serializable()]
        private class Criteria
        {

            /// <summary>
            /// Only values above zero take effect, becoming TOP n. Zero and negative values mean no
            /// limit.
            /// </summary>
            public Int32 MaxRecords;
            public List<Guid> IDList;
            public string CriteriaXML;

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="_CriteriaXML">Datagrid column setting XML</param>
            /// <param name="_IDList">Filter by this list of IDs (null to ignore) Used by GLOBALSEARCH</param>
            /// <param name="_MaxRecords">Optional count of records to return</param>
            public Criteria(string _CriteriaXML, List<Guid> _IDList, Int32 _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
        #endregion
    }
}
