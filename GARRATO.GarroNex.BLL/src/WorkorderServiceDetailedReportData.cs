/*
 * Builds a ReportDataSet of work order service data: one header row per work order, one row per
 * work order item, and per-item rows for scheduled users, tasks, parts, labor, travel, loans and
 * miscellaneous expenses. The static entry points wrap filter XML, an ID list or a single ID in a
 * Criteria object and pass it to the CSLA DataPortal, which builds the object and calls
 * DataPortal_Fetch. That method loads the table schema from an embedded XSD, runs one wide joined
 * query and walks the flattened rows, adding each record once by primary key. Tax, rate, user and
 * loan-item details come from lists loaded before the query, and money rows get computed net, tax
 * and total values.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Collections.Generic;
using System.Reflection;
using System.IO;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Creates a dataset of Work Order info for reporting
	/// </summary>
    [Serializable()]
    public class WorkorderServiceDetailedReportData : ReadOnlyBase
    {
        #region structures

        #endregion

        /// <summary>
        /// Formats dates relative to the fetch's reference time for the two "Relative" columns. It
        /// is built once per instance in the constructor, so every row in one report uses the same
        /// language setting.
        /// </summary>
        private RelativeTimeFormatter rtfm;

        #region Constructor
        /// <summary>
        /// Private so instances come only from the DataPortal or from GetListFromIDList. The
        /// formatter takes its language from User.CurrentUserLanguage when the object is built, so
        /// that value must be set before any fetch.
        /// </summary>
        private WorkorderServiceDetailedReportData()
        {
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }
        #endregion

        //fetch by criteria
        internal static ReportDataSet Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // Overload that takes a filter, a record cap and an optional ID list. The parameter
            // order here is (Filter, MaxRecords, IDList) while the Criteria constructor takes
            // (xml, list, max), so the arguments are reordered when passed on. A non-null IDList
            // makes the fetch ignore Filter apart from its sort order, and a MaxRecords of zero or
            // less means no cap.
            return ((WorkorderServiceDetailedReportData)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords))).ds;
        }
        /// <summary>
        /// Fixed key that identifies this report data source; it returns the same string on every
        /// call.
        /// </summary>
        public static string ReportKey {get{return "WorkorderServiceDetailed";}}
        /// <summary>
        /// Names the header column that holds the work order number. DataPortal_Fetch fills
        /// LT_O_Workorder with the service number as text, so that column is what this key points
        /// to.
        /// </summary>
        public static string IDField { get { return "LT_O_Workorder"; } }
        /// <summary>
        /// The detailed form of the ID field is the same column as IDField; both properties return
        /// "LT_O_Workorder".
        /// </summary>
        public static string IDFieldDetailed { get { return IDField; } }

        /// <summary>
        /// Fetch Work orders by criteria and return a reportdataset object
        /// </summary>
        /// <param name="xmlCriteria">Filter and sort criteria xml</param>
        public static ReportDataSet GetItems(string xmlCriteria)
        {
            // Passes a null ID list and a cap of -1, so the fetch uses the filter branch with
            // region filtering and reads every matching row. The same XML supplies both the WHERE
            // criteria and the ORDER BY columns.
            return ((WorkorderServiceDetailedReportData)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1))).ds;
        }

        /// <summary>
        /// Fetch Work order and return a reportdataset object
        /// </summary>
        /// <param name="WorkorderID">The unique identifier of the requested object</param>
        public static ReportDataSet GetItem(Guid WorkorderID)
        {
            // Wraps the single ID in a one-element list so a single work order takes the same
            // ID-list path as many. A list with one entry never hits the empty-list shortcut, so
            // this always runs a query.
            return GetListFromIDList(new List<Guid>() { WorkorderID });
        }

        /// <summary>
        /// Fetches the given work orders with no filter text and no cap. The list must not be null,
        /// because its Count is read before anything else.
        /// </summary>
        public static ReportDataSet GetListFromIDList(List<Guid> WorkorderIDList)
        {
            // An empty list returns a dataset with the schema loaded and no rows, and no query is
            // run. The IN-list builder in DataPortal_Fetch removes its final character as a
            // trailing comma, which only works when at least one ID has been written, so this
            // shortcut keeps an empty list away from it.
            if (WorkorderIDList.Count == 0)
            {
                WorkorderServiceDetailedReportData wordata = new WorkorderServiceDetailedReportData();
                wordata.InitDS();
                return wordata.ds;
            }
            else
                return ((WorkorderServiceDetailedReportData)DataPortal.Fetch(new Criteria("", WorkorderIDList, -1))).ds;
        }


        /// <summary>
        /// Creates a fresh ReportDataSet and loads its tables, columns and keys from the XSD
        /// embedded in this assembly. Every Rows.Contains check in DataPortal_Fetch searches by
        /// primary key, so the schema must declare a key on each table's ID column or those checks
        /// throw.
        /// </summary>
        private void InitDS()
        {
            ds = new ReportDataSet();
            //loads schema from embedded xsd file
            Stream s = Assembly.GetExecutingAssembly().GetManifestResourceStream(Assembly.GetExecutingAssembly().GetName().Name + "." + "WorkorderServiceDetailedSchema.xsd");
            // The resource name is the assembly's simple name, a dot, then the file name. Renaming
            // the assembly or moving the XSD into a folder changes the name the stream lookup
            // needs.
            ds.ReadXmlSchema(s);
            // Set on every path that produces a dataset, including the empty one from
            // GetListFromIDList, so callers always receive the header table name on the result.
            ds.ShowOnlyStartingWith = "WorkorderHeader";

        }

        //called by server side DataPortal
        protected override void DataPortal_Fetch(object Criteria)
        {
            // Must run first: every later step writes into ds tables, and a fetch that returns
            // early on the record cap still needs the schema in place.
            InitDS();


            // The DataPortal hands over the object the static methods built; only this nested
            // Criteria type is expected here.
            Criteria crit = (Criteria)Criteria;
            // Captured once so every relative date in the report is measured from the same
            // instant, even when a large read takes a while.
            DateTime dtNow = DBUtil.CurrentWorkingDateTime;
            // Declared outside the try so the finally block can close the reader whether the loop
            // ends normally, returns early on the record cap or throws.
            SafeDataReader dr = null;
            try
            {
                //localized text strings
                //complete
                string COMPLETE = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Complete");
                //incomplete
                string INCOMPLETE = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Incomplete");
                //na
                string NA = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.NotApplicable");


                //for taxes
                TaxCodeList TCLIST = TaxCodeList.GetList();
                //user
                UserPickList USERLIST = UserPickList.GetList(false);
                //rates
                RatePickList RATELIST = RatePickList.GetList(false);
                //loan item
                LoanItemPickList LOANITEMLIST = LoanItemPickList.GetList(false);


                #region localized text
                //loan rate
                string NONE = LocalizedTextTable.GetLocalizedTextDirect("LoanItem.Label.RateNone");
                // Loan rate labels are fetched once per report in the user's language and placed
                // into loan rows by the rate switch further down.
                string HOURLY = LocalizedTextTable.GetLocalizedTextDirect("LoanItem.Label.RateHour");
                string HALFDAY = LocalizedTextTable.GetLocalizedTextDirect("LoanItem.Label.RateHalfDay");
                string DAILY = LocalizedTextTable.GetLocalizedTextDirect("LoanItem.Label.RateDay");
                string WEEKLY = LocalizedTextTable.GetLocalizedTextDirect("LoanItem.Label.RateWeek");
                string MONTHLY = LocalizedTextTable.GetLocalizedTextDirect("LoanItem.Label.RateMonth");
                string YEARLY = LocalizedTextTable.GetLocalizedTextDirect("LoanItem.Label.RateYear");

                // SQL expression for work order age in whole days. It is substituted for the ~AGE~
                // token after the full command text is assembled, so filter or sort text that
                // refers to age resolves to this CASE.
                string AGESQL;
                // Closed work orders measure from creation to last modification, open ones from
                // creation to the database's current time. Example: created 12 days ago and still
                // open gives 12; created then closed 5 days later gives 5 regardless of today. A
                // closed value other than 1 or 0 leaves the expression NULL.
                AGESQL = " CASE AWORKORDER.ACLOSED " +
                        " WHEN 1 THEN DATEDIFF(DAY,AWORKORDER.ACREATED, AWORKORDER.AMODIFIED) " +
                        "  WHEN 0 THEN DATEDIFF(DAY, AWORKORDER.ACREATED, CURRENT_TIMESTAMP) " +
                        " END ";
                #endregion

                //get the data
                DBCommandWrapper cmd = null;
                // One flattened query: the client joins its work orders, each work order its
                // service record and items, and each item its outside service, unit, scheduled
                // users, tasks, parts, labor, travel, loans and expenses. Because these child
                // joins are independent, an item with 3 parts and 2 labor entries yields 6 rows,
                // which is why the loop below adds each record only when its ID is not already in
                // its table. Several output columns are aliased, for example the P-prefixed postal
                // address, so that physical and postal columns can be told apart.
                String readerSQL = "" +
                    //work order
                    "SELECT " +
                    "aWorkorder.aID AS aWorkorderID, " +
                    "aWorkorder.aInternalReferenceNumber,  " +
                    "aWorkorder.aCustomerReferenceNumber,  " +
                    "aContract.aName AS aContractName, " +
                    "ACLIENT.aContractExpires, " +
                    "ACLIENT.aContractID,  " +
                    //client
                    "ACLIENT.ACONTACT, " +
                    "ACLIENT.AEMAIL, " +
                    "ACLIENT.APHONE1, " +
                    "ACLIENT.APHONE2, " +
                    "ACLIENT.APHONE3, " +
                    "ACLIENT.APHONE4, " +
                    "ACLIENT.APHONE5, " +
                    "ACLIENT.ACONTACTNOTES,  " +
                    "aWorkorder.aOnsite, " +
                    "aWorkorder.aClosed,  " +
                    "aWorkorder.aServiceCompleted,  " +
                    "aWorkorder.aCustomerContactName, " +
                    "aWorkorder.aSummary,  " +
                    "aWorkorder.aFromPMID, " +
                    "aWorkorder.aFromQuoteID,  " +
                    "aWorkorder.aCreated, " +
                    "aWorkorder.aModified,  " +


                    "aWorkorderService.aServiceNumber AS aWorkorderNumber, " +
                    "aWorkorderService.aCloseByDate,  " +
                    "aWorkorderService.aServiceDate,  " +
                    "aWorkorderService.aInvoiceNumber,  " +
                    //signature
                    "AWORKORDERSERVICE.ASIGNATURE, " +
                    "AWORKORDERSERVICE.ASIGNED, " +


                    "ACLIENT.aName AS aClientName, " +
                    "ACLIENT.aID AS aClientID,  " +
                    "ACLIENT.aDispatchZoneID, " +
                    "ACLIENT.aClientGroupID,  " +
                    "ACLIENT.aTechNotes AS aClientTechNotes,  " +


                    //client account number
                    "ACLIENT.AACCOUNTNUMBER, " +

                    "aProject.aName AS aProjectName, " +
                    "aProject.aID AS aProjectID,  " +
                    "aRegion.aName AS aRegionName, " +
                    "aRegion.aID AS RegionID, " +
                    "aWorkorderServiceStatus.aName AS aWorkorderStatusName,  " +
                    "aWorkorderServiceStatus.aID AS aWorkorderStatusID,  " +
                    "aWorkorderServiceStatus.AARGB, " +
                    "aWorkorderCategory.aName AS aWorkorderCategoryName, " +
                    "aWorkorderCategory.aID AS aWorkorderCategoryID,  " +

                    "aWorkorderPreventiveMaintenance.aPreventiveMaintenanceNumber,  " +
                    "aWorkorderQuote.aQuoteNumber,  " +
                    "aDispatchZone.aName AS aDispatchZoneName, " +
                    "aClientGroup.aName AS aClientGroupName, " +
                    //client address
                    "aPOSTAL.aDeliveryAddress AS aPDeliveryAddress, " +
                    "aPOSTAL.aCity AS aPCity, " +
                    "aPOSTAL.aStateProv AS aPStateProv, " +
                    "aPOSTAL.aCountryCode AS aPCountryCode, " +
                    "aPOSTAL.aCountry AS aPCountry, " +
                    "aPOSTAL.aPostal AS aPPostal, " +
                    "aPHYSICAL.aDeliveryAddress,  " +
                    "aPHYSICAL.aCity, " +
                    "aPHYSICAL.aStateProv,  " +
                    "aPHYSICAL.aCountryCode, " +
                    "aPHYSICAL.aCountry,  " +
                    "aPHYSICAL.aPostal, " +
                    "aPHYSICAL.aLongitude, " +
                    "aPHYSICAL.aLatitude, " +


                    //head office and its postal address
                    "AHEADOFFICE.ANAME AS AHEADOFFICENAME, " +

                    "aHOPOSTAL.aDeliveryAddress AS aHOPDeliveryAddress, " +
                    "aHOPOSTAL.aCity AS aHOPCity, " +
                    "aHOPOSTAL.aStateProv AS aHOPStateProv, " +
                    "aHOPOSTAL.aCountry AS aHOPCountry, " +
                    "aHOPOSTAL.aPOSTAL AS aHOPPostal, " +
                    "ACLIENT.ABILLHEADOFFICE, " +


                    //work order item
                    "AWORKORDERITEM.aID AS aWorkorderItemID,  " +
                    "AWORKORDERITEM.aTechNotes, " +
                    "AWORKORDERITEM.aCustom0,  " +
                    "AWORKORDERITEM.aCustom9, " +
                    "AWORKORDERITEM.aCustom8,  " +
                    "AWORKORDERITEM.aCustom7,  " +
                    "AWORKORDERITEM.aCustom6, " +
                    "AWORKORDERITEM.aCustom5,  " +
                    "AWORKORDERITEM.aCustom4, " +
                    "AWORKORDERITEM.aCustom3,  " +
                    "AWORKORDERITEM.aCustom2,  " +
                    "AWORKORDERITEM.aCustom1, " +
                    "AWORKORDERITEM.aWarrantyService,  " +
                    "AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, " +
                    "AWORKORDERITEM.aTypeID,  " +
                    "AWORKORDERITEM.aRequestDate, " +
                    "aPriority.aName AS aPriorityName,  " +
                    "aWorkorderItemType.aName AS aTypeName, " +
                    "AWORKORDERITEM.aPriorityID,  " +

                    "AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID,  " +
                    "aWorkorderItemStatus.aName AS aWorkorderItemStatusName, " +
                    "AWORKORDERITEM.aUnitID, " +
                    "aUnitModel.aModelNumber,  " +
                    "aUnitModel.aName AS aUnitModelName, " +
                    "aUnitModelVendor.aName AS aUnitVendorName, " +
                    "aUnit.aSerial, " +
                    "AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, " +
                    "aUnit.aPurchasedDate,  " +
                    "aUnit.aUnitModelID, " +
                    "aUnit.ATEXT1, " +
                    "aUnit.ATEXT2, " +
                    "aUnit.ATEXT3, " +
                    "aUnit.ATEXT4, " +


                    


                    "AWORKORDERITEM.aWorkorderItemUnitServiceTypeID,  " +
                    "aUnitServiceType.aName AS aWIUnitServiceTypeName,  " +

                    "aWorkorderItemOutsideService.aVendorSentToID,  " +
                    "aWorkorderItemOutsideService.aVendorSentViaID,  " +
                    "aWorkorderItemOutsideService.aRMANumber,  " +
                    "aWorkorderItemOutsideService.aTrackingNumber,  " +
                    "aWorkorderItemOutsideService.aRepairCost,  " +
                    "aWorkorderItemOutsideService.aRepairPrice,  " +
                    "aWorkorderItemOutsideService.aShippingCost,  " +
                    "aWorkorderItemOutsideService.aShippingPrice,  " +
                    "aWorkorderItemOutsideService.aDateSent,  " +
                    "aWorkorderItemOutsideService.aDateETA,  " +
                    "aWorkorderItemOutsideService.aDateReturned,  " +
                    "aWorkorderItemOutsideService.aSenderUserID,  " +
                    "aVendorSentToTable.aName AS aVendorSentToName,  " +
                    "aVendorSentViaTable.aName AS aVendorSentViaName,  " +


                    "AUNITMETERREADING.AMETER,  " +



                    //work order item scheduled user
                    "aWorkorderItemScheduledUser.aID AS aWorkorderItemScheduledUserID,  " +
                    "aWorkorderItemScheduledUser.aEstimatedQuantity,  " +
                    "aWorkorderItemScheduledUser.aUserID AS aScheduledUserID, " +
                    "aWorkorderItemScheduledUser.aStartDate,  " +
                    "aWorkorderItemScheduledUser.aStopDate,  " +
                    "aWorkorderItemScheduledUser.aServiceRateID AS aScheduledUserRateID, " +


                    "aWorkorderItemTask.aID AS aWorkorderItemTaskID, " +
                    "aWorkorderItemTask.aWorkorderItemTaskCmpltnType,  " +
                    "aTask.aName AS aTaskName, " +
                    "aTaskGroup.aName AS aTaskGroupName," +
                    //work order item part
                    "aWorkorderItemPart.aID AS aWorkorderItemPartID, " +
                    "aWorkorderItemPart.aPartWarehouseID,  " +
                    "aWorkorderItemPart.aTaxPartSaleID,  " +
                    "aWorkorderItemPart.aDescription AS aWOIPartDescription,  " +
                    "aWorkorderItemPart.aQuantity, " +
                    "aWorkorderItemPart.aCost,  " +
                    "aWorkorderItemPart.aPrice,  " +
                    "aWorkorderItemPart.aDiscount, " +
                    "aWorkorderItemPart.aUsed,  " +
                    "aWorkorderItemPart.aPartID,  " +
                    "aWorkorderItemPart.aQuantityReserved, " +
                    //other part related stuff
                    "aPart.aName AS aPartName, " +
                    "aPart.aPartNumber, " +
                    "aPart.aUPC, " +
                    "aPartWarehouse.aName AS aPartWarehouseName,  " +
                    "aPartSerial.aSerialNumber, " +
                    "aPartManufacturers.aName AS aPartManufacturerName, " +
                    "aPartCategory.aName AS aPartCategoryName, " +
                    "aPartAssembly.aName AS aPartAssemblyName,  " +
                    //work order item labor
                    "aWorkorderItemLabor.aID AS aWorkorderItemLaborID, " +
                    "aWorkorderItemLabor.aUserID AS aWILUserID, " +
                    "aWorkorderItemLabor.aServiceRateID AS aWILRateID, " +
                    "aWorkorderItemLabor.aTaxRateSaleID AS aWILTaxRateSaleID,  " +
                    "aWorkorderItemLabor.aServiceStartDate, " +
                    "aWorkorderItemLabor.aServiceStopDate,  " +
                    "aWorkorderItemLabor.aServiceRateQuantity,  " +
                    "aWorkorderItemLabor.aNoChargeQuantity,  " +
                    "aWorkorderItemLabor.aServiceDetails,  " +
                    "aWorkorderItemLabor.aServiceBankID, " +
                    //travel
                    "aWorkorderItemTravel.aID AS aWorkorderItemTravelID, " +
                    "aWorkorderItemTravel.aUserID AS aWITUserID, " +
                    "aWorkorderItemTravel.aTravelStartDate, " +
                    "aWorkorderItemTravel.aTravelStopDate, " +
                    "aWorkorderItemTravel.aTravelRateID, " +
                    "aWorkorderItemTravel.aTravelDetails, " +
                    "aWorkorderItemTravel.aTravelRateQuantity, " +
                    "aWorkorderItemTravel.aNoChargeQuantity AS aWITNoChargeQuantity, " +
                    "aWorkorderItemTravel.aDistance, " +
                    "aWorkorderItemTravel.aTaxRateSaleID AS aWITTaxRateSaleID, " +
                    //loan item
                    "aWorkorderItemLoan.aID AS aWorkorderItemLoanID, " +
                    "aWorkorderItemLoan.aNotes AS aLoanNotes, " +
                    "aWorkorderItemLoan.aOutDate AS aLoanOutDate, " +
                    "aWorkorderItemLoan.aDueDate AS aLoanDueDate, " +
                    "aWorkorderItemLoan.aReturnDate AS aLoanReturnDate, " +
                    "aWorkorderItemLoan.aCharges AS aLoanCharges, " +
                    "aLoanItem.aName AS aLoanItemName, " +
                    "aLoanItem.aSerial AS aLoanItemSerial, " +
                    "aWorkorderItemLoan.aTaxCodeID AS aLoanTaxCodeID,  " +
                    "aWorkorderItemLoan.aRate AS aWorkorderItemLoanRate,  " +
                    "aWorkorderItemLoan.aQuantity AS aWorkorderItemLoanQuantity,  " +
                    "aWorkorderItemLoan.aLoanItemID AS aLoanItemID,  " +
                    //miscexpense
                    "aWorkorderItemMiscExpense.aID AS aWorkorderItemMiscExpenseID, " +
                    "aWorkorderItemMiscExpense.aTotalCost,  " +
                    "aWorkorderItemMiscExpense.aChargeAmount,  " +
                    "aWorkorderItemMiscExpense.aDescription AS aWIEDescription, " +
                    "aWorkorderItemMiscExpense.aTaxPaid,  " +
                    "aWorkorderItemMiscExpense.aChargeTaxCodeID,  " +
                    "aWorkorderItemMiscExpense.aName AS aWIEName, " +
                    "aWorkorderItemMiscExpense.aReimburseUser,  " +
                    "aWorkorderItemMiscExpense.aUserID AS aWIEUserID, " +
                    "aWorkorderItemMiscExpense.aChargeToClient " +

                    //===============================
                    "FROM  ACLIENT " +
                    //client stuff
                    "LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID) " +
                    "LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID) " +
                    //work order
                    "INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID) " +
                    "LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID) " +
                    "LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID) " +
                    "LEFT OUTER JOIN AWORKORDERQUOTE ON (AWORKORDER.AFROMQUOTEID=AWORKORDERQUOTE.AID) " +
                    "LEFT OUTER JOIN AWORKORDERPREVENTIVEMAINTENANCE ON (AWORKORDER.AFROMPMID=AWORKORDERPREVENTIVEMAINTENANCE.AID) " +
                    //work order service
                    "INNER JOIN AWORKORDERSERVICE ON (AWORKORDERSERVICE.AWORKORDERID=AWORKORDER.AID) " +
                    //client addresses
                    "LEFT OUTER JOIN AADDRESS aPHYSICAL ON (ACLIENT.AID=aPHYSICAL.AROOTOBJECTID) " +
                    "LEFT OUTER JOIN AADDRESS aPOSTAL ON (ACLIENT.AID=aPOSTAL.AROOTOBJECTID) " +

                    //project
                    "LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID) " +
                    //workorder service status
                    "LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderServiceStatus ON (AWORKORDERSERVICE.AWORKORDERSTATUSID=aWorkorderServiceStatus.AID) " +
                    //work order items
                    "LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID) " +


                    //outside service info
                    "LEFT OUTER JOIN AWORKORDERITEMOUTSIDESERVICE ON (AWORKORDERITEM.AID=AWORKORDERITEMOUTSIDESERVICE.AWORKORDERITEMID) " +
                    //workorder item status
                    "LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID) " +
                    //vendors outside service
                    "LEFT OUTER JOIN AVENDOR aVendorSentToTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTTOID=aVendorSentToTable.AID) " +
                    "LEFT OUTER JOIN AVENDOR aVendorSentViaTable ON (AWORKORDERITEMOUTSIDESERVICE.AVENDORSENTVIAID=aVendorSentViaTable.AID) " +

                    //priority and task types
                    "LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID) " +
                    "LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID) " +
                    "LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID) " +
                    //unit and unit model and assoc info
                    "LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID) " +
                    "LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID) " +
                    "LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID) " +
                    

                    //start-stop-complete info
                    //--scheduled users
                    "LEFT OUTER JOIN AWORKORDERITEMSCHEDULEDUSER ON (AWORKORDERITEM.AID=AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID) " +
                    //--tasks
                    "LEFT OUTER JOIN AWORKORDERITEMTASK ON (AWORKORDERITEM.AID=AWORKORDERITEMTASK.AWORKORDERITEMID) " +
                    "LEFT OUTER JOIN ATASK ON (AWORKORDERITEMTASK.ATASKID=ATASK.AID) " +
                    "LEFT OUTER JOIN ATASKGROUP ON (AWORKORDERITEMTASK.ATASKGROUPID=ATASKGROUP.AID) " +
                    //--parts
                    "LEFT OUTER JOIN AWORKORDERITEMPART ON (AWORKORDERITEM.AID=AWORKORDERITEMPART.AWORKORDERITEMID) " +
                    "LEFT JOIN APART ON (AWORKORDERITEMPART.APARTID=APART.AID) " +

                    "LEFT JOIN APARTWAREHOUSE ON (AWORKORDERITEMPART.APARTWAREHOUSEID=APARTWAREHOUSE.AID) " +
                    "LEFT OUTER JOIN APARTSERIAL ON (AWORKORDERITEMPART.APARTSERIALID=APARTSERIAL.AID) " +
                    "LEFT OUTER JOIN AVENDOR aPartManufacturers ON (APART.AMANUFACTURERID=aPartManufacturers.AID) " +
                    "LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID) " +
                    "LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID) " +
                    //--labor
                    "LEFT OUTER JOIN AWORKORDERITEMLABOR ON (AWORKORDERITEM.AID=AWORKORDERITEMLABOR.AWORKORDERITEMID) " +
                    //--travel
                    "LEFT OUTER JOIN AWORKORDERITEMTRAVEL ON (AWORKORDERITEM.AID=AWORKORDERITEMTRAVEL.AWORKORDERITEMID) " +
                    //--loan
                    "LEFT OUTER JOIN AWORKORDERITEMLOAN ON (AWORKORDERITEM.AID=AWORKORDERITEMLOAN.AWORKORDERITEMID) " +
                    "LEFT OUTER JOIN ALOANITEM ON (AWORKORDERITEMLOAN.ALOANITEMID=ALOANITEM.AID) " +
                    //--miscexpense
                    "LEFT OUTER JOIN AWORKORDERITEMMISCEXPENSE ON (AWORKORDERITEM.AID=AWORKORDERITEMMISCEXPENSE.AWORKORDERITEMID) " +

                    

                    //head office and address
                    "LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID) " +
                    "LEFT OUTER JOIN AADDRESS aHOPOSTAL ON (AHEADOFFICE.AID=aHOPOSTAL.AROOTOBJECTID) " +

                    //unit meter reading
                    "LEFT OUTER JOIN AUNITMETERREADING ON (AWORKORDERITEM.AID = AUNITMETERREADING.AWORKORDERITEMID) " +
                    //contract name
                    "LEFT OUTER JOIN aContract ON ACLIENT.aContractID = aContract.aID " +  //New field in version 6.1

                    //no return customer transactions
                    "WHERE (aWorkorder.aWorkorderType = 1) " +
                    //and this fixes issue with not able to get to the other addresses
                    "AND (aPOSTAL.AADDRESSTYPE IS NULL OR aPOSTAL.AADDRESSTYPE = 1) " +
                    "AND (aPHYSICAL.AADDRESSTYPE IS NULL OR aPHYSICAL.AADDRESSTYPE = 2) " +
                    //head office postal address
                    "AND (aHOPOSTAL.AADDRESSTYPE IS NULL OR aHOPOSTAL.AADDRESSTYPE = 1) ";

                // Turns the grid criteria XML into extra SQL conditions and an ORDER BY clause.
                // Both are computed on every fetch, but the ID-list branch uses only the sort
                // order.
                string tmpSql = AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false);//false means add where clause not and clause
                // The ORDER BY text is appended after the WHERE conditions in both branches, so it
                // must stay the last part of the command.
                string sqlOrderBy = AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);

                // The query joins AWORKORDERSTATUS only under the aliases aWorkorderServiceStatus
                // and aWorkorderItemStatus, so a condition written against the bare table name
                // would not resolve. Rewriting it targets the service status, which is the status
                // shown on the header row.
                tmpSql = tmpSql.Replace("AWORKORDERSTATUS.ANAME", "AWORKORDERSERVICESTATUS.ANAME");
                // The same alias rewrite applied to the sort clause so sorting by status uses the
                // service status join.
                sqlOrderBy = sqlOrderBy.Replace("AWORKORDERSTATUS.ANAME", "AWORKORDERSERVICESTATUS.ANAME");



                // A non-null list selects by work order ID. In this branch the grid filter and the
                // region filter are not added; only the sort order from the criteria XML follows
                // the ID condition.
                if (crit.IDList != null)
                {
                    // Builds an IN clause from the IDs. Each GUID is written in upper case,
                    // wrapped in braces and quotes and followed by a comma, so two IDs produce AND
                    // (aWorkorder.aID in ('{A…}','{B…}')), with the final comma removed before the
                    // closing parentheses.
                    StringBuilder sbCriteria = new StringBuilder();
                    sbCriteria.Append(" AND (aWorkorder.aID in (");
                    foreach (Guid uid in crit.IDList)
                    {
                        sbCriteria.Append("'");//sql server needs the ticks
                        sbCriteria.Append("{");//firebird want squiggly open brace
                        sbCriteria.Append(uid.ToString().ToUpperInvariant());
                        sbCriteria.Append("}");
                        sbCriteria.Append("',");
                    }
                    // Removes the comma written after the last ID. This relies on at least one ID
                    // being in the list; with none, the removed character would be the opening
                    // parenthesis.
                    sbCriteria.Length -= 1;//chop off last comma
                    sbCriteria.Append(")) ");//close paren twice
                    // Condition order matters: the base query already ends inside its WHERE
                    // clause, so the AND condition is appended before the ORDER BY text.
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(readerSQL + sbCriteria.ToString() + sqlOrderBy);
                }
                else//filter
                {
                    // AADDRESS is joined twice under the aliases aPHYSICAL and aPOSTAL, so a
                    // filter on AADDRESS.APOSTAL has no table to bind to. It is mapped to the
                    // physical address, the one whose columns fill the plain address fields on the
                    // header row.
                    tmpSql = tmpSql.Replace("AADDRESS.APOSTAL", "APHYSICAL.APOSTAL");
                    sqlOrderBy = sqlOrderBy.Replace("AADDRESS.APOSTAL", "APHYSICAL.APOSTAL");

                    // The filter conditions and sort order are appended to the base query and the
                    // whole text goes through DBUtil.AddRegionFilter before the command is
                    // created, so region limits apply only to filtered fetches.
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(readerSQL + tmpSql + " " + sqlOrderBy));
                }

                // Runs after the command text is complete, so a ~AGE~ token anywhere in the base
                // query, the filter or the sort clause is replaced by the age expression.
                cmd.Command.CommandText = cmd.Command.CommandText.Replace("~AGE~", AGESQL);
                // CommandTimeout is in seconds, so the query may run up to two minutes before
                // ADO.NET abandons it.
                cmd.Command.CommandTimeout = 120;//longer period than default so as to allow for complicated queries like this one with age and so on ... !



                // The reader is wrapped in CSLA's SafeDataReader, which returns default values
                // such as empty strings, zero and Guid.Empty for database nulls. Many outer-joined
                // columns are null on most rows, and the conversions below depend on getting those
                // defaults.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));



                // Reused for whichever table's new row is being filled in the current section of
                // the loop.
                DataRow dtrow = null;
                // Counts header rows added so far and is checked against MaxRecords whenever a new
                // work order appears.
                int iwocount = 0;

                // Ordinals for the header columns are looked up once before the loop and reused on
                // every row; the child sections below look columns up by name on each call
                // instead.
                int aWorkorderID_Idx = dr.GetOrdinal("aWorkorderID");
                int aClientName_Idx = dr.GetOrdinal("aClientName");
                //contract
                int aContractName_Idx = dr.GetOrdinal("aContractName");
                int aContractExpires_Idx = dr.GetOrdinal("aContractExpires");

                // Several names here differ from the SELECT list only by letter case, for example
                // aContact against ACONTACT, so these lookups depend on the provider matching
                // column names without regard to case.
                int aClientContact_Idx = dr.GetOrdinal("aContact");
                int aClientEmail_Idx = dr.GetOrdinal("aEmail");
                int aClientContactNotes_Idx = dr.GetOrdinal("aContactNotes");
                int aClientPhone1_Idx = dr.GetOrdinal("aPhone1");
                int aClientPhone2_Idx = dr.GetOrdinal("aPhone2");
                int aClientPhone3_Idx = dr.GetOrdinal("aPhone3");
                int aClientPhone4_Idx = dr.GetOrdinal("aPhone4");
                int aClientPhone5_Idx = dr.GetOrdinal("aPhone5");
                // aSummary is the work order summary; the item summary is aliased
                // aWORKORDERITEMSUMMARY so the two do not collide.
                int aWorkorderSummary_Idx = dr.GetOrdinal("aSummary");
                int aQuoteNumber_Idx = dr.GetOrdinal("aQuoteNumber");
                int aPreventiveMaintenanceNumber_Idx = dr.GetOrdinal("aPreventiveMaintenanceNumber");
                int aProjectName_Idx = dr.GetOrdinal("aProjectName");
                int aRegionName_Idx = dr.GetOrdinal("aRegionName");
                int aWorkorderStatusName_Idx = dr.GetOrdinal("aWorkorderStatusName");
                int aWorkorderStatusARGB_Idx = dr.GetOrdinal("AARGB");
                int aWorkorderCategoryName_Idx = dr.GetOrdinal("aWorkorderCategoryName");
                int aWorkorderInternalReferenceNumber_Idx = dr.GetOrdinal("aInternalReferenceNumber");
                int aWorkorderCustomerReferenceNumber_Idx = dr.GetOrdinal("aCustomerReferenceNumber");
                int aWorkorderCustomerContactName_Idx = dr.GetOrdinal("aCustomerContactName");
                int aWorkorderCreated_Idx = dr.GetOrdinal("aCreated");
                int aWorkorderModified_Idx = dr.GetOrdinal("aModified");
                int aWorkorderServiceDate_Idx = dr.GetOrdinal("aServiceDate");
                int aWorkorderInvoiceNumber_Idx = dr.GetOrdinal("aInvoiceNumber");
                int aWorkorderOnsite_Idx = dr.GetOrdinal("aOnsite");
                int aWorkorderServiceCompleted_Idx = dr.GetOrdinal("aServiceCompleted");
                int aWorkorderClosed_Idx = dr.GetOrdinal("aClosed");
                int aClientGroupName_Idx = dr.GetOrdinal("aClientGroupName");
                int aDispatchZoneName_Idx = dr.GetOrdinal("aDispatchZoneName");
                int aWorkorderCloseby_Idx = dr.GetOrdinal("aCloseByDate");
                int aWorkorderNumber_Idx = dr.GetOrdinal("aWorkorderNumber");
                // The unaliased address columns come from the aPHYSICAL join, so these indexes
                // read the physical address; the postal address is read through the P-prefixed
                // aliases below.
                int aClientDeliveryAddress_Idx = dr.GetOrdinal("aDeliveryAddress");
                int aClientCity_Idx = dr.GetOrdinal("aCity");
                int aClientStateProv_Idx = dr.GetOrdinal("aStateProv");
                int aClientCountry_Idx = dr.GetOrdinal("aCountry");
                int aClientPostal_Idx = dr.GetOrdinal("aPostal");
                int aClientLatitude_Idx = dr.GetOrdinal("aLatitude");
                int aClientLongitude_Idx = dr.GetOrdinal("aLongitude");
                //client postal address
                int aClientPostalDeliveryAddress_Idx = dr.GetOrdinal("aPDeliveryAddress");
                // Postal address ordinals, read from the aPOSTAL join through its P-prefixed
                // aliases.
                int aClientPostalCity_Idx = dr.GetOrdinal("aPCity");
                int aClientPostalStateProv_Idx = dr.GetOrdinal("aPStateProv");
                int aClientPostalCountry_Idx = dr.GetOrdinal("aPCountry");
                int aClientPostalPostal_Idx = dr.GetOrdinal("aPPostal");
                //client tech notes
                int aClientTechNotes_Idx = dr.GetOrdinal("aClientTechNotes");
                //Account number for user to enter
                int aClientAccountNumber_Idx = dr.GetOrdinal("AACCOUNTNUMBER");
                //head office information
                int aHeadOfficeName_Idx = dr.GetOrdinal("AHEADOFFICENAME");
                //head office postal address
                int aHOPDeliveryAddress_Idx = dr.GetOrdinal("aHOPDeliveryAddress");
                int aHOPCity_Idx = dr.GetOrdinal("aHOPCity");
                int aHOPStateProv_Idx = dr.GetOrdinal("aHOPStateProv");
                int aHOPCountry_Idx = dr.GetOrdinal("aHOPCountry");
                int aHOPPostalCode_Idx = dr.GetOrdinal("aHOPPostal");

                // Ordinal of the client flag that marks billing to the head office, copied as a
                // boolean onto the header row.
                int aClientBillHeadOffice_Idx = dr.GetOrdinal("ABILLHEADOFFICE");

                //signature
                int aSignature_Idx = dr.GetOrdinal("ASIGNATURE");
                // The signature date comes from the server side and is converted to local time
                // below; the client-side capture time comes from decoding the signature itself.
                int aSignatureDate_Idx = dr.GetOrdinal("ASIGNED");

                // One signature object serves every header row; it is cleared before each use so
                // values from the previous work order cannot carry over.
                AySignature sig = new AySignature();

                // Each reader row is one combination of a work order with one record from each
                // child join. Every section below checks its own table by primary key, so a record
                // repeated across many rows is added once, from the first row that carries it.
                while (dr.Read())
                {
                    //=============================================================
                    if (!ds.Tables["WorkorderHeader"].Rows.Contains(dr.GetGuid(aWorkorderID_Idx)))
                    {
                        // The cap is checked only when a new work order is about to be added.
                        // Example: with MaxRecords 2, the first row carrying a third work order ID
                        // returns here, so that work order adds no header and none of its
                        // children, while earlier rows for the first two are all kept. The return
                        // passes through the finally block, which closes the reader.
                        if (crit.MaxRecords > 0 && iwocount == crit.MaxRecords)
                            return; //from GetItems()

                        // Header values come from the first row read for this work order. If
                        // several service records join to one work order, the later ones do not
                        // change this row.
                        dtrow = ds.Tables["WorkorderHeader"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid(aWorkorderID_Idx);
                        // The primary key is set before any other column; the Contains check above
                        // relies on this key for every later row of the same work order.
                        dtrow["LT_O_Client"] = dr.GetString(aClientName_Idx);

                        //signature
                        sig.Clear();//!important to clear old signature
                        // ClientCapturedDateTime and SignatureBitmapAsByteArray are read from the
                        // same object straight after this assignment, so the code must be set
                        // first. An empty column gives an empty code after the Clear call.
                        sig.SignatureCode = dr.GetString(aSignature_Idx);
                        // Stored as text: the server signing time converted to local time, then
                        // formatted through SmartDate.
                        dtrow["SignatureHostDate"] = DBUtil.ToLocal(dr.GetSmartDate(aSignatureDate_Idx)).ToString();//kind unspec so convert to local
                        // Wrapped in SmartDate before formatting, the same form used for the host
                        // date above.
                        dtrow["SignatureClientDate"] = new SmartDate(sig.ClientCapturedDateTime).ToString();
                        // The decoded signature image is stored as a byte array for the report to
                        // render.
                        dtrow["SignatureImage"] = sig.SignatureBitmapAsByteArray;

                        //contract
                        dtrow["LT_O_Contract"] = dr.GetString(aContractName_Idx);
                        // Converts the contract expiry to local time and keeps the Date value the
                        // SmartDate exposes.
                        dtrow["LT_Client_Label_ContractExpires"] = DBUtil.ToLocal(dr.GetSmartDate(aContractExpires_Idx)).Date;

                        //client contact information
                        dtrow["LT_Client_Label_Contact"] = dr.GetString(aClientContact_Idx);
                        dtrow["LT_Client_Label_Email"] = dr.GetString(aClientEmail_Idx);
                        dtrow["LT_Client_Label_ContactNotes"] = dr.GetString(aClientContactNotes_Idx);
                        dtrow["LT_Client_Label_Phone1"] = dr.GetString(aClientPhone1_Idx);
                        dtrow["LT_Client_Label_Phone2"] = dr.GetString(aClientPhone2_Idx);
                        dtrow["LT_Client_Label_Phone3"] = dr.GetString(aClientPhone3_Idx);
                        dtrow["LT_Client_Label_Phone4"] = dr.GetString(aClientPhone4_Idx);
                        dtrow["LT_Client_Label_Phone5"] = dr.GetString(aClientPhone5_Idx);



                        //work order data
                        dtrow["LT_Workorder_Label_Summary"] = dr.GetString(aWorkorderSummary_Idx);
                        // An outer join with no quote gives a null number, which the reader
                        // returns as 0, so 0 is shown as an empty string rather than a quote
                        // number. The same rule applies to the preventive maintenance number
                        // below.
                        dtrow["LT_Workorder_Label_FromQuoteID"] = (dr.GetInt32(aQuoteNumber_Idx) == 0 ? "" : dr.GetInt32(aQuoteNumber_Idx).ToString());
                        dtrow["LT_Workorder_Label_FromPMID"] = (dr.GetInt32(aPreventiveMaintenanceNumber_Idx) == 0 ? "" : dr.GetInt32(aPreventiveMaintenanceNumber_Idx).ToString());
                        dtrow["LT_O_Project"] = dr.GetString(aProjectName_Idx);
                        dtrow["LT_O_Region"] = dr.GetString(aRegionName_Idx);
                        dtrow["LT_O_WorkorderStatus"] = dr.GetString(aWorkorderStatusName_Idx);
                        // The status colour is stored as a raw integer; a work order without a
                        // service status gets 0 from the null.
                        dtrow["LT_WorkorderStatus_Label_ARGB"] = dr.GetInt32(aWorkorderStatusARGB_Idx);

                        dtrow["LT_O_WorkorderCategory"] = dr.GetString(aWorkorderCategoryName_Idx);
                        dtrow["LT_Workorder_Label_InternalReferenceNumber"] = dr.GetString(aWorkorderInternalReferenceNumber_Idx);
                        dtrow["LT_Workorder_Label_CustomerReferenceNumber"] = dr.GetString(aWorkorderCustomerReferenceNumber_Idx);
                        dtrow["LT_Workorder_Label_CustomerContactName"] = dr.GetString(aWorkorderCustomerContactName_Idx);
                        // Created, modified, service and close-by dates are all converted from the
                        // database's stored time to local time before the Date value is stored.
                        dtrow["LT_Workorder_Label_Created"] = DBUtil.ToLocal(dr.GetSmartDate(aWorkorderCreated_Idx)).Date;
                        dtrow["LT_Workorder_Label_Modified"] = DBUtil.ToLocal(dr.GetSmartDate(aWorkorderModified_Idx)).Date;
                        dtrow["LT_WorkorderService_Label_ServiceDate"] = DBUtil.ToLocal(dr.GetSmartDate(aWorkorderServiceDate_Idx)).Date;
                        // Relative text for the service date, measured against the dtNow captured
                        // once at the start of the fetch.
                        dtrow["LT_WorkorderService_Label_ServiceDateRelative"] = rtfm.Format(dtNow, DBUtil.ToLocal(dr.GetSmartDate(aWorkorderServiceDate_Idx)));

                        dtrow["LT_WorkorderService_Label_InvoiceNumber"] = dr.GetString(aWorkorderInvoiceNumber_Idx);
                        // Onsite, service completed and closed flags become plain booleans, with
                        // null read as false.
                        dtrow["LT_Workorder_Label_Onsite"] = dr.GetBoolean(aWorkorderOnsite_Idx);
                        dtrow["LT_Workorder_Label_ServiceCompleted"] = dr.GetBoolean(aWorkorderServiceCompleted_Idx);
                        dtrow["LT_Workorder_Label_Closed"] = dr.GetBoolean(aWorkorderClosed_Idx);
                        dtrow["LT_O_ClientGroup"] = dr.GetString(aClientGroupName_Idx);
                        dtrow["LT_O_DispatchZone"] = dr.GetString(aDispatchZoneName_Idx);
                        dtrow["LT_WorkorderService_Label_CloseByDate"] = DBUtil.ToLocal(dr.GetSmartDate(aWorkorderCloseby_Idx)).Date;
                        // The service number is stored as text in LT_O_Workorder, the column
                        // IDField names.
                        dtrow["LT_O_Workorder"] = dr.GetInt32(aWorkorderNumber_Idx).ToString();
                        // Physical address fields; their ordinals point at the unaliased columns
                        // from the aPHYSICAL join.
                        dtrow["LT_Address_Label_DeliveryAddress"] = dr.GetString(aClientDeliveryAddress_Idx);
                        dtrow["LT_Address_Label_City"] = dr.GetString(aClientCity_Idx);
                        dtrow["LT_Address_Label_StateProv"] = dr.GetString(aClientStateProv_Idx);
                        dtrow["LT_Address_Label_Country"] = dr.GetString(aClientCountry_Idx);
                        dtrow["LT_Address_Label_Postal"] = dr.GetString(aClientPostal_Idx);
                        // Latitude and longitude are read as decimals and formatted to text
                        // through Address helpers; a client with no physical address reads as 0.
                        dtrow["LT_Address_Label_Latitude"] = Address.LatitudeToString(dr.GetDecimal(aClientLatitude_Idx));
                        dtrow["LT_Address_Label_Longitude"] = Address.LongitudeToString(dr.GetDecimal(aClientLongitude_Idx));

                        //client postal address
                        dtrow["LT_Address_Label_PostalDeliveryAddress"] = dr.GetString(aClientPostalDeliveryAddress_Idx);
                        // Postal address fields, filled from the P-prefixed aliases of the aPOSTAL
                        // join.
                        dtrow["LT_Address_Label_PostalCity"] = dr.GetString(aClientPostalCity_Idx);
                        dtrow["LT_Address_Label_PostalStateProv"] = dr.GetString(aClientPostalStateProv_Idx);
                        dtrow["LT_Address_Label_PostalCountry"] = dr.GetString(aClientPostalCountry_Idx);
                        dtrow["LT_Address_Label_PostalPostal"] = dr.GetString(aClientPostalPostal_Idx);
                        //client tech notes
                        dtrow["LT_Client_Label_TechNotes"] = dr.GetString(aClientTechNotes_Idx);

                        //Account number
                        dtrow["LT_Client_Label_AccountNumber"] = dr.GetString(aClientAccountNumber_Idx);
                        //head office information
                        dtrow["LT_O_HeadOffice"] = dr.GetString(aHeadOfficeName_Idx);

                        //head office postal address
                        dtrow["HO_Address"] = dr.GetString(aHOPDeliveryAddress_Idx);
                        // Head office postal address, taken from the aHOPOSTAL join, which the
                        // WHERE clause limits to address type 1 or none.
                        dtrow["HO_City"] = dr.GetString(aHOPCity_Idx);
                        dtrow["HO_StateProv"] = dr.GetString(aHOPStateProv_Idx);
                        dtrow["HO_Country"] = dr.GetString(aHOPCountry_Idx);
                        dtrow["HO_PostalCode"] = dr.GetString(aHOPPostalCode_Idx);




                        // The client's bill-head-office flag is copied as a boolean; reports can
                        // combine it with the head office address fields above.
                        dtrow["LT_Client_Label_BillHeadOffice"] = dr.GetBoolean(aClientBillHeadOffice_Idx);
                        //==================================
                        ds.Tables["WorkorderHeader"].Rows.Add(dtrow);
                        // Incremented only after the row is added, so the cap check compares the
                        // number of headers already in the table.
                        iwocount++;
                    }
                    //**************************************************************
                    //child workorder item record
                    if (!ds.Tables["WorkorderItem"].Rows.Contains(dr.GetGuid("aWorkorderItemID")))
                    {

                        // One item row per work order item, linked to its header by WorkorderID;
                        // the tables filled below link to this row through WorkorderItemID.
                        dtrow = ds.Tables["WorkorderItem"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemID");
                        //other stuff
                        dtrow["WorkorderID"] = dr.GetGuid("aWorkorderID");
                        // The item's own summary, read through its alias so it is not confused
                        // with the work order summary.
                        dtrow["LT_WorkorderItem_Label_Summary"] = dr.GetString("aWORKORDERITEMSUMMARY");
                        dtrow["LT_WorkorderItem_Label_RequestDate"] = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate")).Date;
                        dtrow["LT_WorkorderItem_Label_PriorityID"] = dr.GetString("aPriorityName");

                        dtrow["LT_WorkorderItem_Label_TypeID"] = dr.GetString("aTypeName");
                        dtrow["LT_WorkorderItem_Label_WorkorderStatusID"] = dr.GetString("aWorkorderItemStatusName");
                        // The unit display text is built from model number, model name, vendor,
                        // serial and description using the global default unit name format, so
                        // changing that setting changes every report's unit text.
                        dtrow["LT_Unit_Label_Serial"] =
                            Unit.UnitNameFormatter(
                            dr.GetString("aModelNumber"),
                            dr.GetString("aUnitModelName"),
                            dr.GetString("aUnitVendorName"),
                            dr.GetString("aSerial"),
                            dr.GetString("AUNITDESCRIPTION"),//7.2 addition
                            AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat);
                        // Unit purchase date, converted to local time like the other dates.
                        dtrow["LT_Unit_Label_PurchasedDate"] = DBUtil.ToLocal(dr.GetSmartDate("aPurchasedDate")).Date;

                        //text unit fields
                        dtrow["LT_Unit_Label_Text1"] = dr.GetString("ATEXT1");
                        dtrow["LT_Unit_Label_Text2"] = dr.GetString("ATEXT2");
                        dtrow["LT_Unit_Label_Text3"] = dr.GetString("ATEXT3");
                        dtrow["LT_Unit_Label_Text4"] = dr.GetString("ATEXT4");





                        // Unit model name, filled directly and also passed above into the
                        // formatted unit text.
                        dtrow["LT_O_UnitModel"] = dr.GetString("aUnitModelName");

                        //unit service type
                        dtrow["LT_O_UnitServiceType"] = dr.GetString("aWIUnitServiceTypeName");


                        //outside service
                        dtrow["LT_WorkorderItemOutsideService_Label_VendorSentToID"] = dr.GetString("aVendorSentToName");
                        dtrow["LT_WorkorderItemOutsideService_Label_VendorSentViaID"] = dr.GetString("aVendorSentViaName");
                        // Sender name comes from the user pick list loaded before the query,
                        // indexed by the sender's ID.
                        dtrow["LT_WorkorderItemOutsideService_Label_SenderUserID"] = USERLIST[dr.GetGuid("aSenderUserID")];
                        dtrow["LT_WorkorderItemOutsideService_Label_RMANumber"] = dr.GetString("aRMANumber");
                        dtrow["LT_WorkorderItemOutsideService_Label_TrackingNumber"] = dr.GetString("aTrackingNumber");
                        dtrow["LT_WorkorderItemOutsideService_Label_RepairCost"] = dr.GetDecimal("aRepairCost");
                        dtrow["LT_WorkorderItemOutsideService_Label_RepairPrice"] = dr.GetDecimal("aRepairPrice");
                        dtrow["LT_WorkorderItemOutsideService_Label_ShippingCost"] = dr.GetDecimal("aShippingCost");
                        dtrow["LT_WorkorderItemOutsideService_Label_ShippingPrice"] = dr.GetDecimal("aShippingPrice");
                        dtrow["LT_WorkorderItemOutsideService_Label_DateSent"] = DBUtil.ToLocal(dr.GetSmartDate("aDateSent")).Date;
                        dtrow["LT_WorkorderItemOutsideService_Label_DateETA"] = DBUtil.ToLocal(dr.GetSmartDate("aDateETA")).Date;
                        dtrow["LT_WorkorderItemOutsideService_Label_DateReturned"] = DBUtil.ToLocal(dr.GetSmartDate("aDateReturned")).Date;

                        //misc
                        dtrow["LT_WorkorderItem_Label_TechNotes"] = dr.GetString("aTechNotes");
                        dtrow["LT_WorkorderItem_Label_WarrantyService"] = dr.GetBoolean("aWarrantyService");
                        dtrow["LT_WorkorderItem_Label_Custom1"] = dr.GetString("aCustom1");
                        dtrow["LT_WorkorderItem_Label_Custom2"] = dr.GetString("aCustom2");
                        dtrow["LT_WorkorderItem_Label_Custom3"] = dr.GetString("aCustom3");
                        dtrow["LT_WorkorderItem_Label_Custom4"] = dr.GetString("aCustom4");
                        dtrow["LT_WorkorderItem_Label_Custom5"] = dr.GetString("aCustom5");
                        dtrow["LT_WorkorderItem_Label_Custom6"] = dr.GetString("aCustom6");
                        dtrow["LT_WorkorderItem_Label_Custom7"] = dr.GetString("aCustom7");
                        dtrow["LT_WorkorderItem_Label_Custom8"] = dr.GetString("aCustom8");
                        dtrow["LT_WorkorderItem_Label_Custom9"] = dr.GetString("aCustom9");
                        dtrow["LT_WorkorderItem_Label_Custom0"] = dr.GetString("aCustom0");

                        // Meter reading for the item from the AUNITMETERREADING join, read as a
                        // 64-bit integer; with several readings for one item only the first row's
                        // value is kept.
                        dtrow["LT_UnitMeterReading_Label_Meter"] = dr.GetInt64("aMeter");
                        //==================================
                        ds.Tables["WorkorderItem"].Rows.Add(dtrow);

                    }
                    //**************************************************************
                    //workorder item scheduled user record
                    if (!ds.Tables["WorkorderItemScheduledUser"].Rows.Contains(dr.GetGuid("aWorkorderItemScheduledUserID")))
                    {

                        // Scheduled user rows are keyed by their own ID and linked to the item, so
                        // each assignment appears once however many part or labor rows it was
                        // joined with.
                        dtrow = ds.Tables["WorkorderItemScheduledUser"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemScheduledUserID");
                        //other stuff
                        dtrow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // Estimated quantity is copied as a decimal with no calculation applied.
                        dtrow["LT_WorkorderItemScheduledUser_Label_EstimatedQuantity"] = dr.GetDecimal("aEstimatedQuantity");
                        Guid i_aScheduledUserID = dr.GetGuid("aScheduledUserID");
                        // The user name comes from the pick list loaded before the query, not from
                        // a join.
                        dtrow["LT_WorkorderItemScheduledUser_Label_UserID"] = USERLIST[i_aScheduledUserID];
                        // Relative text for the scheduled start, measured against the same dtNow
                        // as the header's relative service date.
                        dtrow["LT_WorkorderItemScheduledUser_Label_StartDateRelative"] = rtfm.Format(dtNow, DBUtil.ToLocal(dr.GetSmartDate("aStartDate")));
                        dtrow["LT_WorkorderItemScheduledUser_Label_StartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aStartDate")).Date;
                        dtrow["LT_WorkorderItemScheduledUser_Label_StopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aStopDate")).Date;
                        Guid i_aScheduledUserRateID = dr.GetGuid("aScheduledUserRateID");
                        // Guid.Empty means no rate: either none was set or the reader turned a
                        // null into Guid.Empty. Only a real ID is looked up in the rate list.
                        if (i_aScheduledUserRateID != Guid.Empty)
                        {
                            // The rate list supplies both the rate name and its account number.
                            RatePickList.RatePickListInfo RatePLI = RATELIST[i_aScheduledUserRateID];
                            dtrow["LT_WorkorderItemScheduledUser_Label_ServiceRateID"] = RatePLI.Name;
                            dtrow["LT_Rate_Label_AccountNumber"] = RatePLI.AccountNumber;
                        }
                        else
                            dtrow["LT_WorkorderItemScheduledUser_Label_ServiceRateID"] = "";

                        //==================================
                        ds.Tables["WorkorderItemScheduledUser"].Rows.Add(dtrow);
                    }
                    //**************************************************************
                    //workorder item tasks record
                    if (!ds.Tables["WorkorderItemTask"].Rows.Contains(dr.GetGuid("aWorkorderItemTaskID")))
                    {
                        // Task rows are keyed by task ID and linked to their item.
                        dtrow = ds.Tables["WorkorderItemTask"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemTaskID");
                        //==================================
                        //other stuff
                        dtrow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");

                        // The completion type is stored as a small integer and cast to the enum.
                        WorkorderItemTaskCompletionTypes i_aWITCompletionType = (WorkorderItemTaskCompletionTypes)dr.GetInt16("aWorkorderItemTaskCmpltnType");
                        // Maps the completion type to a localized label: Incomplete and Complete
                        // get their own text, and any other value falls to the default.
                        switch (i_aWITCompletionType)
                        {
                            case WorkorderItemTaskCompletionTypes.Incomplete:
                                dtrow["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = INCOMPLETE;
                                break;
                            case WorkorderItemTaskCompletionTypes.Complete:
                                dtrow["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = COMPLETE;
                                break;
                            // Every value other than Incomplete and Complete, including 0 from a
                            // null column, shows the not-applicable label.
                            default:
                                dtrow["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = NA;
                                break;

                        }

                        // Task and task group names come from the ATASK and ATASKGROUP joins.
                        dtrow["LT_Task_Label_Name"] = dr.GetString("aTaskName");
                        dtrow["LT_TaskGroup_Label_Name"] = dr.GetString("aTaskGroupName");

                        ds.Tables["WorkorderItemTask"].Rows.Add(dtrow);
                    }
                    //**************************************************************
                    //workorder item part record
                    if (!ds.Tables["WorkorderItemPart"].Rows.Contains(dr.GetGuid("aWorkorderItemPartID")))
                    {

                        // Part rows are keyed by part line ID and linked to their item.
                        dtrow = ds.Tables["WorkorderItemPart"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemPartID");
                        //other stuff
                        dtrow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");

                        // The part display text is built from name, part number, UPC,
                        // manufacturer, category and assembly, using the global default part
                        // display format.
                        dtrow["LT_WorkorderItemPart_Label_PartID"] = Part.PartDisplayFormatter
                            (dr.GetString("aPartName"), dr.GetString("aPartNumber"), dr.GetString("aUPC"), dr.GetString("aPartManufacturerName"),
                            dr.GetString("aPartCategoryName"), dr.GetString("aPartAssemblyName"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);
                        //==============================================
                        dtrow["LT_WorkorderItemPart_Label_PartWarehouseID"] = dr.GetString("aPartWarehouseName");

                        //-----------------PART TAX CODE
                        Guid i_WITTaxCodeID = dr.GetGuid("aTaxPartSaleID");
                        // An empty tax code gives zero rates with both exempt flags set, so the
                        // tax values computed below come out as 0.00. The exempt flags are copied
                        // for the report; the calculation uses only the rates and the tax-on-tax
                        // flag.
                        if (i_WITTaxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo TCLI = TCLIST[i_WITTaxCodeID];
                            dtrow["LT_WorkorderItemPart_Label_TaxPartSaleID"] = TCLI.Name;
                            dtrow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dtrow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            // Defaults for a part with no sale tax code: blank name, zero rates,
                            // exempt and no tax on tax.
                            dtrow["LT_WorkorderItemPart_Label_TaxPartSaleID"] = "";
                            dtrow["LT_TaxCode_Label_TaxA"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxB"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }
                        //=======================================

                        dtrow["LT_WorkorderItemPart_Label_PartSerialID"] = dr.GetString("aSerialNumber");
                        // Category and assembly names are stored in their own columns as well as
                        // inside the formatted part text above.
                        dtrow["LT_O_PartCategory"] = dr.GetString("aPartCategoryName");
                        dtrow["LT_O_PartAssembly"] = dr.GetString("aPartAssemblyName");
                        dtrow["LT_WorkorderItemPart_Label_Description"] = dr.GetString("aWOIPartDescription");
                        dtrow["LT_WorkorderItemPart_Label_Quantity"] = dr.GetDecimal("aQuantity");
                        dtrow["LT_WorkorderItemPart_Label_QuantityReserved"] = dr.GetDecimal("aQuantityReserved");
                        dtrow["LT_WorkorderItemPart_Label_Cost"] = dr.GetDecimal("aCost");
                        dtrow["LT_WorkorderItemPart_Label_Price"] = dr.GetDecimal("aPrice");
                        dtrow["LT_WorkorderItemPart_Label_Discount"] = dr.GetDecimal("aDiscount");
                        dtrow["LT_WorkorderItemPart_Label_Used"] = dr.GetBoolean("aUsed");

                        // Net value of the part line before tax, computed from the quantity, price
                        // and discount already stored in the row.
                        decimal ltPartNetValue = 0;

                        // The calculation reads back the values just stored in the row, so these
                        // assignments must come before it.
                        decimal ItemQuant = (decimal)dtrow["LT_WorkorderItemPart_Label_Quantity"];
                        // This is the selling price column, the value the line total is charged
                        // at, and not the cost column.
                        decimal ItemCost = (decimal)dtrow["LT_WorkorderItemPart_Label_Price"];
                        decimal ItemDisc = (decimal)dtrow["LT_WorkorderItemPart_Label_Discount"];
                        // Quantity times price, rounded to two places with halves away from zero.
                        // Example: 3 × 19.99 = 59.97.
                        ltPartNetValue = decimal.Round((ItemQuant * ItemCost), 2, MidpointRounding.AwayFromZero);
                        // The discount is a fraction of the rounded amount and is rounded itself
                        // before subtraction. Example: 59.97 × 0.10 = 5.997, rounded to 6.00,
                        // giving a net of 53.97.
                        ltPartNetValue = ltPartNetValue - decimal.Round((ltPartNetValue * ItemDisc), 2, MidpointRounding.AwayFromZero);
                        dtrow["LT_UI_Label_NetValue"] = ltPartNetValue;
                        // Tax A is the rounded product of net and rate. Example: 53.97 × 0.05 =
                        // 2.6985, rounded to 2.70. Tax B then uses either net plus tax A or net
                        // alone, depending on the tax-on-tax flag.
                        dtrow["LT_TaxCode_Label_TaxAValue"] = decimal.Round((ltPartNetValue * (decimal)dtrow["LT_TaxCode_Label_TaxA"]), 2, MidpointRounding.AwayFromZero);
                        //if they are calculated on each other we have to do the tax A addition first !
                        if ((bool)dtrow["LT_TaxCode_Label_TaxOnTax"] == true)
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(((ltPartNetValue + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        else
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((ltPartNetValue * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        // Sum of net, tax A and tax B, rounded again. Example: 53.97 + 2.70 + 4.53
                        // = 61.20 with tax on tax at 8% ((53.97 + 2.70) × 0.08 = 4.5336, rounded
                        // to 4.53); without tax on tax, tax B is 4.32 and the total 60.99.
                        dtrow["LT_UI_Label_LineTotal"] = decimal.Round((ltPartNetValue + (decimal)dtrow["LT_TaxCode_Label_TaxBValue"] + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]), 2, MidpointRounding.AwayFromZero);

                        ds.Tables["WorkorderItemPart"].Rows.Add(dtrow);
                    }
                    //**************************************************************
                    //workorder item labor record
                    if (!ds.Tables["WorkorderItemLabor"].Rows.Contains(dr.GetGuid("aWorkorderItemLaborID")))
                    {
                        // Labor rows are keyed by labor entry ID and linked to their item.
                        dtrow = ds.Tables["WorkorderItemLabor"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemLaborID");
                        //other stuff
                        dtrow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // The technician name comes from the user pick list, indexed by the labor
                        // user's ID.
                        dtrow["LT_WorkorderItemLabor_Label_UserID"] = USERLIST[dr.GetGuid("aWILUserID")];

                        // A real rate ID fills the rate name, description, charge, cost and
                        // account number from the rate list. Only the charge feeds the calculation
                        // below.
                        if (dr.GetGuid("aWILRateID") != Guid.Empty)
                        {
                            RatePickList.RatePickListInfo RatePLI = RATELIST[dr.GetGuid("aWILRateID")];
                            dtrow["LT_WorkorderItemLabor_Label_ServiceRateID"] = RatePLI.Name;
                            dtrow["LT_Rate_Label_Description"] = RatePLI.Description;
                            dtrow["LT_WorkorderItemLabor_Label_LaborRateCharge"] = RatePLI.Charge;
                            dtrow["LT_Rate_Label_Cost"] = RatePLI.Cost;
                            dtrow["LT_Rate_Label_AccountNumber"] = RatePLI.AccountNumber;


                            // The unit label is singular only when the quantity is exactly 1; 0,
                            // 0.5 and 2 all take the plural form.
                            if (dr.GetDecimal("aServiceRateQuantity") == 1)
                                dtrow["LT_WorkorderItemLabor_Label_LaborRateUnit"] = RatePLI.UnitNameSingle;
                            else
                                dtrow["LT_WorkorderItemLabor_Label_LaborRateUnit"] = RatePLI.UnitNamePlural;
                        }
                        else
                        {
                            // With no rate the charge is 0, so net, taxes and line total all come
                            // out as 0. Description, cost and account number are not set here and
                            // keep whatever default the schema gives.
                            dtrow["LT_WorkorderItemLabor_Label_ServiceRateID"] = "";
                            dtrow["LT_WorkorderItemLabor_Label_LaborRateCharge"] = (decimal)0;
                            dtrow["LT_WorkorderItemLabor_Label_LaborRateUnit"] = "";
                        }

                        //----------------LABOR TAX CODE
                        Guid i_WILTaxCodeID = dr.GetGuid("aWILTaxRateSaleID");
                        // Same tax code handling as parts: an empty ID gives zero rates and exempt
                        // flags.
                        if (i_WILTaxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo TCLI = TCLIST[i_WILTaxCodeID];
                            dtrow["LT_WorkorderItemLabor_Label_TaxCodeID"] = TCLI.Name;
                            dtrow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dtrow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            dtrow["LT_WorkorderItemLabor_Label_TaxCodeID"] = "";
                            dtrow["LT_TaxCode_Label_TaxA"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxB"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }
                        //================================================
                        dtrow["LT_WorkorderItemLabor_Label_ServiceStartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aServiceStartDate")).Date;
                        dtrow["LT_WorkorderItemLabor_Label_ServiceStopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aServiceStopDate")).Date;
                        // The labor calculation below uses only this rate quantity; the no-charge
                        // quantity is copied for display and does not reduce the amount.
                        dtrow["LT_WorkorderItemLabor_Label_ServiceRateQuantity"] = dr.GetDecimal("aServiceRateQuantity");
                        dtrow["LT_WorkorderItemLabor_Label_NoChargeQuantity"] = dr.GetDecimal("aNoChargeQuantity");
                        dtrow["LT_WorkorderItemLabor_Label_ServiceDetails"] = dr.GetString("aServiceDetails");
                        // The entry counts as banked when it has a service bank ID; Guid.Empty,
                        // including a null, means not banked.
                        dtrow["LT_WorkorderItemLabor_Label_LaborBanked"] = (dr.GetGuid("aServiceBankID") == Guid.Empty ? false : true);

                        //===================================================
                        // calculated fields
                        decimal ltLaborNetValue = 0;


                        // Unlike parts there is no discount: net value is rate quantity times the
                        // rate's charge.
                        decimal ItemQuant = (decimal)dtrow["LT_WorkorderItemLabor_Label_ServiceRateQuantity"];
                        decimal ItemRate = (decimal)dtrow["LT_WorkorderItemLabor_Label_LaborRateCharge"];


                        // Example: 1.5 × 80.00 = 120.00; with tax A at 5% the tax is 6.00.
                        ltLaborNetValue = decimal.Round((ItemQuant * ItemRate), 2, MidpointRounding.AwayFromZero);
                        dtrow["LT_UI_Label_NetValue"] = ltLaborNetValue;
                        dtrow["LT_TaxCode_Label_TaxAValue"] = decimal.Round((ltLaborNetValue * (decimal)dtrow["LT_TaxCode_Label_TaxA"]), 2, MidpointRounding.AwayFromZero);
                        //if taxB is calculated on taxA we need to add it first
                        if ((bool)dtrow["LT_TaxCode_Label_TaxOnTax"] == true)
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(((ltLaborNetValue + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        else
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((ltLaborNetValue * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        // Not rounded again: the net and both tax values are each already rounded
                        // to two places, so their sum has two places as well.
                        dtrow["LT_UI_Label_LineTotal"] = (ltLaborNetValue + (decimal)dtrow["LT_TaxCode_Label_TaxBValue"] + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]);

                        //==================================
                        ds.Tables["WorkorderItemLabor"].Rows.Add(dtrow);
                    }
                    //**************************************************************
                    //workorder item travel record
                    if (!ds.Tables["WorkorderItemTravel"].Rows.Contains(dr.GetGuid("aWorkorderItemTravelID")))
                    {
                        // Travel rows are keyed by travel entry ID and linked to their item.
                        dtrow = ds.Tables["WorkorderItemTravel"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemTravelID");
                        //other stuff
                        dtrow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        dtrow["LT_WorkorderItemTravel_Label_UserID"] = USERLIST[dr.GetGuid("aWITUserID")];

                        // The rate lookup works as it does for labor, but no rate description is
                        // stored for travel.
                        if (dr.GetGuid("aTravelRateID") != Guid.Empty)
                        {
                            RatePickList.RatePickListInfo RatePLI = RATELIST[dr.GetGuid("aTravelRateID")];
                            dtrow["LT_WorkorderItemTravel_Label_ServiceRateID"] = RatePLI.Name;
                            dtrow["LT_WorkorderItemTravel_Label_TravelRateCharge"] = RatePLI.Charge;
                            dtrow["LT_Rate_Label_AccountNumber"] = RatePLI.AccountNumber;
                            dtrow["LT_Rate_Label_Cost"] = RatePLI.Cost;
                            // Same unit naming rule as labor: singular only for a quantity of
                            // exactly 1.
                            if (dr.GetDecimal("aTravelRateQuantity") == 1)
                                dtrow["LT_WorkorderItemTravel_Label_TravelRateUnit"] = RatePLI.UnitNameSingle;
                            else
                                dtrow["LT_WorkorderItemTravel_Label_TravelRateUnit"] = RatePLI.UnitNamePlural;
                        }
                        else
                        {
                            dtrow["LT_WorkorderItemTravel_Label_ServiceRateID"] = "";
                            dtrow["LT_WorkorderItemTravel_Label_TravelRateCharge"] = (decimal)0;
                            dtrow["LT_WorkorderItemTravel_Label_TravelRateUnit"] = "";
                        }

                        //----------------TRAVEL TAX CODE
                        Guid i_WITTaxCodeID = dr.GetGuid("aWITTaxRateSaleID");
                        if (i_WITTaxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo TCLI = TCLIST[i_WITTaxCodeID];
                            dtrow["LT_WorkorderItemTravel_Label_TaxCodeID"] = TCLI.Name;
                            dtrow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dtrow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            dtrow["LT_WorkorderItemTravel_Label_TaxCodeID"] = "";
                            dtrow["LT_TaxCode_Label_TaxA"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxB"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }
                        //=======================
                        dtrow["LT_WorkorderItemTravel_Label_TravelStartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aTravelStartDate")).Date;
                        dtrow["LT_WorkorderItemTravel_Label_TravelStopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aTravelStopDate")).Date;
                        dtrow["LT_WorkorderItemTravel_Label_TravelRateQuantity"] = dr.GetDecimal("aTravelRateQuantity");
                        dtrow["LT_WorkorderItemTravel_Label_NoChargeQuantity"] = dr.GetDecimal("aWITNoChargeQuantity");
                        dtrow["LT_WorkorderItemTravel_Label_TravelDetails"] = dr.GetString("aTravelDetails");
                        // Distance is stored for display only; the charge below is based on the
                        // travel rate quantity, not on distance.
                        dtrow["LT_WorkorderItemTravel_Label_Distance"] = dr.GetDecimal("aDistance");


                        // Travel net and taxes follow the labor pattern: quantity times charge,
                        // rounded, with tax B on top of tax A when tax on tax is set.
                        decimal ltTravelNetValue = 0;

                        decimal ItemQuant = (decimal)dtrow["LT_WorkorderItemTravel_Label_TravelRateQuantity"];
                        decimal ItemRate = (decimal)dtrow["LT_WorkorderItemTravel_Label_TravelRateCharge"];
                        // Example: 2 × 45.50 = 91.00; with tax A at 5% the tax is 4.55.
                        ltTravelNetValue = decimal.Round((ItemQuant * ItemRate), 2, MidpointRounding.AwayFromZero);
                        dtrow["LT_UI_Label_NetValue"] = ltTravelNetValue;
                        dtrow["LT_TaxCode_Label_TaxAValue"] = decimal.Round((ltTravelNetValue * (decimal)dtrow["LT_TaxCode_Label_TaxA"]), 2, MidpointRounding.AwayFromZero);
                        //if taxB is calculated on taxA we need to add it first
                        if ((bool)dtrow["LT_TaxCode_Label_TaxOnTax"] == true)
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(((ltTravelNetValue + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        else
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((ltTravelNetValue * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        // Sum of three values already rounded to two places, so no extra rounding
                        // is applied.
                        dtrow["LT_UI_Label_LineTotal"] = (ltTravelNetValue + (decimal)dtrow["LT_TaxCode_Label_TaxBValue"] + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]);
                        //==================================
                        ds.Tables["WorkorderItemTravel"].Rows.Add(dtrow);
                    }
                    //**************************************************************
                    //workorder item loan record
                    if (!ds.Tables["WorkorderItemLoan"].Rows.Contains(dr.GetGuid("aWorkorderItemLoanID")))
                    {
                        // Loan rows are keyed by loan entry ID and linked to their item.
                        dtrow = ds.Tables["WorkorderItemLoan"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemLoanID");
                        //other stuff
                        dtrow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // Name and serial are joined with a space; a loan with neither gives a
                        // single space.
                        dtrow["LT_WorkorderItemLoan_Label_LoanItem"] = dr.GetString("aLoanItemName") + " " + dr.GetString("aLoanItemSerial");

                        //----------------LOAN TAX CODE
                        Guid i_WILTaxCodeID = dr.GetGuid("aLoanTaxCodeID");
                        // Same tax code handling as the other money rows, using the loan's own tax
                        // code column.
                        if (i_WILTaxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo TCLI = TCLIST[i_WILTaxCodeID];
                            dtrow["LT_WorkorderItemLoan_Label_LoanTaxRateSale"] = TCLI.Name;
                            dtrow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dtrow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            dtrow["LT_WorkorderItemLoan_Label_LoanTaxRateSale"] = "";
                            dtrow["LT_TaxCode_Label_TaxA"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxB"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }
                        //=======================                        
                        dtrow["LT_WorkorderItemLoan_Label_OutDate"] = DBUtil.ToLocal(dr.GetSmartDate("aLoanOutDate")).Date;
                        dtrow["LT_WorkorderItemLoan_Label_DueDate"] = DBUtil.ToLocal(dr.GetSmartDate("aLoanDueDate")).Date;
                        dtrow["LT_WorkorderItemLoan_Label_ReturnDate"] = DBUtil.ToLocal(dr.GetSmartDate("aLoanReturnDate")).Date;
                        dtrow["LT_WorkorderItemLoan_Label_Charges"] = dr.GetDecimal("aLoanCharges");
                        dtrow["LT_WorkorderItemLoan_Label_Notes"] = dr.GetString("aLoanNotes");
                        // For loans the taxable amount is the stored charges figure, not quantity
                        // times rate.
                        decimal dc = 0;
                        // The charges are rounded to two places before tax, so tax uses the
                        // rounded amount. Example: 25.005 becomes 25.01.
                        dc = decimal.Round((decimal)dtrow["LT_WorkorderItemLoan_Label_Charges"], 2, MidpointRounding.AwayFromZero);
                        dtrow["LT_TaxCode_Label_TaxAValue"] = decimal.Round((dc * (decimal)dtrow["LT_TaxCode_Label_TaxA"]), 2, MidpointRounding.AwayFromZero);
                        //if taxB is calculated on taxA we need to add it first
                        if ((bool)dtrow["LT_TaxCode_Label_TaxOnTax"] == true)
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(((dc + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        else
                            dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((dc * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                        // Line total is the rounded charges plus both rounded taxes.
                        dtrow["LT_UI_Label_LineTotal"] = (dc + (decimal)dtrow["LT_TaxCode_Label_TaxBValue"] + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]);
                        // Maps the stored rate code to the localized label loaded at the start of
                        // the fetch.
                        switch ((LoanItemRates)dr.GetInt16("aWorkorderItemLoanRate"))
                        {
                            case LoanItemRates.Hours:
                                dtrow["LT_WorkorderItemLoan_Label_Rate"] = HOURLY;
                                break;
                            case LoanItemRates.HalfDays:
                                dtrow["LT_WorkorderItemLoan_Label_Rate"] = HALFDAY;
                                break;
                            case LoanItemRates.Days:
                                dtrow["LT_WorkorderItemLoan_Label_Rate"] = DAILY;
                                break;
                            case LoanItemRates.Weeks:
                                dtrow["LT_WorkorderItemLoan_Label_Rate"] = WEEKLY;
                                break;
                            case LoanItemRates.Months:
                                dtrow["LT_WorkorderItemLoan_Label_Rate"] = MONTHLY;
                                break;
                            case LoanItemRates.Years:
                                dtrow["LT_WorkorderItemLoan_Label_Rate"] = YEARLY;
                                break;
                            // Any value other than the six listed rates, including 0 from a null,
                            // shows the "none" label.
                            default:
                                dtrow["LT_WorkorderItemLoan_Label_Rate"] = NONE;
                                break;
                        }
                        // Quantity is copied for display; it is not used in the charge or tax
                        // above.
                        dtrow["LT_WorkorderItemLoan_Label_Quantity"] = dr.GetDecimal("aWorkorderItemLoanQuantity");
                        // Looks up the loan item's price for the chosen rate period from the loan
                        // item list, using the same rate code as the label switch.
                        dtrow["LT_WorkorderItemLoan_Label_RateAmount"] = LOANITEMLIST.RateValue(dr.GetGuid("aLoanItemID"), (LoanItemRates)dr.GetInt16("aWorkorderItemLoanRate"));
                        //==================================
                        ds.Tables["WorkorderItemLoan"].Rows.Add(dtrow);
                    }
                    //**************************************************************
                    //workorder item misc expense record
                    if (!ds.Tables["WorkorderItemMiscExpense"].Rows.Contains(dr.GetGuid("aWorkorderItemMiscExpenseID")))
                    {
                        // Miscellaneous expense rows are keyed by expense ID and linked to their
                        // item.
                        dtrow = ds.Tables["WorkorderItemMiscExpense"].NewRow();
                        //==================================
                        // primary key
                        dtrow["ID"] = dr.GetGuid("aWorkorderItemMiscExpenseID");
                        //other stuff
                        dtrow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // The expense user's name comes from the user pick list.
                        dtrow["LT_WorkorderItemMiscExpense_Label_User"] = USERLIST[dr.GetGuid("aWIEUserID")];

                        //----------------MISC EXPENSE TAX CODE
                        Guid i_WIMETaxCodeID = dr.GetGuid("aChargeTaxCodeID");
                        // Same tax code handling as the other money rows, using the expense's
                        // charge tax code.
                        if (i_WIMETaxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo TCLI = TCLIST[i_WIMETaxCodeID];
                            dtrow["LT_WorkorderItemMiscExpense_Label_ExpenseTaxRateSale"] = TCLI.Name;
                            dtrow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dtrow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            dtrow["LT_WorkorderItemMiscExpense_Label_ExpenseTaxRateSale"] = "";
                            dtrow["LT_TaxCode_Label_TaxA"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxB"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dtrow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }
                        //================================================
                        dtrow["LT_WorkorderItemMiscExpense_Label_Name"] = dr.GetString("aWIEName");
                        dtrow["LT_WorkorderItemMiscExpense_Label_Description"] = dr.GetString("aWIEDescription");
                        dtrow["LT_WorkorderItemMiscExpense_Label_TotalCost"] = dr.GetDecimal("aTotalCost");
                        dtrow["LT_WorkorderItemMiscExpense_Label_TaxPaid"] = dr.GetDecimal("aTaxPaid");
                        dtrow["LT_WorkorderItemMiscExpense_Label_ChargeAmount"] = dr.GetDecimal("aChargeAmount");
                        dtrow["LT_WorkorderItemMiscExpense_Label_ChargeToClient"] = dr.GetBoolean("aChargeToClient");
                        dtrow["LT_WorkorderItemMiscExpense_Label_ReimburseUser"] = dr.GetBoolean("aReimburseUser");
                        //===================================================
                        if ((bool)dtrow["LT_WorkorderItemMiscExpense_Label_ChargeToClient"] == true)
                        {
                            // Only expenses charged to the client get taxes and a line total; the
                            // charge amount is rounded to two places first. Example: 40.00 with
                            // tax A at 5% gives 2.00.
                            decimal dxx = decimal.Round((decimal)dtrow["LT_WorkorderItemMiscExpense_Label_ChargeAmount"], 2, MidpointRounding.AwayFromZero);
                            dtrow["LT_TaxCode_Label_TaxAValue"] = decimal.Round((dxx * (decimal)dtrow["LT_TaxCode_Label_TaxA"]), 2, MidpointRounding.AwayFromZero);
                            //if taxB is calculated on taxA we need to add it first
                            if ((bool)dtrow["LT_TaxCode_Label_TaxOnTax"] == true)
                                dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(((dxx + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                            else
                                dtrow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((dxx * (decimal)dtrow["LT_TaxCode_Label_TaxB"]), 2, MidpointRounding.AwayFromZero);
                            // Sum of rounded charge and both rounded taxes.
                            dtrow["LT_UI_Label_LineTotal"] = (dxx + (decimal)dtrow["LT_TaxCode_Label_TaxBValue"] + (decimal)dtrow["LT_TaxCode_Label_TaxAValue"]);
                        }
                        else
                        {
                            // Expenses not charged to the client show zero taxes and a zero line
                            // total, whatever their charge amount.
                            dtrow["LT_TaxCode_Label_TaxAValue"] = (decimal)0;
                            dtrow["LT_TaxCode_Label_TaxBValue"] = (decimal)0;
                            dtrow["LT_UI_Label_LineTotal"] = (decimal)0;
                        }

                        //==================================
                        ds.Tables["WorkorderItemMiscExpense"].Rows.Add(dtrow);
                    }
                    //**************************************************************
                }
            }
            finally
            {
                // Runs on normal completion, on an exception and on the early return for the
                // record cap, so the reader is closed on every exit.
                if (dr != null)
                    dr.Close();
            }
        }

        //ds class contains the data set for reports
        private ReportDataSet ds;

        /// <summary>
        /// Serializable so it can be passed through the CSLA DataPortal to DataPortal_Fetch.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Non-null selects work orders by ID, leaving only the sort order from the XML in use;
            /// an empty list must be caught before the fetch, as GetListFromIDList does.
            /// </summary>
            public List<Guid> IDList;//if not null then fetch by list
            public String CriteriaXML;
            /// <summary>
            /// Maximum number of work orders to read; zero or less means no limit, since the cap is
            /// checked only when this is greater than zero.
            /// </summary>
            public int MaxRecords;
            public Criteria(String _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }
    }
}
