/*
 * Builds a report of preventive-maintenance work orders as a ReportDataSet with a header table, an
 * item table and per-item scheduled-user, task, part, labor and travel tables. The public
 * factories wrap either an XML grid filter or a list of workorder IDs in a Criteria and pass it to
 * DataPortal.Fetch, which runs DataPortal_Fetch and returns the instance whose ds field holds the
 * result. DataPortal_Fetch loads the table layout from an embedded XSD schema, preloads localized
 * labels and lookup lists, and runs one wide joined SQL query. It then walks the reader once,
 * adding each header, item and child row the first time its ID appears. Net values, taxes and line
 * totals for parts, labor and travel are worked out as those rows are built.
 */
using System;
using System.Collections.Generic;
using CSLA.Data;
using GARRATO.Data;
using System.Data;
using System.Reflection;
using System.Text;
using System.IO;
using CSLA;
using CSLA.Core;
using CSLA.Security;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read-only report holder. Only its own factories create instances, and callers get back only
    /// the ds table set filled during the fetch.
    /// </summary>
    [Serializable()]
    public class WorkorderPMDetailedReportData : ReadOnlyBase
    {

        /// <summary>
        /// Serializable so it can be handed to DataPortal.Fetch. It selects either the ID-list
        /// query or the grid-filter query and carries the header cap.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// When not null, DataPortal_Fetch builds an IN list from these IDs and ignores
            /// CriteriaXML entirely.
            /// </summary>
            public List<Guid> IDList;
            /// <summary>
            /// Grid filter and sort XML, read only when IDList is null.
            /// </summary>
            public string CriteriaXML;
            /// <summary>
            /// Cap on distinct workorder header rows. Only values above zero are enforced; the
            /// factories pass -1 to mean no cap.
            /// </summary>
            public int MaxRecords;

            /// <summary>
            /// Stores the three values as given, with no checking; each factory decides which of
            /// filter or ID list is meaningful.
            /// </summary>
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                this.CriteriaXML = _CriteriaXML;
                this.IDList = _IDList;
                this.MaxRecords = _MaxRecords;
            }
        }

        /// <summary>
        /// Private so instances come only from the factories or the data portal. It fetches the
        /// relative time formatter for the current user's language, which DataPortal_Fetch uses
        /// later for the scheduled start date text.
        /// </summary>
        private WorkorderPMDetailedReportData() { /* require use of factory methods */ 
            rtfm = RelativeTimeFormatter.GetItem(GARRATO.GarroNex.BLL.User.CurrentUserLanguage);
        }

        /// <summary>
        /// Set in the constructor and read when scheduled-user rows are built, so it must exist
        /// before DataPortal_Fetch runs.
        /// </summary>
        RelativeTimeFormatter rtfm;
        /// <summary>
        /// The report tables. InitDS replaces it with a fresh schema-only set, and the factories
        /// return it after the fetch.
        /// </summary>
        ReportDataSet ds;
        
        /// <summary>
        /// Internal entry point that passes the filter, the record cap and the ID list straight
        /// through. A non-null IDList makes the fetch ignore Filter.
        /// </summary>
        internal static ReportDataSet Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // DataPortal.Fetch returns an object, so it is cast back to this type to read its ds
            // field.
            return ((WorkorderPMDetailedReportData)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords))).ds;
        }

        /// <summary>
        /// Fixed key naming this report.
        /// </summary>
        public static string ReportKey { get { return "WorkorderPMDetailed"; } }
        /// <summary>
        /// Column name of the report's workorder ID field.
        /// </summary>
        public static string IDField { get { return "LT_O_Workorder"; } }
        /// <summary>
        /// Returns the same name as IDField.
        /// </summary>
        public static string IDFieldDetailed { get { return IDField; } }

        /// <summary>
        /// Fetches by grid filter XML with no ID list and no header cap; -1 fails the MaxRecords
        /// &gt; 0 test in the fetch loop.
        /// </summary>
        public static ReportDataSet GetItems(string xmlCriteria)
        {
            // The null ID list sends DataPortal_Fetch down the branch that uses the grid criteria,
            // sort order and region filter.
            return ((WorkorderPMDetailedReportData)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1))).ds;
        }
        
        /// <summary>
        /// Single-workorder form, wrapping the ID in a one-element list so it shares the ID-list
        /// path.
        /// </summary>
        public static ReportDataSet GetItem(Guid WorkorderID)
        {
            return WorkorderPMDetailedReportData.GetListFromIDList(new List<Guid>() { WorkorderID});
        }

        /// <summary>
        /// Fetches the report for the given workorder IDs, with no header cap.
        /// </summary>
        public static ReportDataSet GetListFromIDList(List<Guid> WorkorderIDList)
        {
            // An empty list returns a schema-only table set without a database call, so callers
            // always get the full table layout even with no rows.
            if (WorkorderIDList.Count == 0) 
            { 
                // Built directly rather than through the data portal; the constructor still loads
                // the formatter, though no rows use it.
                WorkorderPMDetailedReportData d = new WorkorderPMDetailedReportData();
                d.InitDS();
                return d.ds;
            }
            // The empty filter string is never read, because the non-null ID list selects the
            // IN-list branch.
            return ((WorkorderPMDetailedReportData)DataPortal.Fetch(new Criteria("", WorkorderIDList, -1))).ds;
        }

        /** Specific data loading definitions */

        
        private void InitDS()
        {
            // A new set each call, so a second call discards any rows from an earlier one.
            ds = new ReportDataSet();
            // The table layout, including the primary keys that Rows.Contains and Rows.Find depend
            // on in the fetch loop, comes from this XSD embedded as a manifest resource in the
            // running assembly.
            Stream resource = System.Reflection.Assembly.GetExecutingAssembly().
                    GetManifestResourceStream(  "GARRATO.GarroNex.BLL.WorkorderPMDetailedSchema.xsd");
            // Must run before any row is added; without the schema the named tables do not exist
            // and the key lookups in DataPortal_Fetch would fail.
            ds.ReadXmlSchema(resource);
            // Sets the dataset's ShowOnlyStartingWith property to the header table name.
            ds.ShowOnlyStartingWith = "WorkorderHeader";
        }


        /// <summary>
        /// Called through DataPortal.Fetch with a Criteria. Each reader row is one combination of
        /// workorder, item and one row from each child table, because the child tables are joined
        /// side by side. The loop therefore sees the same IDs many times and adds each entity only
        /// once, keyed on its ID.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // Runs first so every table and key used below exists.
            InitDS();
            // The parameter shares its name with the nested Criteria type, so this cast reaches
            // the fields.
            Criteria crit = (Criteria)Criteria;
            // Read once so every relative start-date text in this report is measured from the same
            // moment.
            DateTime currTime = GARRATO.GarroNex.BLL.DBUtil.CurrentWorkingDateTime;

            SafeDataReader dr = null;
            try
            {
                // Completion-type labels are looked up once here and reused for every task row
                // instead of per row.
                string CompleteLocal = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Complete");
                string InCompleteLocal = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Incomplete");
                string NotApplLocal = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.NotApplicable");
                
                // Tax codes, users and rates are loaded once before the loop and then read by ID
                // for each row, rather than joined in SQL.
                TaxCodeList taxCodes = TaxCodeList.GetList();
                UserPickList userPickList = UserPickList.GetList(false);
                RatePickList ratePickList = RatePickList.GetList(false);

                // Localized unit-of-time names for the generate and threshold span unit columns.
                string MinLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Minutes");
                string HourLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Hours");
                string DayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Days");
                string MonthLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Months");
                string YearLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.TimeSpan.Years");
                
                // Weekday names, plus the label used when the stored day is not one of the seven
                // named days.
                string AnyDayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Any");
                string MondayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Monday");
                string TuesdayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Tuesday");
                string WednesdayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Wednesday");
                string ThursdayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Thursday");
                string FridayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Friday");
                string SaturdayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Saturday");
                string SundayLocal = LocalizedTextTable.GetLocalizedTextDirect("UI.Label.Day.Sunday");
                
                
                // get the query components
                DBCommandWrapper dbCommandWrapper = null;

                // Only the client-to-workorder and workorder-to-preventive-maintenance joins are
                // inner, so a workorder appears only if it has both; every other table is
                // optional. The address table is joined three times on the same owner ID, and the
                // WHERE clause keeps only one address type value (or NULL for no address row) per
                // alias, so each client row is not multiplied by its other addresses. The ID list
                // or grid criteria are appended straight after this WHERE text.
                string selectFieldsAndJoins = "SELECT ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, " +
                    "aWorkorder.aInternalReferenceNumber,  " +
                    "aWorkorder.aCustomerReferenceNumber,  " +
                    "ACLIENT.ACONTACT, ACLIENT.AEMAIL, ACLIENT.APHONE1, ACLIENT.APHONE2, ACLIENT.APHONE3, " +
                    "ACLIENT.APHONE4, ACLIENT.APHONE5, ACLIENT.ACONTACTNOTES,  aProject.aName AS aProjectName, " +
                    "aProject.aID AS aProjectID, aRegion.aName AS aRegionName,  aRegion.aID AS aRegionID, " +
                    "aWorkorder.aOnsite,  aWorkorder.aClosed, aWorkorder.aServiceCompleted,  " +
                    "aWorkorder.aCustomerContactName,  aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, " +
                    "aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID,  aWorkorder.aFromQuoteID, " +
                    "ACLIENT.aDispatchZoneID,  aDispatchZone.aName AS aDispatchZoneName,  ACLIENT.aClientGroupID, " +
                    "aClientGroup.aName AS aClientGroupName, " +
                    "aPOSTAL.aDeliveryAddress AS aPDeliveryAddress, aPOSTAL.aCity AS aPCity, aPOSTAL.aStateProv AS aPStateProv, " +
                    "aPOSTAL.aCountryCode AS aPCountryCode, aPOSTAL.aCountry AS aPCountry, aPOSTAL.aPostal AS aPPostal, " +
                    "aPHYSICAL.aDeliveryAddress,  aPHYSICAL.aCity, aPHYSICAL.aStateProv,  aPHYSICAL.aCountryCode, aPHYSICAL.aCountry,  " +
                    "aPHYSICAL.aPostal, aPHYSICAL.aLongitude, aPHYSICAL.aLatitude, " +
                    "AHEADOFFICE.ANAME AS AHEADOFFICENAME, aHOPOSTAL.aDeliveryAddress AS aHOPDeliveryAddress, " +
                    "aHOPOSTAL.aCity AS aHOPCity, aHOPOSTAL.aStateProv AS aHOPStateProv, " +
                    "aHOPOSTAL.aCountry AS aHOPCountry, aHOPOSTAL.aPOSTAL AS aHOPPostal, " +
                    "ACLIENT.ABILLHEADOFFICE,  AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY,  " +
                    "AWORKORDERITEM.aTypeID, aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate,  " +
                    "aPriority.aName AS aPriorityName,  AWORKORDERITEM.aPriorityID, AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID,  " +
                    "aWorkorderItemStatus.aName AS aWorkorderItemStatusName,  " +
                    "AWORKORDERITEM.aUnitID, aUnitModel.aModelNumber, " +
                    "aUnitModel.aName AS aUnitModelName, aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, " +
                    "AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, " +
                    "aUnit.aUnitModelID, aUnit.ATEXT1, aUnit.ATEXT2, aUnit.ATEXT3, aUnit.ATEXT4,  " +
                    "AWORKORDERITEM.aWorkorderItemUnitServiceTypeID,  aUnitServiceType.aName AS aWIUnitServiceTypeName,  " +
                    "AWORKORDERITEM.aTechNotes,  AWORKORDERITEM.aWarrantyService, AWORKORDERITEM.aCustom1,  AWORKORDERITEM.aCustom2,  " +
                    "AWORKORDERITEM.aCustom3, AWORKORDERITEM.aCustom4,  AWORKORDERITEM.aCustom5, AWORKORDERITEM.aCustom6,  " +
                    "AWORKORDERITEM.aCustom7,  AWORKORDERITEM.aCustom8, AWORKORDERITEM.aCustom9,  AWORKORDERITEM.aCustom0, " +
                    "aWorkorderItemScheduledUser.aEstimatedQuantity,  aWorkorderItemScheduledUser.aUserID AS aScheduledUserID,  " +
                    "aWorkorderItemScheduledUser.aStartDate, aWorkorderItemScheduledUser.aStopDate,  " +
                    "aWorkorderItemScheduledUser.aServiceRateID AS aScheduledUserRateID,  " +
                    "aWorkorderItemTask.aWorkorderItemTaskCmpltnType,  " +
                    "aTask.aName AS aTaskName, aTaskGroup.aName AS aTaskGroupName, aPart.aName AS aPartName, " +
                    "aPart.aPartNumber, aPart.aUPC,  aPartManufacturers.aName AS aPartManufacturerName,  " +
                    "aPartCategory.aName AS aPartCategoryName,  aPartAssembly.aName AS aPartAssemblyName, " +
                    "aWorkorderItemPart.aPartWarehouseID,  aPartWarehouse.aName AS aPartWarehouseName, " +
                    "aWorkorderItemPart.aTaxPartSaleID,  aPartSerial.aSerialNumber,  aWorkorderItemPart.aDescription AS aWOIPartDescription,  " +
                    "aWorkorderItemPart.aQuantity,  aWorkorderItemPart.aCost, aWorkorderItemPart.aPrice,  " +
                    "aWorkorderItemPart.aDiscount, aWorkorderItemPart.aUsed,  aWorkorderItemPart.aPartID,  " +
                    "aWorkorderItemLabor.aUserID AS aWILUserID,  aWorkorderItemLabor.aServiceRateID AS aWILRateID,  " +
                    "aWorkorderItemLabor.aTaxRateSaleID AS aWILTaxRateSaleID, aWorkorderItemLabor.aServiceStartDate,  " +
                    "aWorkorderItemLabor.aServiceStopDate,  aWorkorderItemLabor.aServiceRateQuantity,  " +
                    "aWorkorderItemLabor.aNoChargeQuantity, aWorkorderItemLabor.aServiceDetails,  " +
                    "aWorkorderItemLabor.aServiceBankID,  aWorkorderItemTravel.aUserID AS aWITUserID, " +
                    "aWorkorderItemTravel.aTravelStartDate,  aWorkorderItemTravel.aTravelStopDate,  " +
                    "aWorkorderItemTravel.aTravelRateID, aWorkorderItemTravel.aTravelDetails,  " +
                    "aWorkorderItemTravel.aTravelRateQuantity,  aWorkorderItemTravel.aNoChargeQuantity AS aWITNoChargeQuantity,  " +
                    "aWorkorderItemTravel.aDistance, aWorkorderItemTravel.aTaxRateSaleID AS aWITTaxRateSaleID,  " +
                    "aWorkorder.aID AS aWorkorderID, AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderItemLabor.aID AS aWorkorderItemLaborID, " +
                    "aWorkorderItemScheduledUser.aID AS aWorkorderItemScheduledUserID,  aWorkorderItemTask.aID AS aWorkorderItemTaskID,  " +
                    "aWorkorderItemTravel.aID AS aWorkorderItemTravelID,  aWorkorderItemPart.aID AS aWorkorderItemPartID,  " +
                    "aWorkorderPreventiveMaintenance.aCreated,  aWorkorderPreventiveMaintenance.aStopGeneratingDate,  aWorkorderPreventiveMaintenance.aDayOfTheWeek,  " +
                    "aWorkorderPreventiveMaintenance.AACTIVE,  aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber,  " +
                    "aWorkorderPreventiveMaintenance.aNextServiceDate,  aWorkorderPreventiveMaintenance.aGenerateSpan,  " +
                    "aWorkorderPreventiveMaintenance.aGenerateSpanUnit,  aWorkorderPreventiveMaintenance.aThresholdSpan,  " +
                    "aWorkorderPreventiveMaintenance.aThresholdSpanUnit,  aWorkorderStatus.aName AS aWorkorderStatusName,  " +
                    "aWorkorderStatus.AARGB " +
                    "FROM  ACLIENT   LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)  LEFT OUTER JOIN ACLIENTGROUP " +
                    "ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)  INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID)  " +
                    "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)  LEFT OUTER JOIN AWORKORDERCATEGORY " +
                    "ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)  " +
                    "INNER JOIN aWorkorderPreventiveMaintenance ON (aWorkorderPreventiveMaintenance.AWORKORDERID=AWORKORDER.AID)  " +
                    "LEFT OUTER JOIN aWorkorderStatus ON (aWorkorderStatus.aID = aWorkorderPreventiveMaintenance.aWorkorderStatusID)  " +
                    "LEFT OUTER JOIN AADDRESS aPHYSICAL ON (ACLIENT.AID=aPHYSICAL.AROOTOBJECTID)  LEFT OUTER JOIN AADDRESS aPOSTAL " +
                    "ON (ACLIENT.AID=aPOSTAL.AROOTOBJECTID)  LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID)  " +
                    "LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)  " +
                    "LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)  " +
                    "LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)  LEFT OUTER JOIN AUNITSERVICETYPE " +
                    "ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)  " +
                    "LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)  " +
                    "LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)  " +
                    "LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR aUnitModelVendor " +
                    "ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)  LEFT OUTER JOIN AWORKORDERITEMSCHEDULEDUSER " +
                    "ON (AWORKORDERITEM.AID=AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID) LEFT OUTER JOIN AWORKORDERITEMTASK " +
                    "ON (AWORKORDERITEM.AID=AWORKORDERITEMTASK.AWORKORDERITEMID) LEFT OUTER JOIN ATASK " +
                    "ON (AWORKORDERITEMTASK.ATASKID=ATASK.AID) LEFT OUTER JOIN ATASKGROUP ON (AWORKORDERITEMTASK.ATASKGROUPID=ATASKGROUP.AID) " +
                    "LEFT OUTER JOIN AWORKORDERITEMPART ON (AWORKORDERITEM.AID=AWORKORDERITEMPART.AWORKORDERITEMID)  " +
                    "LEFT JOIN APART ON (AWORKORDERITEMPART.APARTID=APART.AID)  LEFT JOIN APARTWAREHOUSE ON (AWORKORDERITEMPART.APARTWAREHOUSEID=APARTWAREHOUSE.AID)  " +
                    "LEFT OUTER JOIN APARTSERIAL ON (AWORKORDERITEMPART.APARTSERIALID=APARTSERIAL.AID)  " +
                    "LEFT OUTER JOIN AVENDOR aPartManufacturers ON (APART.AMANUFACTURERID=aPartManufacturers.AID)  " +
                    "LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID)  LEFT OUTER JOIN APARTASSEMBLY " +
                    "ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID)  LEFT OUTER JOIN AWORKORDERITEMLABOR ON (AWORKORDERITEM.AID=AWORKORDERITEMLABOR.AWORKORDERITEMID)  " +
                    "LEFT OUTER JOIN AWORKORDERITEMTRAVEL ON (AWORKORDERITEM.AID=AWORKORDERITEMTRAVEL.AWORKORDERITEMID)  " +
                    "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)  " +
                    "LEFT OUTER JOIN AADDRESS aHOPOSTAL ON (AHEADOFFICE.AID=aHOPOSTAL.AROOTOBJECTID) " +
                    "WHERE (aWorkorder.aWorkorderType = 2" +
                    ") AND (aPOSTAL.AADDRESSTYPE IS NULL OR aPOSTAL.AADDRESSTYPE = 1) " +
                    "AND (aPHYSICAL.AADDRESSTYPE IS NULL OR aPHYSICAL.AADDRESSTYPE = 2) " +
                    "AND (aHOPOSTAL.AADDRESSTYPE IS NULL OR aHOPOSTAL.AADDRESSTYPE = 1) ";

                // Sorts by workorder ID and then item ID, so on the ID-list path all rows for one
                // workorder arrive together.
                string orderByFields = " aWorkorder.aID, AWORKORDERITEM.aID ";

                // Reused as the row being built for each table in turn.
                DataRow dr2 = null;

                // Chooses between the ID-list query and the grid-criteria query.
                if (crit.IDList != null)
                {
                    // Builds a text IN clause. For two IDs the result is " AND (aWorkorder.aID in
                    // ('{ID1}','{ID2}')) ", with each ID in upper case and braces.
                    StringBuilder IDs = new StringBuilder();
                    IDs.Append(" AND (aWorkorder.aID in (");
                    foreach (Guid oBJGuid in crit.IDList)
                    {
                        IDs.Append("'");
                        IDs.Append("{");
                        // Upper-case text inside braces, quoted, to match how the IDs are compared
                        // in the SQL text.
                        IDs.Append(oBJGuid.ToString().ToUpperInvariant());
                        IDs.Append("}");
                        IDs.Append("',");
                    }
                    // Drops the comma left after the last quoted ID before the closing brackets
                    // are added.
                    IDs.Length = IDs.Length - 1;
                    IDs.Append(")) ");
                    
                    // Only this branch adds the fixed ORDER BY on workorder and item IDs.
                    dbCommandWrapper = DBUtil.DB.GetSqlStringCommandWrapper(
                        selectFieldsAndJoins +
                        IDs.ToString() +
                        " ORDER BY " +
                        orderByFields);
                }

                else
                {
                    // The grid criteria and the grid sort columns come from the XML, and the whole
                    // statement then goes through DBUtil.AddRegionFilter; the ID-list branch does
                    // not call that filter.
                    dbCommandWrapper =
                        DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(
                        selectFieldsAndJoins +
                        AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " +
                        AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
                }
                // The reader is closed in the finally block, which also runs on the early return
                // when the header cap is reached.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(dbCommandWrapper));

                dr2 = null;
                // Counts header rows added, not reader rows; the cap in MaxRecords applies to this
                // count.
                int recordCount = 0;

                // Each pass handles one joined row. The header, item and each child section is
                // independent, so one row can add entries to several tables or to none.
                while (dr.Read())
                {
                    //Workorder header
                    if (!(ds.Tables["WorkorderHeader"]).Rows.Contains(dr.GetGuid("aWorkorderID")))
                    {
                        //Is there a MaxRecords limit
                        if (crit.MaxRecords > 0)
                        {
                            // Checked only when a new workorder would be added. With MaxRecords 2,
                            // the third distinct workorder ID ends the fetch, while extra rows for
                            // the first two workorders are still processed. On the ID-list path,
                            // rows arrive grouped by workorder, so the first two are already
                            // complete.
                            if (recordCount == crit.MaxRecords)
                                return;
                        }

                        // The header row is keyed by workorder ID, which is what the Contains
                        // check above tests.
                        dr2 = ds.Tables["WorkorderHeader"].NewRow();
                        dr2["ID"] = dr.GetGuid("aWorkorderID");

                        // Client, workorder and contact text columns are copied straight from the
                        // reader.
                        dr2["LT_O_Client"] = dr.GetString("aClientName");
                        dr2["LT_Workorder_Label_Summary"] = dr.GetString("aSummary");
                        dr2["LT_Client_Label_Contact"] = dr.GetString("aContact");
                        dr2["LT_Client_Label_Email"] = dr.GetString("aEmail");
                        dr2["LT_Client_Label_ContactNotes"] = dr.GetString("aContactNotes");
                        dr2["LT_Client_Label_Phone1"] = dr.GetString("aPhone1");
                        dr2["LT_Client_Label_Phone2"] = dr.GetString("aPhone2");
                        dr2["LT_Client_Label_Phone3"] = dr.GetString("aPhone3");
                        dr2["LT_Client_Label_Phone4"] = dr.GetString("aPhone4");
                        dr2["LT_Client_Label_Phone5"] = dr.GetString("aPhone5");
                        dr2["LT_O_Project"] = dr.GetString("aProjectName");
                        dr2["LT_O_Region"] = dr.GetString("aRegionName");
                        dr2["LT_O_WorkorderCategory"] = dr.GetString("aWorkorderCategoryName");
                        dr2["LT_Workorder_Label_InternalReferenceNumber"] = dr.GetString("aInternalReferenceNumber");
                        dr2["LT_Workorder_Label_CustomerReferenceNumber"] = dr.GetString("aCustomerReferenceNumber");
                        dr2["LT_Workorder_Label_CustomerContactName"] = dr.GetString("aCustomerContactName");
                        // Workorder flags are stored as booleans.
                        dr2["LT_Workorder_Label_Onsite"] = dr.GetBoolean("aOnsite");
                        dr2["LT_Workorder_Label_ServiceCompleted"] = dr.GetBoolean("aServiceCompleted");

                        dr2["LT_O_ClientGroup"] = dr.GetString("aClientGroupName");
                        dr2["LT_O_DispatchZone"] = dr.GetString("aDispatchZoneName");
                        //Address
                        dr2["LT_Address_Label_DeliveryAddress"] = dr.GetString("aDeliveryAddress");
                        dr2["LT_Address_Label_City"] = dr.GetString("aCity");
                        dr2["LT_Address_Label_StateProv"] = dr.GetString("aStateProv");
                        dr2["LT_Address_Label_Country"] = dr.GetString("aCountry");
                        dr2["LT_Address_Label_Postal"] = dr.GetString("aPostal");
                        // Latitude and longitude are stored as formatted text from Address
                        // helpers, not as numbers.
                        dr2["LT_Address_Label_Latitude"] = GarroNex.BLL.Address.LatitudeToString(dr.GetDecimal("aLatitude"));
                        dr2["LT_Address_Label_Longitude"] = GarroNex.BLL.Address.LongitudeToString(dr.GetDecimal("aLongitude"));
                        dr2["LT_Address_Label_PostalDeliveryAddress"] = dr.GetString("aPDeliveryAddress");
                        dr2["LT_Address_Label_PostalCity"] = dr.GetString("aPCity");
                        dr2["LT_Address_Label_PostalStateProv"] = dr.GetString("aPStateProv");
                        dr2["LT_Address_Label_PostalCountry"] = dr.GetString("aPCountry");
                        dr2["LT_Address_Label_PostalPostal"] = dr.GetString("aPPostal");

                        // The maintenance number is stored as text.
                        dr2["LT_O_WorkorderPreventiveMaintenance"] = dr.GetInt32("aPreventiveMaintenanceNumber").ToString();
                        dr2["LT_O_WorkorderStatus"] = dr.GetString("aWorkorderStatusName");
                        // The status colour is stored as the raw integer from the status row.
                        dr2["LT_WorkorderStatus_Label_ARGB"] = dr.GetInt32("AARGB");
                        // Each stored date is passed through DBUtil.ToLocal and only the Date part
                        // is kept, so the time of day is dropped from these columns.
                        dr2["LT_WorkorderPreventiveMaintenance_Label_StopGeneratingDate"] = DBUtil.ToLocal(dr.GetSmartDate("aStopGeneratingDate")).Date;
                        dr2["LT_WorkorderPreventiveMaintenance_Label_NextServiceDate"] = DBUtil.ToLocal(dr.GetSmartDate("aNextServiceDate")).Date;
                        dr2["LT_Common_Label_Created"] = DBUtil.ToLocal(dr.GetSmartDate("aCreated")).Date;

                        // Maps the stored day number to a localized weekday name. Any value that
                        // is not one of the seven named days, including the enum's own any-day
                        // member, falls to the any-day label.
                        switch ((AyaDayOfWeek)dr.GetInt16("aDayOfTheWeek"))
                        {
                            case AyaDayOfWeek.Monday: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = MondayLocal; } break;
                            case AyaDayOfWeek.Tuesday: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = TuesdayLocal; } break;
                            case AyaDayOfWeek.Wednesday: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = WednesdayLocal; } break;
                            case AyaDayOfWeek.Thursday: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = ThursdayLocal; } break;
                            case AyaDayOfWeek.Friday: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = FridayLocal; } break;
                            case AyaDayOfWeek.Saturday: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = SaturdayLocal; } break;
                            case AyaDayOfWeek.Sunday: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = SundayLocal; } break;
                            default: { dr2["LT_WorkorderPreventiveMaintenance_Label_DayOfTheWeek"] = AnyDayLocal; } break;
                        }
                        dr2["LT_Common_Label_Active"] = dr.GetBoolean("AACTIVE");
                        // Span counts are stored as integers; their units go in separate columns
                        // filled below.
                        dr2["LT_WorkorderPreventiveMaintenance_Label_GenerateSpan"] = dr.GetInt32("aGenerateSpan");
                        dr2["LT_WorkorderPreventiveMaintenance_Label_ThresholdSpan"] = dr.GetInt32("aThresholdSpan");

                        // Unit number to localized name. There is no default, so a value outside
                        // the five units leaves the column at the new row's default.
                        switch ((AyaUnitsOfTime)dr.GetInt16("aGenerateSpanUnit"))
                        {
                            case AyaUnitsOfTime.Minutes: { dr2["LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit"] = MinLocal; } break;
                            case AyaUnitsOfTime.Hours: { dr2["LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit"] = HourLocal; } break;
                            case AyaUnitsOfTime.Days: { dr2["LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit"] = DayLocal; } break;
                            case AyaUnitsOfTime.Months: { dr2["LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit"] = MonthLocal; } break;
                            case AyaUnitsOfTime.Years: { dr2["LT_WorkorderPreventiveMaintenance_Label_GenerateSpanUnit"] = YearLocal; } break;
                        }//switch
                        // Same mapping for the threshold unit, also with no default branch.
                        switch ((AyaUnitsOfTime)dr.GetInt16("aThresholdSpanUnit"))
                        {
                            case AyaUnitsOfTime.Minutes: { dr2["LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit"] = MinLocal; } break;
                            case AyaUnitsOfTime.Hours: { dr2["LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit"] = HourLocal; } break;
                            case AyaUnitsOfTime.Days: { dr2["LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit"] = DayLocal; } break;
                            case AyaUnitsOfTime.Months: { dr2["LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit"] = MonthLocal; } break;
                            case AyaUnitsOfTime.Years: { dr2["LT_WorkorderPreventiveMaintenance_Label_ThresholdSpanUnit"] = YearLocal; } break;
                        }//switch

                        // Head office name and its postal address; these come from the third
                        // address alias.
                        dr2["LT_O_HeadOffice"] = dr.GetString("AHEADOFFICENAME");
                        dr2["HO_Address"] = dr.GetString("aHOPDeliveryAddress");
                        dr2["HO_City"] = dr.GetString("aHOPCity");
                        dr2["HO_StateProv"] = dr.GetString("aHOPStateProv");
                        dr2["HO_Country"] = dr.GetString("aHOPCountry");
                        dr2["HO_PostalCode"] = dr.GetString("aHOPPostal");
                        // Whether the client bills its head office, stored as a boolean.
                        dr2["LT_Client_Label_BillHeadOffice"] = dr.GetBoolean("ABILLHEADOFFICE");
                        //Append this row
                        ds.Tables["WorkorderHeader"].Rows.Add(dr2);

                        //increment the break at
                        recordCount += 1;

                    }//next header 

                    //WO ITEM
                    if ((ds.Tables["WorkorderItem"]).Rows.Find(dr.GetGuid("aWorkorderItemID")) == null)
                    {
                        // A workorder item is added the first time its ID is seen; WorkorderID
                        // ties it to its header row.
                        dr2 = ds.Tables["WorkorderItem"].NewRow();
                        dr2["ID"] = dr.GetGuid("aWorkorderItemID");
                        dr2["WorkorderID"] = dr.GetGuid("aWorkorderID");
                        dr2["LT_WorkorderItem_Label_Summary"] = dr.GetString("aWORKORDERITEMSUMMARY");
                        dr2["LT_WorkorderItem_Label_TypeID"] = dr.GetString("aTypeName");
                        // Request date converted with ToLocal, keeping only the date part.
                        dr2["LT_WorkorderItem_Label_RequestDate"] = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate")).Date;
                        dr2["LT_WorkorderItem_Label_PriorityID"] = dr.GetString("aPriorityName");                       
                        // The serial column holds a display name built from model number, model
                        // name, vendor, serial and description, in the global default unit name
                        // format.
                        dr2["LT_Unit_Label_Serial"] = Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), 
                            dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), 
                            AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat);                        
                        dr2["LT_O_UnitModel"] = dr.GetString("aUnitModelName");
                        dr2["LT_O_UnitServiceType"] = dr.GetString("aWIUnitServiceTypeName");
                        dr2["LT_Unit_Label_Text1"] = dr.GetString("ATEXT1");
                        dr2["LT_Unit_Label_Text2"] = dr.GetString("ATEXT2");
                        dr2["LT_Unit_Label_Text3"] = dr.GetString("ATEXT3");
                        dr2["LT_Unit_Label_Text4"] = dr.GetString("ATEXT4");
                        // Item status name comes from the status table joined a second time under
                        // its own alias, not from the header's status.
                        dr2["LT_WorkorderItem_Label_WorkorderStatusID"] = dr.GetString("aWorkorderItemStatusName");
                        dr2["LT_WorkorderItem_Label_TechNotes"] = dr.GetString("aTechNotes");
                        // Warranty flag as a boolean, then ten custom text fields copied in order.
                        dr2["LT_WorkorderItem_Label_WarrantyService"] = dr.GetBoolean("aWarrantyService");
                        dr2["LT_WorkorderItem_Label_Custom1"] = dr.GetString("aCustom1");
                        dr2["LT_WorkorderItem_Label_Custom2"] = dr.GetString("aCustom2");
                        dr2["LT_WorkorderItem_Label_Custom3"] = dr.GetString("aCustom3");
                        dr2["LT_WorkorderItem_Label_Custom4"] = dr.GetString("aCustom4");
                        dr2["LT_WorkorderItem_Label_Custom5"] = dr.GetString("aCustom5");
                        dr2["LT_WorkorderItem_Label_Custom6"] = dr.GetString("aCustom6");
                        dr2["LT_WorkorderItem_Label_Custom7"] = dr.GetString("aCustom7");
                        dr2["LT_WorkorderItem_Label_Custom8"] = dr.GetString("aCustom8");
                        dr2["LT_WorkorderItem_Label_Custom9"] = dr.GetString("aCustom9");
                        dr2["LT_WorkorderItem_Label_Custom0"] = dr.GetString("aCustom0");


                        ds.Tables["WorkorderItem"].Rows.Add(dr2);
                    }//addif not exists                        

               
                    //WO ITEM SCHEDULED USER
                    if ((ds.Tables["WorkorderItemScheduledUser"]).Rows.Find(dr.GetGuid("aWorkorderItemScheduledUserID")) == null)
                    {
                        // A scheduled-user row is added the first time its ID is seen and is
                        // linked to its item through WorkorderItemID.
                        dr2 = ds.Tables["WorkorderItemScheduledUser"].NewRow();
                        dr2["ID"] = dr.GetGuid("aWorkorderItemScheduledUserID");
                        dr2["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        dr2["LT_WorkorderItemScheduledUser_Label_EstimatedQuantity"] = dr.GetDecimal("aEstimatedQuantity");
                        Guid userID = dr.GetGuid("aScheduledUserID");
                        // The user column gets the value the user pick list's indexer returns for
                        // the scheduled user ID.
                        dr2["LT_WorkorderItemScheduledUser_Label_UserID"] = userPickList[userID];
                        // Relative text such as how far the start is from now, computed against
                        // currTime captured at the start of the fetch, alongside the plain start
                        // date below.
                        dr2["LT_WorkorderItemScheduledUser_Label_StartDateRelative"] = rtfm.Format(currTime, DBUtil.ToLocal(dr.GetSmartDate("aStartDate")));
                        dr2["LT_WorkorderItemScheduledUser_Label_StartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aStartDate")).Date;
                        dr2["LT_WorkorderItemScheduledUser_Label_StopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aStopDate")).Date;


                        // A rate is looked up only when an ID is present. With no rate, the name
                        // column gets an empty string and the account number column is not set.
                        Guid rateID = dr.GetGuid("aScheduledUserRateID");
                        if (rateID != Guid.Empty)
                        {
                            RatePickList.RatePickListInfo rateInfo = ratePickList[rateID];
                            dr2["LT_WorkorderItemScheduledUser_Label_ServiceRateID"] = rateInfo.Name;
                            dr2["LT_Rate_Label_AccountNumber"] = rateInfo.AccountNumber;
                        }
                        else
                        {
                            dr2["LT_WorkorderItemScheduledUser_Label_ServiceRateID"] = "";
                        }

                        ds.Tables["WorkorderItemScheduledUser"].Rows.Add(dr2);
                    }

                    //WO ITEM TASK
                    if ((ds.Tables["WorkorderItemTask"]).Rows.Find(dr.GetGuid("aWorkorderItemTaskID")) == null)
                    {
                        // A task row is added the first time its ID is seen and is linked to its
                        // item.
                        dr2 = ds.Tables["WorkorderItemTask"].NewRow();
                        dr2["ID"] = dr.GetGuid("aWorkorderItemTaskID");
                        dr2["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // Stored as a short number and cast to the completion-type enum.
                        WorkorderItemTaskCompletionTypes wttct = (WorkorderItemTaskCompletionTypes)dr.GetInt16("aWorkorderItemTaskCmpltnType");
                        switch (wttct)
                        {
                            case WorkorderItemTaskCompletionTypes.Complete: { dr2["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = CompleteLocal; } break;
                            case WorkorderItemTaskCompletionTypes.Incomplete: { dr2["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = InCompleteLocal; } break;
                            // Any value other than Complete or Incomplete shows the not-applicable
                            // label.
                            default: { dr2["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = NotApplLocal; } break;
                        }
                        dr2["LT_Task_Label_Name"] = dr.GetString("aTaskName");
                        dr2["LT_TaskGroup_Label_Name"] = dr.GetString("aTaskGroupName");

                        ds.Tables["WorkorderItemTask"].Rows.Add(dr2);
                    }

                    //WO ITEM PART
                    if ((ds.Tables["WorkorderItemPart"]).Rows.Find(dr.GetGuid("aWorkorderItemPartID")) == null)
                    {
                        // A part row is added the first time its ID is seen and is linked to its
                        // item.
                        dr2 = ds.Tables["WorkorderItemPart"].NewRow();
                        dr2["ID"] = dr.GetGuid("aWorkorderItemPartID");
                        dr2["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // Part display text is built from name, number, UPC, manufacturer,
                        // category and assembly in the global default part display format.
                        dr2["LT_WorkorderItemPart_Label_PartID"] = Part.PartDisplayFormatter(dr.GetString("aPartName"), dr.GetString("aPartNumber"), dr.GetString("aUPC"), dr.GetString("aPartManufacturerName"), 
                            dr.GetString("aPartCategoryName"), dr.GetString("aPartAssemblyName"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);                        
                        dr2["LT_WorkorderItemPart_Label_PartWarehouseID"] = dr.GetString("aPartWarehouseName");
                        Guid taxCodeID = dr.GetGuid("aTaxPartSaleID");
                        // With a tax code, its name, both rates, exempt flags and tax-on-tax
                        // setting are copied into the row so the sums below can read them back.
                        if (taxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo taxCodeInfo = taxCodes[taxCodeID];
                            dr2["LT_WorkorderItemPart_Label_TaxPartSaleID"] = taxCodeInfo.Name;
                            dr2["LT_TaxCode_Label_TaxA"] = taxCodeInfo.TaxA;
                            dr2["LT_TaxCode_Label_TaxB"] = taxCodeInfo.TaxB;
                            dr2["LT_TaxCode_Label_TaxAExempt"] = taxCodeInfo.TaxAExempt;
                            dr2["LT_TaxCode_Label_TaxBExempt"] = taxCodeInfo.TaxBExempt;
                            dr2["LT_TaxCode_Label_TaxOnTax"] = taxCodeInfo.TaxOnTax;
                        }

                        else
                        {
                            dr2["LT_WorkorderItemPart_Label_TaxPartSaleID"] = "";
                            // Without a tax code, the rates become zero, both exempt flags are
                            // true and tax-on-tax is false, so both tax values below come out as
                            // zero.
                            dr2["LT_TaxCode_Label_TaxA"] = decimal.Zero;
                            dr2["LT_TaxCode_Label_TaxB"] = decimal.Zero;
                            dr2["LT_TaxCode_Label_TaxAExempt"] = true;
                            dr2["LT_TaxCode_Label_TaxBExempt"] = true;
                            dr2["LT_TaxCode_Label_TaxOnTax"] = false;

                        }

                        dr2["LT_WorkorderItemPart_Label_PartSerialID"] = dr.GetString("aSerialNumber");
                        dr2["LT_O_PartCategory"] = dr.GetString("aPartCategoryName");
                        dr2["LT_O_PartAssembly"] = dr.GetString("aPartAssemblyName");
                        dr2["LT_WorkorderItemPart_Label_Description"] = dr.GetString("aWOIPartDescription");
                        dr2["LT_WorkorderItemPart_Label_Quantity"] = dr.GetDecimal("aQuantity");
                        dr2["LT_WorkorderItemPart_Label_Cost"] = dr.GetDecimal("aCost");
                        dr2["LT_WorkorderItemPart_Label_Price"] = dr.GetDecimal("aPrice");
                        dr2["LT_WorkorderItemPart_Label_Discount"] = dr.GetDecimal("aDiscount");
                        dr2["LT_WorkorderItemPart_Label_Used"] = dr.GetBoolean("aUsed");

                        // The sums read back the values just stored in the row, so those columns
                        // must be set before this point.
                        decimal netValue = decimal.Zero;
                        decimal q = (decimal)dr2["LT_WorkorderItemPart_Label_Quantity"];
                        decimal p = (decimal)dr2["LT_WorkorderItemPart_Label_Price"];
                        decimal d = (decimal)dr2["LT_WorkorderItemPart_Label_Discount"];

                        // Quantity times price, rounded to cents with halves away from zero.
                        // Quantity 3 at price 10.00 gives 30.00.
                        netValue = decimal.Round(q * p, 2, MidpointRounding.AwayFromZero);
                        // Discount is a fraction of the net value and is rounded before it is
                        // subtracted. A discount of 0.1 on 30.00 removes 3.00, leaving 27.00.
                        netValue -= decimal.Round(netValue * d, 2, MidpointRounding.AwayFromZero);
                        dr2["LT_UI_Label_NetValue"] = netValue;
                        // Tax A is applied to the discounted net only. At a rate of 0.05, 27.00
                        // gives 1.35.
                        dr2["LT_TaxCode_Label_TaxAValue"] = decimal.Round(netValue * (decimal)dr2["LT_TaxCode_Label_TaxA"], 2, MidpointRounding.AwayFromZero);
                        // With tax-on-tax, tax B is charged on the net plus tax A. At a rate of
                        // 0.07, (27.00 + 1.35) × 0.07 = 1.9845, which rounds to 1.98; without
                        // tax-on-tax, 27.00 × 0.07 = 1.89.
                        if ((bool)dr2["LT_TaxCode_Label_TaxOnTax"])
                        {
                            dr2["LT_TaxCode_Label_TaxBValue"] = decimal.Round((netValue + (decimal)dr2["LT_TaxCode_Label_TaxAValue"]) * (decimal)dr2["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        }
                        else
                        {
                            dr2["LT_TaxCode_Label_TaxBValue"] = decimal.Round(netValue * (decimal)dr2["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        }

                        // The total is the net plus both taxes, rounded again. In the example with
                        // tax-on-tax it is 27.00 + 1.98 + 1.35 = 30.33.
                        dr2["LT_UI_Label_LineTotal"] = decimal.Round(netValue + (decimal)dr2["LT_TaxCode_Label_TaxBValue"] + (decimal)dr2["LT_TaxCode_Label_TaxAValue"], 2, MidpointRounding.AwayFromZero);

                        ds.Tables["WorkorderItemPart"].Rows.Add(dr2);
                    }

                    //WO ITEM LABOR
                    if ((ds.Tables["WorkorderItemLabor"]).Rows.Find(dr.GetGuid("aWorkorderItemLaborID")) == null)
                    {
                        // A labor row is added the first time its ID is seen and is linked to its
                        // item.
                        dr2 = ds.Tables["WorkorderItemLabor"].NewRow();
                        dr2["ID"] = dr.GetGuid("aWorkorderItemLaborID");
                        dr2["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // User column filled from the user pick list by the labor user's ID.
                        dr2["LT_WorkorderItemLabor_Label_UserID"] = userPickList[dr.GetGuid("aWILUserID")];

                        Guid rateID = dr.GetGuid("aWILRateID");
                        if (rateID != Guid.Empty)
                        {
                            // The rate supplies the name, the per-unit charge used in the sums
                            // below and the account number.
                            RatePickList.RatePickListInfo rateInfo = ratePickList[rateID];
                            dr2["LT_WorkorderItemLabor_Label_ServiceRateID"] = rateInfo.Name;
                            dr2["LT_WorkorderItemLabor_Label_LaborRateCharge"] = rateInfo.Charge;
                            dr2["LT_Rate_Label_AccountNumber"] = rateInfo.AccountNumber;
                            // The singular unit name is used only when the quantity is exactly 1;
                            // any other amount, including 0 or 1.5, uses the plural.
                            if (dr.GetDecimal("aServiceRateQuantity") == decimal.One)
                            {
                                dr2["LT_WorkorderItemLabor_Label_LaborRateUnit"] = rateInfo.UnitNameSingle;
                            }
                            else
                            {
                                dr2["LT_WorkorderItemLabor_Label_LaborRateUnit"] = rateInfo.UnitNamePlural;
                            }
                        }
                        else
                        {
                            dr2["LT_WorkorderItemLabor_Label_ServiceRateID"] = "";
                            // No rate means a zero charge, so the net value, both taxes and the
                            // total below are all zero.
                            dr2["LT_WorkorderItemLabor_Label_LaborRateCharge"] = decimal.Zero;
                            dr2["LT_WorkorderItemLabor_Label_LaborRateUnit"] = "";
                        }
                        // Same tax code copy, and the same all-zero, fully exempt values when
                        // there is no code, as for parts.
                        Guid taxCodeID = dr.GetGuid("aWILTaxRateSaleID");
                        if (taxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo taxCodeInfo = taxCodes[taxCodeID];
                            dr2["LT_WorkorderItemLabor_Label_TaxCodeID"] = taxCodeInfo.Name;
                            dr2["LT_TaxCode_Label_TaxA"] = taxCodeInfo.TaxA;
                            dr2["LT_TaxCode_Label_TaxB"] = taxCodeInfo.TaxB;
                            dr2["LT_TaxCode_Label_TaxAExempt"] = taxCodeInfo.TaxAExempt;
                            dr2["LT_TaxCode_Label_TaxBExempt"] = taxCodeInfo.TaxBExempt;
                            dr2["LT_TaxCode_Label_TaxOnTax"] = taxCodeInfo.TaxOnTax;

                        }
                        else
                        {
                            dr2["LT_WorkorderItemLabor_Label_TaxCodeID"] = "";
                            dr2["LT_TaxCode_Label_TaxA"] = decimal.Zero;
                            dr2["LT_TaxCode_Label_TaxB"] = decimal.Zero;
                            dr2["LT_TaxCode_Label_TaxAExempt"] = true;
                            dr2["LT_TaxCode_Label_TaxBExempt"] = true;
                            dr2["LT_TaxCode_Label_TaxOnTax"] = false;

                        }
                        // Start and stop dates converted with ToLocal, keeping only the date part.
                        dr2["LT_WorkorderItemLabor_Label_ServiceStartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aServiceStartDate")).Date;
                        dr2["LT_WorkorderItemLabor_Label_ServiceStopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aServiceStopDate")).Date;
                        dr2["LT_WorkorderItemLabor_Label_ServiceRateQuantity"] = dr.GetDecimal("aServiceRateQuantity");
                        dr2["LT_WorkorderItemLabor_Label_NoChargeQuantity"] = dr.GetDecimal("aNoChargeQuantity");
                        dr2["LT_WorkorderItemLabor_Label_ServiceDetails"] = dr.GetString("aServiceDetails");
                        // True whenever a service bank ID is present.
                        dr2["LT_WorkorderItemLabor_Label_LaborBanked"] = (dr.GetGuid("aServiceBankID") != Guid.Empty);

                        decimal netValue = decimal.Zero;
                        // Only the rate quantity and the rate charge enter the net value; the
                        // no-charge quantity is stored but not used here, and labor has no
                        // discount step.
                        decimal q = (decimal)dr2["LT_WorkorderItemLabor_Label_ServiceRateQuantity"];
                        decimal p = (decimal)dr2["LT_WorkorderItemLabor_Label_LaborRateCharge"];

                        // For 1.5 units at a charge of 80.00, the net value is 120.00.
                        netValue = decimal.Round(q * p, 2, MidpointRounding.AwayFromZero);
                        dr2["LT_UI_Label_NetValue"] = netValue;
                        // Tax A and tax B follow the same rules as for parts, including tax B on
                        // net plus tax A when tax-on-tax is set.
                        dr2["LT_TaxCode_Label_TaxAValue"] = decimal.Round(netValue * (decimal)dr2["LT_TaxCode_Label_TaxA"], 2, MidpointRounding.AwayFromZero);
                        if ((bool)dr2["LT_TaxCode_Label_TaxOnTax"])
                        {
                            dr2["LT_TaxCode_Label_TaxBValue"] = decimal.Round((netValue + (decimal)dr2["LT_TaxCode_Label_TaxAValue"]) * (decimal)dr2["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        }
                        else
                        {
                            dr2["LT_TaxCode_Label_TaxBValue"] = decimal.Round(netValue * (decimal)dr2["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        }

                        // Not rounded again here; each part of the sum is already rounded to two
                        // places, so the total keeps at most two decimals.
                        dr2["LT_UI_Label_LineTotal"] = netValue + (decimal)dr2["LT_TaxCode_Label_TaxBValue"] + (decimal)dr2["LT_TaxCode_Label_TaxAValue"];

                        ds.Tables["WorkorderItemLabor"].Rows.Add(dr2);
                    }

                    //WO ITEM TRAVEL
                    if ((ds.Tables["WorkorderItemTravel"]).Rows.Find(dr.GetGuid("aWorkorderItemTravelID")) == null)
                    {
                        // A travel row is added the first time its ID is seen and is linked to its
                        // item.
                        dr2 = ds.Tables["WorkorderItemTravel"].NewRow();
                        dr2["ID"] = dr.GetGuid("aWorkorderItemTravelID");
                        dr2["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // User column filled from the user pick list by the travel user's ID.
                        dr2["LT_WorkorderItemTravel_Label_UserID"] = userPickList[dr.GetGuid("aWITUserID")];

                        // Travel rate handling matches labor: the name, charge and account number
                        // come from the rate, with a singular unit only for a quantity of exactly
                        // 1, and a zero charge when there is no rate.
                        Guid rateID = dr.GetGuid("aTravelRateID");
                        if (rateID != Guid.Empty)
                        {
                            RatePickList.RatePickListInfo rateInfo = ratePickList[rateID];
                            dr2["LT_WorkorderItemTravel_Label_ServiceRateID"] = rateInfo.Name;
                            dr2["LT_WorkorderItemTravel_Label_TravelRateCharge"] = rateInfo.Charge;
                            dr2["LT_Rate_Label_AccountNumber"] = rateInfo.AccountNumber;
                            if (dr.GetDecimal("aTravelRateQuantity") == decimal.One)
                            {
                                dr2["LT_WorkorderItemTravel_Label_TravelRateUnit"] = rateInfo.UnitNameSingle;
                            }
                            else
                            {
                                dr2["LT_WorkorderItemTravel_Label_TravelRateUnit"] = rateInfo.UnitNamePlural;
                            }
                        }
                        else
                        {
                            dr2["LT_WorkorderItemTravel_Label_ServiceRateID"] = "";
                            dr2["LT_WorkorderItemTravel_Label_TravelRateCharge"] = decimal.Zero;
                            dr2["LT_WorkorderItemTravel_Label_TravelRateUnit"] = "";
                        }
                        // Same tax code copy and the same zero, exempt fallback as for labor and
                        // parts.
                        Guid taxCodeID = dr.GetGuid("aWITTaxRateSaleID");
                        if (taxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo taxCodeInfo = taxCodes[taxCodeID];
                            dr2["LT_WorkorderItemTravel_Label_TaxCodeID"] = taxCodeInfo.Name;
                            dr2["LT_TaxCode_Label_TaxA"] = taxCodeInfo.TaxA;
                            dr2["LT_TaxCode_Label_TaxB"] = taxCodeInfo.TaxB;
                            dr2["LT_TaxCode_Label_TaxAExempt"] = taxCodeInfo.TaxAExempt;
                            dr2["LT_TaxCode_Label_TaxBExempt"] = taxCodeInfo.TaxBExempt;
                            dr2["LT_TaxCode_Label_TaxOnTax"] = taxCodeInfo.TaxOnTax;
                        }
                        else
                        {
                            dr2["LT_WorkorderItemTravel_Label_TaxCodeID"] = "";
                            dr2["LT_TaxCode_Label_TaxA"] = decimal.Zero;
                            dr2["LT_TaxCode_Label_TaxB"] = decimal.Zero;
                            dr2["LT_TaxCode_Label_TaxAExempt"] = true;
                            dr2["LT_TaxCode_Label_TaxBExempt"] = true;
                            dr2["LT_TaxCode_Label_TaxOnTax"] = false;

                        }
                        // Travel start and stop dates, keeping only the date part after ToLocal.
                        dr2["LT_WorkorderItemTravel_Label_TravelStartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aTravelStartDate")).Date;
                        dr2["LT_WorkorderItemTravel_Label_TravelStopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aTravelStopDate")).Date;
                        dr2["LT_WorkorderItemTravel_Label_TravelRateQuantity"] = dr.GetDecimal("aTravelRateQuantity");
                        dr2["LT_WorkorderItemTravel_Label_NoChargeQuantity"] = dr.GetDecimal("aWITNoChargeQuantity");
                        dr2["LT_WorkorderItemTravel_Label_TravelDetails"] = dr.GetString("aTravelDetails");
                        // Distance is stored for display and does not enter the sums below.
                        dr2["LT_WorkorderItemTravel_Label_Distance"] = dr.GetDecimal("aDistance");

                        decimal netValue = decimal.Zero;
                        // Net value is the travel rate quantity times the rate charge, rounded to
                        // cents; the no-charge quantity and distance are not part of it.
                        decimal q = (decimal)dr2["LT_WorkorderItemTravel_Label_TravelRateQuantity"];
                        decimal p = (decimal)dr2["LT_WorkorderItemTravel_Label_TravelRateCharge"];

                        netValue = decimal.Round(q * p, 2, MidpointRounding.AwayFromZero);
                        dr2["LT_UI_Label_NetValue"] = netValue;
                        // Taxes are computed as for labor, then added to the net value to give the
                        // line total.
                        dr2["LT_TaxCode_Label_TaxAValue"] = decimal.Round(netValue * (decimal)dr2["LT_TaxCode_Label_TaxA"], 2, MidpointRounding.AwayFromZero);
                        if ((bool)dr2["LT_TaxCode_Label_TaxOnTax"])
                        {
                            dr2["LT_TaxCode_Label_TaxBValue"] = decimal.Round((netValue + (decimal)dr2["LT_TaxCode_Label_TaxAValue"]) * (decimal)dr2["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        }
                        else
                        {
                            dr2["LT_TaxCode_Label_TaxBValue"] = decimal.Round(netValue * (decimal)dr2["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        }

                        dr2["LT_UI_Label_LineTotal"] = netValue + (decimal)dr2["LT_TaxCode_Label_TaxBValue"] + (decimal)dr2["LT_TaxCode_Label_TaxAValue"];
                        ds.Tables["WorkorderItemTravel"].Rows.Add(dr2);
                    }


                }//End while dr.Read

            }//Try
            finally
            {
                // close our datareader
                if (dr != null) dr.Close();
            }//finally
        }//func
    }//cls
}//ns
