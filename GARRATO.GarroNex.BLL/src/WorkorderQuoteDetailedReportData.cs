/*
 * Builds a read-only report dataset of work-order quotes, their items, and each item's scheduled
 * users, tasks, parts, labor and travel. The static entry points pack a filter XML, an ID list and
 * a record limit into a Criteria and pass it to the CSLA DataPortal, which runs DataPortal_Fetch
 * on a new instance; the caller gets back only that instance's ds. DataPortal_Fetch loads the
 * table layout from an embedded schema and runs one wide joined SELECT. It then walks the flat
 * result, adding each header, item and child record once by its ID and computing net, tax and line
 * totals for parts, labor and travel. The relative-time formatter set in the constructor and the
 * ds field are the state that the constructor, InitDS and the fetch share. An empty ID list skips
 * both the DataPortal and the query and returns only the empty schema.
 */
using System;
using System.Data;
using System.Reflection;
using System.Collections.Generic;
using System.Text;

using GARRATO.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
		/// <summary>
		/// Serializable so the CSLA DataPortal can move the fetched object between tiers. Callers
		/// never keep an instance: every static entry point unwraps and returns the ReportDataSet
		/// held in ds.
		/// </summary>
		[Serializable()] 
    public class WorkorderQuoteDetailedReportData : ReadOnlyBase
    {				
        /// <summary>
        /// Formatter created once per instance from the current user's language, then reused for
        /// every scheduled-user row to render start dates relative to the fetch time.
        /// </summary>
        private RelativeTimeFormatter rtfm;

        /// <summary>
        /// Report dataset filled by InitDS and DataPortal_Fetch and handed back by the static
        /// methods; it is null until InitDS runs.
        /// </summary>
        ReportDataSet ds;

        #region Business Methods		
				
				//this ctor is required for DataPortal methods to work
        private WorkorderQuoteDetailedReportData() 
        { 
			    	
			    	//Call the relativeTimeFormatter with a user string - i can assume that's a valid user only here since this class is used
			    	//only in reports and only in user context. Might have to make an exception for a server job report or someplace there's not a current
					//valid logged in user.  This user language is used for result formattig so it only needs to be called once right hear
			    	rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);		
			    	    	
        }
				
		#endregion
						
		#region Fetching
		
        /// <summary>
        /// static Fetch handles all of the officially exposed ways to load this data object.
        /// </summary>
        /// <param name="Filter">
		/// a valid xml string containing grid filter criteria for this report
		/// </param>
        /// <param name="IDList">
		/// a list of id's of the desired items or null for all except limited by maxrecords
		/// </param>
        /// <param name="MaxRecords">
		/// -1 to return all or greater than 0 for max records (for import, export etc)
		/// </param>
        internal static ReportDataSet Get(string Filter, int MaxRecords, System.Collections.Generic.List<System.Guid> IDList)
        {
					// Criteria takes its arguments in the order filter, ID list, limit, which
					// differs from this method's parameter order. A null IDList selects by the
					// filter XML; a non-null list selects by workorder ID, and MaxRecords caps the
					// number of header rows.
					return ((WorkorderQuoteDetailedReportData)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords))).ds;
        }
                      
        /// <summary>
        /// Fixed key under which this report's data is identified; it is a constant string and
        /// needs no instance.
        /// </summary>
        public static string ReportKey
        {
            get
            {
                return "WorkorderQuoteDetailed"; 
            }
        }
        
        /// <summary>
        /// Reuses the ID field name of WorkorderQuoteList, so the summary list and this detailed
        /// report share one key column name.
        /// </summary>
        public static string IDField
        {
            get
            {
                return WorkorderQuoteList.IDField; 
            }
        }

        /// <summary>
        /// Returns the same value as IDField; this report has no separate detail key.
        /// </summary>
        public static string IDFieldDetailed
        {
            get
            {
                return IDField;
            }
        }        

        public static ReportDataSet GetItems(string xmlCriteria)
        {
            // Passing null for the ID list sends the fetch down the filter-XML path, and -1 means
            // no header-row limit.
            return ((WorkorderQuoteDetailedReportData)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1))).ds;
        }
        
        public static ReportDataSet GetItem(System.Guid WorkorderID)
        {
            // Wraps the single ID in a one-element list so it uses the same ID-list path and
            // ordering as a multi-workorder request.
            List<System.Guid> L = new List<System.Guid>();
            L.Add(WorkorderID);
            return WorkorderQuoteDetailedReportData.GetListFromIDList(L);            
        }

        /// <summary>
        /// WorkorderIDList must not be null, since Count is read before anything else. A non-empty
        /// list fetches exactly those workorders with no record limit.
        /// </summary>
        public static ReportDataSet GetListFromIDList(System.Collections.Generic.List<System.Guid> WorkorderIDList)
        {
            //special optimization - if no items in id list, bail out because otherwise it does the entire world!
            if (WorkorderIDList.Count == 0)
            {
                // Built directly instead of through the DataPortal, so no query runs. The
                // constructor still resolves the user-language formatter.
                WorkorderQuoteDetailedReportData wqrd = new WorkorderQuoteDetailedReportData();
                // InitDS gives the empty result the full set of schema tables, so callers can read
                // tables by name without a null check.
                wqrd.InitDS();
                return wqrd.ds;
            }
            // An empty filter string is passed because the ID-list branch in DataPortal_Fetch
            // ignores CriteriaXML.
            return ((WorkorderQuoteDetailedReportData)DataPortal.Fetch(new Criteria("", WorkorderIDList, -1))).ds;
        }
        
								
				/// <summary>
				/// Replaces ds with a fresh ReportDataSet built from the embedded schema.
				/// DataPortal_Fetch calls it first because every later Tables[...] lookup and
				/// Rows.Contains depends on the tables and primary keys that this schema defines.
				/// </summary>
				void InitDS()
				{
					// A new instance on every call, so a second call discards any rows gathered
					// before it.
					ds = new ReportDataSet();
					//Load schema from resource file
		        	System.IO.Stream xss = Assembly.GetExecutingAssembly().GetManifestResourceStream( "GARRATO.GarroNex.BLL.WorkorderQuoteDetailedSchema.xsd" );
		        	// The resource name must match the manifest name exactly.
		        	// GetManifestResourceStream returns null for an unknown name, and reading a
		        	// schema from null fails here.
		        	ds.ReadXmlSchema( xss );				
		        	//this also needed for the datagrid traversal to work as it can't see into the ds without it
		        	ds.ShowOnlyStartingWith = "WorkorderHeader";
				}
				
				
				
        #region Criteria
        /// <summary>
        /// Carries the fetch parameters through the DataPortal, so it is serializable like its
        /// owner and holds only plain fields.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Null selects the filter-XML path; a non-null list restricts the query to those
            /// workorder IDs.
            /// </summary>
            public System.Collections.Generic.List<System.Guid> IDList;
            /// <summary>
            /// Grid filter and sort XML; it is used only when IDList is null.
            /// </summary>
            public string CriteriaXML;
            /// <summary>
            /// Values above zero cap the number of header rows; zero or negative means no cap.
            /// </summary>
            public int MaxRecords;
					
					/// <summary>
					/// Copies the three values without validating them; DataPortal_Fetch interprets
					/// null lists and non-positive limits.
					/// </summary>
					public Criteria( string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
					{
						CriteriaXML = _CriteriaXML;
						IDList = _IDList;
						MaxRecords = _MaxRecords;
					}
					

        }



        #endregion
				
        /// <summary>
        /// The DataPortal calls this on the server-side instance with the Criteria built by the
        /// static methods. The result is left in ds rather than returned.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // Must run before the loop: the duplicate checks call Rows.Contains on tables that
            // exist only after the schema is loaded.
            InitDS();
            Criteria crit = (Criteria)Criteria;
            // Captured once so every relative start date in the report is measured from the same
            // instant.
            System.DateTime dtCurrent = DBUtil.CurrentWorkingDateTime;

            // Declared outside the try so the finally block can close the reader even when the
            // query or a row conversion throws.
            SafeDataReader dr = null;
									
            try
            {
                // Localized labels are looked up once before the loop and reused for every task
                // and quote row, rather than looked up per row.
                string cmpltTypeComplete = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Complete");
                string cmpltTypeIncomplete = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.Incomplete");
                string cmpltTypeNa = LocalizedTextTable.GetLocalizedTextDirect("WorkorderItemTask.Label.CompletionType.NotApplicable");
                string statusTypeInProgress = LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuoteStatusTypes.Label.InProgress");
                string statusTypeSubmitted = LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuoteStatusTypes.Label.Submitted");
                string statusTypeAwarded = LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuoteStatusTypes.Label.Awarded");
                string statusTypeNotAwarded = LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuoteStatusTypes.Label.NotAwarded");
                string statusTypeNew = LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuoteStatusTypes.Label.New");
                string statusTypeNotAwarded2 = LocalizedTextTable.GetLocalizedTextDirect("WorkorderQuoteStatusTypes.Label.NotAwarded2");

                // Tax codes, users and rates are loaded once and then used as lookup tables by ID
                // inside the row loop.
                TaxCodeList TCL = TaxCodeList.GetList();
                UserPickList UPL = UserPickList.GetList(false);
                // The false argument is passed to both pick lists; the inline comment states it
                // limits them to current entries.
                RatePickList RPL = RatePickList.GetList(false); //current users only


                DBCommandWrapper cmd = null;
                // One flat SELECT joins the quote, client, addresses, head office, items and every
                // child table. Each result row is one combination of item children, so a workorder
                // repeats across many rows. The inner joins to AWORKORDER and AWORKORDERQUOTE keep
                // only workorders that have a quote row. The WHERE clause fixes the workorder type
                // and address-type values, and its IS NULL alternatives keep clients that have no
                // matching address row.
                string selectStatement = "SELECT ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aWorkorder.aInternalReferenceNumber,  aWorkorder.aCustomerReferenceNumber,  ACLIENT.ACONTACT, ACLIENT.AEMAIL, ACLIENT.APHONE1, ACLIENT.APHONE2, ACLIENT.APHONE3, ACLIENT.APHONE4, ACLIENT.APHONE5, ACLIENT.ACONTACTNOTES,  aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName,  aRegion.aID AS aRegionID, aWorkorder.aOnsite,  aWorkorder.aClosed, aWorkorder.aServiceCompleted,  aWorkorder.aCustomerContactName,  aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID,  aWorkorder.aFromQuoteID, ACLIENT.aDispatchZoneID,  aDispatchZone.aName AS aDispatchZoneName,  ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, aPOSTAL.aDeliveryAddress AS aPDeliveryAddress, aPOSTAL.aCity AS aPCity, aPOSTAL.aStateProv AS aPStateProv, aPOSTAL.aCountryCode AS aPCountryCode, aPOSTAL.aCountry AS aPCountry, aPOSTAL.aPostal AS aPPostal, aPHYSICAL.aDeliveryAddress,  aPHYSICAL.aCity, aPHYSICAL.aStateProv,  aPHYSICAL.aCountryCode, aPHYSICAL.aCountry,  aPHYSICAL.aPostal, aPHYSICAL.aLongitude, aPHYSICAL.aLatitude, AHEADOFFICE.ANAME AS AHEADOFFICENAME, aHOPOSTAL.aDeliveryAddress AS aHOPDeliveryAddress, aHOPOSTAL.aCity AS aHOPCity, aHOPOSTAL.aStateProv AS aHOPStateProv, aHOPOSTAL.aCountry AS aHOPCountry, aHOPOSTAL.aPOSTAL AS aHOPPostal, ACLIENT.ABILLHEADOFFICE,  AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY,  AWORKORDERITEM.aTypeID, aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate,  aPriority.aName AS aPriorityName,  AWORKORDERITEM.aPriorityID, AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID,  aWorkorderItemStatus.aName AS aWorkorderItemStatusName,  AWORKORDERITEM.aUnitID, aUnitModel.aModelNumber, aUnitModel.aName AS aUnitModelName, aUnitModelVendor.aName AS aUnitVendorName, aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID,  AWORKORDERITEM.aWorkorderItemUnitServiceTypeID,  aUnitServiceType.aName AS aWIUnitServiceTypeName,  AWORKORDERITEM.aTechNotes,  AWORKORDERITEM.aWarrantyService, AWORKORDERITEM.aCustom1,  AWORKORDERITEM.aCustom2,  AWORKORDERITEM.aCustom3, AWORKORDERITEM.aCustom4,  AWORKORDERITEM.aCustom5, AWORKORDERITEM.aCustom6,  AWORKORDERITEM.aCustom7,  AWORKORDERITEM.aCustom8, AWORKORDERITEM.aCustom9,  AWORKORDERITEM.aCustom0, aWorkorderItemScheduledUser.aEstimatedQuantity,  aWorkorderItemScheduledUser.aUserID AS aScheduledUserID,  aWorkorderItemScheduledUser.aStartDate, aWorkorderItemScheduledUser.aStopDate,  aWorkorderItemScheduledUser.aServiceRateID AS aScheduledUserRateID,  aWorkorderItemTask.aWorkorderItemTaskCmpltnType,  aTask.aName AS aTaskName, aTaskGroup.aName AS aTaskGroupName, aPart.aName AS aPartName, aPart.aPartNumber, aPart.aUPC,  aPartManufacturers.aName AS aPartManufacturerName,  aPartCategory.aName AS aPartCategoryName,  aPartAssembly.aName AS aPartAssemblyName, aWorkorderItemPart.aPartWarehouseID,  aPartWarehouse.aName AS aPartWarehouseName, aWorkorderItemPart.aTaxPartSaleID,  aPartSerial.aSerialNumber,  aWorkorderItemPart.aDescription AS aWOIPartDescription,  aWorkorderItemPart.aQuantity,  aWorkorderItemPart.aCost, aWorkorderItemPart.aPrice,  aWorkorderItemPart.aDiscount, aWorkorderItemPart.aUsed,  aWorkorderItemPart.aPartID,  aWorkorderItemLabor.aUserID AS aWILUserID,  aWorkorderItemLabor.aServiceRateID AS aWILRateID,  aWorkorderItemLabor.aTaxRateSaleID AS aWILTaxRateSaleID, aWorkorderItemLabor.aServiceStartDate,  aWorkorderItemLabor.aServiceStopDate,  aWorkorderItemLabor.aServiceRateQuantity,  aWorkorderItemLabor.aNoChargeQuantity, aWorkorderItemLabor.aServiceDetails,  aWorkorderItemLabor.aServiceBankID,  aWorkorderItemTravel.aUserID AS aWITUserID, aWorkorderItemTravel.aTravelStartDate,  aWorkorderItemTravel.aTravelStopDate,  aWorkorderItemTravel.aTravelRateID, aWorkorderItemTravel.aTravelDetails,  aWorkorderItemTravel.aTravelRateQuantity,  aWorkorderItemTravel.aNoChargeQuantity AS aWITNoChargeQuantity,  aWorkorderItemTravel.aDistance, aWorkorderItemTravel.aTaxRateSaleID AS aWITTaxRateSaleID,  aWorkorder.aID AS aWorkorderID, AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderItemLabor.aID AS aWorkorderItemLaborID, aWorkorderItemScheduledUser.aID AS aWorkorderItemScheduledUserID,  aWorkorderItemTask.aID AS aWorkorderItemTaskID,  aWorkorderItemTravel.aID AS aWorkorderItemTravelID,  aWorkorderItemPart.aID AS aWorkorderItemPartID,  aWorkorderQuote.aQuoteNumber, aWorkorderQuote.aQuoteStatusType, aWorkorderQuote.aPreparedByID,  aWorkorderQuote.aQuoteRequestDate,  aWorkorderQuote.aIntroduction, aWorkorderQuote.aValidUntilDate,  aWorkorderQuote.aDateSubmitted,  aWorkorderQuote.aDateApproved,  aWorkorderQuote.aCreated FROM  ACLIENT   LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)  LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)  INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID)  LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)  LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)  INNER JOIN AWORKORDERQUOTE ON (AWORKORDERQUOTE.AWORKORDERID=AWORKORDER.AID)  LEFT OUTER JOIN aUser ON (aWorkorderQuote.aPreparedByID = aUser.aID)  LEFT OUTER JOIN AADDRESS aPHYSICAL ON (ACLIENT.AID=aPHYSICAL.AROOTOBJECTID)  LEFT OUTER JOIN AADDRESS aPOSTAL ON (ACLIENT.AID=aPOSTAL.AROOTOBJECTID)  LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID)  LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)  LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)  LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)  LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)  LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)  LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)  LEFT OUTER JOIN AWORKORDERITEMSCHEDULEDUSER ON (AWORKORDERITEM.AID=AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID) LEFT OUTER JOIN AWORKORDERITEMTASK ON (AWORKORDERITEM.AID=AWORKORDERITEMTASK.AWORKORDERITEMID) LEFT OUTER JOIN ATASK ON (AWORKORDERITEMTASK.ATASKID=ATASK.AID) LEFT OUTER JOIN ATASKGROUP ON (AWORKORDERITEMTASK.ATASKGROUPID=ATASKGROUP.AID) LEFT OUTER JOIN AWORKORDERITEMPART ON (AWORKORDERITEM.AID=AWORKORDERITEMPART.AWORKORDERITEMID)  LEFT JOIN APART ON (AWORKORDERITEMPART.APARTID=APART.AID)  LEFT JOIN APARTWAREHOUSE ON (AWORKORDERITEMPART.APARTWAREHOUSEID=APARTWAREHOUSE.AID)  LEFT OUTER JOIN APARTSERIAL ON (AWORKORDERITEMPART.APARTSERIALID=APARTSERIAL.AID)  LEFT OUTER JOIN AVENDOR aPartManufacturers ON (APART.AMANUFACTURERID=aPartManufacturers.AID)  LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID)  LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID)  LEFT OUTER JOIN AWORKORDERITEMLABOR ON (AWORKORDERITEM.AID=AWORKORDERITEMLABOR.AWORKORDERITEMID)  LEFT OUTER JOIN AWORKORDERITEMTRAVEL ON (AWORKORDERITEM.AID=AWORKORDERITEMTRAVEL.AWORKORDERITEMID)  LEFT OUTER JOIN AHEADOFFICE ON (ACLIENT.AHEADOFFICEID=AHEADOFFICE.AID)  LEFT OUTER JOIN AADDRESS aHOPOSTAL ON (AHEADOFFICE.AID=aHOPOSTAL.AROOTOBJECTID) WHERE (aWorkorder.aWorkorderType = " + "3" + ") " + "AND (aPOSTAL.AADDRESSTYPE IS NULL OR aPOSTAL.AADDRESSTYPE = " + "1" + ") " + "AND (aPHYSICAL.AADDRESSTYPE IS NULL OR aPHYSICAL.AADDRESSTYPE = " + "2" + ") " + "AND (aHOPOSTAL.AADDRESSTYPE IS NULL OR aHOPOSTAL.AADDRESSTYPE = " + "1" + ") ";
                DataRow dataRow;
                // Counts header rows added so far. Only new workorders increment it, so the
                // MaxRecords limit counts workorders, not result rows.
                int iRow = 0;

                //if IDLIST is set then it's for specific records and uses the Guids in the list only
                if (crit.IDList != null)
                {

                    // Builds an IN list of quoted, braced, upper-case GUIDs. For two IDs the text
                    // becomes " AND (aWorkorder.aID in ('{A…}','{B…}')) " once the last comma is
                    // cut.
                    StringBuilder guidstringbuilder = new StringBuilder();
                    guidstringbuilder.Append(" AND (aWorkorder.aID in (");


                    //append guids
                    foreach (System.Guid i in crit.IDList)
                    {
                        guidstringbuilder.Append("'");
                        guidstringbuilder.Append("{");
                        guidstringbuilder.Append(i.ToString().ToUpperInvariant());
                        guidstringbuilder.Append("}");
                        guidstringbuilder.Append("',");
                    }
                    //remove trailing comma
                    guidstringbuilder.Length = guidstringbuilder.Length - 1;
                    // The length cut above removes the last comma written in the loop; this then
                    // closes both the IN list and the outer parenthesis.
                    guidstringbuilder.Append(")) ");
										
                   	// Ordering by workorder and then item keeps each workorder's rows together, so
                   	// the header limit check sees workorders one after another.
                   	cmd = DBUtil.DB.GetSqlStringCommandWrapper(selectStatement + guidstringbuilder.ToString() + " ORDER BY aWorkorder.aID, AWORKORDERITEM.aID ");
                }
                else
                {//no ID list so ues the criteria in the cd structure
                    // The grid criteria from the XML are appended to the fixed WHERE clause, then
                    // its sort columns. DBUtil.AddRegionFilter is applied to the whole resulting
                    // statement.
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(selectStatement + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
                }

                //Execute the query into a safe data reader
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));

                // One DataRow variable is reused for every table in turn; each section assigns a
                // fresh NewRow before filling it.
                dataRow = null;

                // Each pass reads one flat joined row and splits it into the header, item and
                // child tables. Any row already present by ID is skipped, so repeats caused by the
                // join multiplication add nothing.
                while (dr.Read())
                {

                    //Need to avoid duplicates and only add the header info once;
                    if (!ds.Tables["WorkorderHeader"].Rows.Contains(dr.GetGuid("aWorkorderID")))
                    {
                        //Bail out now without adding this record which starts the next page of data
                        if (crit.MaxRecords > 0 && iRow == crit.MaxRecords) return;


                        // The limit check just above runs only when a new workorder appears. With
                        // MaxRecords 2, the third distinct workorder ID returns before anything is
                        // added, and the finally block still closes the reader. Rows for the first
                        // two workorders that arrive after that point are never read.
                        dataRow = ds.Tables["WorkorderHeader"].NewRow();

                        // ID is the key that Rows.Contains matches against, so it must be the
                        // primary key in the schema for the duplicate check to work.
                        dataRow["ID"] = dr.GetGuid("aWorkorderID");

                        //Strings first
                        dataRow["LT_O_Client"] = dr.GetString("aClientName");
                        // Client contact fields come from ACLIENT columns selected without aliases
                        // and are read by their unaliased names.
                        dataRow["LT_Client_Label_Contact"] = dr.GetString("aContact");
                        dataRow["LT_Client_Label_Email"] = dr.GetString("aEmail");
                        dataRow["LT_Client_Label_ContactNotes"] = dr.GetString("aContactNotes");
                        dataRow["LT_Client_Label_Phone1"] = dr.GetString("aPhone1");
                        dataRow["LT_Client_Label_Phone2"] = dr.GetString("aPhone2");
                        dataRow["LT_Client_Label_Phone3"] = dr.GetString("aPhone3");
                        dataRow["LT_Client_Label_Phone4"] = dr.GetString("aPhone4");
                        dataRow["LT_Client_Label_Phone5"] = dr.GetString("aPhone5");
                        dataRow["LT_Workorder_Label_Summary"] = dr.GetString("aSummary");
                        dataRow["LT_O_Project"] = dr.GetString("aProjectName");
                        dataRow["LT_O_Region"] = dr.GetString("aRegionName");
                        dataRow["LT_O_WorkorderCategory"] = dr.GetString("aWorkorderCategoryName");
                        dataRow["LT_Workorder_Label_InternalReferenceNumber"] = dr.GetString("aInternalReferenceNumber");
                        dataRow["LT_Workorder_Label_CustomerReferenceNumber"] = dr.GetString("aCustomerReferenceNumber");
                        dataRow["LT_Workorder_Label_CustomerContactName"] = dr.GetString("aCustomerContactName");
                        // Boolean flags go into the row as bool, so the schema columns must be
                        // bool-typed for the report.
                        dataRow["LT_Workorder_Label_Onsite"] = dr.GetBoolean("aOnsite");
                        dataRow["LT_Workorder_Label_ServiceCompleted"] = dr.GetBoolean("aServiceCompleted");
                        dataRow["LT_O_ClientGroup"] = dr.GetString("aClientGroupName");
                        dataRow["LT_O_DispatchZone"] = dr.GetString("aDispatchZoneName");
                        // The unaliased address columns come from the aPHYSICAL join; the postal
                        // columns further down use their aP-prefixed aliases.
                        dataRow["LT_Address_Label_DeliveryAddress"] = dr.GetString("aDeliveryAddress");
                        dataRow["LT_Address_Label_City"] = dr.GetString("aCity");
                        dataRow["LT_Address_Label_StateProv"] = dr.GetString("aStateProv");
                        dataRow["LT_Address_Label_Country"] = dr.GetString("aCountry");
                        dataRow["LT_Address_Label_Postal"] = dr.GetString("aPostal");


                        // Coordinates are read as decimals and stored as text produced by the
                        // Address formatters, not as numbers.
                        dataRow["LT_Address_Label_Latitude"] = Address.LatitudeToString(dr.GetDecimal("aLatitude"));
                        dataRow["LT_Address_Label_Longitude"] = Address.LongitudeToString(dr.GetDecimal("aLongitude"));
                        // The postal address columns are aliased with a P prefix in the SELECT to
                        // keep them apart from the physical address columns of the same name.
                        dataRow["LT_Address_Label_PostalDeliveryAddress"] = dr.GetString("aPDeliveryAddress");
                        dataRow["LT_Address_Label_PostalCity"] = dr.GetString("aPCity");
                        dataRow["LT_Address_Label_PostalStateProv"] = dr.GetString("aPStateProv");
                        dataRow["LT_Address_Label_PostalCountry"] = dr.GetString("aPCountry");
                        dataRow["LT_Address_Label_PostalPostal"] = dr.GetString("aPPostal");

                        //Quote
                        dataRow["LT_O_WorkorderQuote"] = dr.GetInt32("aQuoteNumber").ToString();
                        // The stored short is cast to the enum. Awarded, NotAwarded, Submitted,
                        // New and NotAwarded2 each get their own label; InProgress and any value
                        // not listed fall to the default, which shows the in-progress label.
                        switch ((WorkorderQuoteStatusTypes)dr.GetInt16("aQuoteStatusType"))
                        {
                            case WorkorderQuoteStatusTypes.Awarded:
                                dataRow["LT_WorkorderQuote_Label_QuoteStatusType"] = statusTypeAwarded;
                                break;
                            case WorkorderQuoteStatusTypes.NotAwarded:
                                dataRow["LT_WorkorderQuote_Label_QuoteStatusType"] = statusTypeNotAwarded;
                                break;
                            case WorkorderQuoteStatusTypes.Submitted:
                                dataRow["LT_WorkorderQuote_Label_QuoteStatusType"] = statusTypeSubmitted;
                                break;
                            case WorkorderQuoteStatusTypes.New:
                                dataRow["LT_WorkorderQuote_Label_QuoteStatusType"] = statusTypeNew;
                                break;
                            case WorkorderQuoteStatusTypes.NotAwarded2:
                                dataRow["LT_WorkorderQuote_Label_QuoteStatusType"] = statusTypeNotAwarded2;
                                break;
                            default:
                                dataRow["LT_WorkorderQuote_Label_QuoteStatusType"] = statusTypeInProgress;
                                break;
                        }
                        // The user pick list indexer turns the preparer's ID into the value stored
                        // for display.
                        dataRow["LT_WorkorderQuote_Label_PreparedByID"] = UPL[dr.GetGuid("aPreparedByID")];
                        // Each quote date is converted to local time, then only its Date part is
                        // kept, so the time of day is dropped from these columns.
                        dataRow["LT_WorkorderQuote_Label_QuoteRequestDate"] = DBUtil.ToLocal(dr.GetSmartDate("aQuoteRequestDate")).Date;
                        dataRow["LT_WorkorderQuote_Label_ValidUntilDate"] = DBUtil.ToLocal(dr.GetSmartDate("aValidUntilDate")).Date;
                        dataRow["LT_WorkorderQuote_Label_DateSubmitted"] = DBUtil.ToLocal(dr.GetSmartDate("aDateSubmitted")).Date;
                        dataRow["LT_WorkorderQuote_Label_DateApproved"] = DBUtil.ToLocal(dr.GetSmartDate("aDateApproved")).Date;
                        dataRow["LT_WorkorderQuote_Label_Introduction"] = dr.GetString("aIntroduction");

                        //Head office and billing info if needed
                        dataRow["LT_O_HeadOffice"] = dr.GetString("AHEADOFFICENAME");
                        // Head office address columns come from the aHOPOSTAL join and are stored
                        // under HO_ names rather than label keys.
                        dataRow["HO_Address"] = dr.GetString("aHOPDeliveryAddress");
                        dataRow["HO_City"] = dr.GetString("aHOPCity");
                        dataRow["HO_StateProv"] = dr.GetString("aHOPStateProv");
                        dataRow["HO_Country"] = dr.GetString("aHOPCountry");
                        dataRow["HO_PostalCode"] = dr.GetString("aHOPPostal");
                        // Stored alongside the head office data so the report can decide whether
                        // to bill the head office.
                        dataRow["LT_Client_Label_BillHeadOffice"] = dr.GetBoolean("ABILLHEADOFFICE");



                        // Added before the child sections run in the same pass. Later rows with
                        // this workorder ID skip the whole header block, including the limit
                        // check.
                        ds.Tables["WorkorderHeader"].Rows.Add(dataRow);
                        // Incremented only after a header is actually added, which keeps the limit
                        // count equal to the number of workorders in the table.
                        iRow++;
                    }



                    //============= WORKORDER ITEMS =======================
                    if (!ds.Tables["WorkorderItem"].Rows.Contains(dr.GetGuid("aWorkorderItemID")))
                    {

                        // Item rows are keyed by the item ID and carry WorkorderID as their link
                        // back to the header row.
                        dataRow = ds.Tables["WorkorderItem"].NewRow();

                        dataRow["ID"] = dr.GetGuid("aWorkorderItemID");
                        // Links the item to its header; the value comes from the same reader row
                        // as the header block.
                        dataRow["WorkorderID"] = dr.GetGuid("aWorkorderID");

                        //Strings first
                        dataRow["LT_WorkorderItem_Label_Summary"] = dr.GetString("aWORKORDERITEMSUMMARY");
                        // The item type, priority and status are shown by the names from their
                        // joined tables rather than by their ID columns.
                        dataRow["LT_WorkorderItem_Label_TypeID"] = dr.GetString("aTypeName");
                        // The request date is local-converted and reduced to its Date part, in the
                        // same way as the quote dates.
                        dataRow["LT_WorkorderItem_Label_RequestDate"] = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate")).Date;
                        dataRow["LT_WorkorderItem_Label_PriorityID"] = dr.GetString("aPriorityName");
                        dataRow["LT_WorkorderItem_Label_WorkorderStatusID"] = dr.GetString("aWorkorderItemStatusName");
                        // The unit display text is assembled from model number, model name,
                        // vendor, serial and description in the global default unit-name format.
                        dataRow["LT_Unit_Label_Serial"] = Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat);
                        dataRow["LT_O_UnitModel"] = dr.GetString("aUnitModelName");
                        dataRow["LT_O_UnitServiceType"] = dr.GetString("aWIUnitServiceTypeName");
                        dataRow["LT_WorkorderItem_Label_TechNotes"] = dr.GetString("aTechNotes");
                        // Warranty is stored as bool; the custom fields below are copied as text
                        // one after another.
                        dataRow["LT_WorkorderItem_Label_WarrantyService"] = dr.GetBoolean("aWarrantyService");
                        // Custom fields 1 through 0 map one-to-one from the item's aCustom
                        // columns.
                        dataRow["LT_WorkorderItem_Label_Custom1"] = dr.GetString("aCustom1");
                        dataRow["LT_WorkorderItem_Label_Custom2"] = dr.GetString("aCustom2");
                        dataRow["LT_WorkorderItem_Label_Custom3"] = dr.GetString("aCustom3");
                        dataRow["LT_WorkorderItem_Label_Custom4"] = dr.GetString("aCustom4");
                        dataRow["LT_WorkorderItem_Label_Custom5"] = dr.GetString("aCustom5");
                        dataRow["LT_WorkorderItem_Label_Custom6"] = dr.GetString("aCustom6");
                        dataRow["LT_WorkorderItem_Label_Custom7"] = dr.GetString("aCustom7");
                        dataRow["LT_WorkorderItem_Label_Custom8"] = dr.GetString("aCustom8");
                        dataRow["LT_WorkorderItem_Label_Custom9"] = dr.GetString("aCustom9");
                        dataRow["LT_WorkorderItem_Label_Custom0"] = dr.GetString("aCustom0");

                        // Added once per item; later rows with the same item ID skip this block.
                        ds.Tables["WorkorderItem"].Rows.Add(dataRow);
                    }
                    //============= SCHEDULED USERS =======================
                    if (!ds.Tables["WorkorderItemScheduledUser"].Rows.Contains(dr.GetGuid("aWorkorderItemScheduledUserID")))
                    {
                        // Scheduled users hang off items through WorkorderItemID, and each is
                        // keyed by its own ID.
                        dataRow = ds.Tables["WorkorderItemScheduledUser"].NewRow();
                        dataRow["ID"] = dr.GetGuid("aWorkorderItemScheduledUserID");
                        // The link uses the item ID from the same reader row, which matches a row
                        // in the WorkorderItem table.
                        dataRow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");

                        // The estimated quantity is copied as a decimal without any calculation.
                        dataRow["LT_WorkorderItemScheduledUser_Label_EstimatedQuantity"] = dr.GetDecimal("aEstimatedQuantity");
                        Guid WSUserID = dr.GetGuid("aScheduledUserID");
                        // The scheduled user's ID is resolved through the user pick list for
                        // display.
                        dataRow["LT_WorkorderItemScheduledUser_Label_UserID"] = UPL[WSUserID];
                        // The relative text compares the local start time with dtCurrent, which
                        // was captured once before the query.
                        dataRow["LT_WorkorderItemScheduledUser_Label_StartDateRelative"] = rtfm.Format(dtCurrent, DBUtil.ToLocal(dr.GetSmartDate("aStartDate")));
                        // The absolute start and stop dates are kept too, each reduced to its Date
                        // part.
                        dataRow["LT_WorkorderItemScheduledUser_Label_StartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aStartDate")).Date;
                        dataRow["LT_WorkorderItemScheduledUser_Label_StopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aStopDate")).Date;
                        // Guid.Empty means no rate is assigned, so the rate lookup is skipped.
                        Guid WSURateID = dr.GetGuid("aScheduledUserRateID");
                        if (WSURateID != System.Guid.Empty)
                        {
                            // The rate pick list indexer supplies both the rate name and its
                            // account number.
                            RatePickList.RatePickListInfo RPLI = RPL[WSURateID];
                            dataRow["LT_WorkorderItemScheduledUser_Label_ServiceRateID"] = RPLI.Name;
                            dataRow["LT_Rate_Label_AccountNumber"] = RPLI.AccountNumber;
                        }
                        else
                        {
                            // With no rate, the rate name is an empty string and the account
                            // number column is not set at all.
                            dataRow["LT_WorkorderItemScheduledUser_Label_ServiceRateID"] = "";
                        }


                        // Added once per scheduled-user ID.
                        ds.Tables["WorkorderItemScheduledUser"].Rows.Add(dataRow);
                    }



                    //============= TASKS =======================
                    if (!ds.Tables["WorkorderItemTask"].Rows.Contains(dr.GetGuid("aWorkorderItemTaskID")))
                    {
                        // Task rows link to items the same way, by WorkorderItemID.
                        dataRow = ds.Tables["WorkorderItemTask"].NewRow();
                        dataRow["ID"] = dr.GetGuid("aWorkorderItemTaskID");
                        dataRow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");

                        // Incomplete and Complete get their own localized labels; every other
                        // stored value shows the not-applicable label.
                        switch ((WorkorderItemTaskCompletionTypes)dr.GetInt16("aWorkorderItemTaskCmpltnType"))
                        {
                            case WorkorderItemTaskCompletionTypes.Incomplete:
                                dataRow["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = cmpltTypeIncomplete;
                                break;
                            case WorkorderItemTaskCompletionTypes.Complete:
                                dataRow["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = cmpltTypeComplete;
                                break;
                            default:
                                dataRow["LT_WorkorderItemTask_Label_WorkorderItemTaskCompletionType"] = cmpltTypeNa;
                                break;
                        }
                        // Task and task-group names come straight from their joined tables.
                        dataRow["LT_Task_Label_Name"] = dr.GetString("aTaskName");
                        dataRow["LT_TaskGroup_Label_Name"] = dr.GetString("aTaskGroupName");


                        // Added once per task ID.
                        ds.Tables["WorkorderItemTask"].Rows.Add(dataRow);
                    }


                    //============= PARTS =======================
                    if (!ds.Tables["WorkorderItemPart"].Rows.Contains(dr.GetGuid("aWorkorderItemPartID")))
                    {
                        // Part rows are keyed by their own ID and linked to the item; their money
                        // columns are computed further down.
                        dataRow = ds.Tables["WorkorderItemPart"].NewRow();

                        dataRow["ID"] = dr.GetGuid("aWorkorderItemPartID");
                        dataRow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");


                        // The part display text is built from name, number, UPC, manufacturer,
                        // category and assembly in the global default part format.
                        dataRow["LT_WorkorderItemPart_Label_PartID"] = Part.PartDisplayFormatter(dr.GetString("aPartName"), dr.GetString("aPartNumber"), dr.GetString("aUPC"), dr.GetString("aPartManufacturerName"), dr.GetString("aPartCategoryName"), dr.GetString("aPartAssemblyName"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);
                        dataRow["LT_WorkorderItemPart_Label_PartWarehouseID"] = dr.GetString("aPartWarehouseName");
                        // A part with no sale tax code gets zero rates, both exemptions set and
                        // tax-on-tax off, so both tax amounts computed below come out as 0.00.
                        Guid TaxPartSaleID = dr.GetGuid("aTaxPartSaleID");
                        if (TaxPartSaleID != System.Guid.Empty)
                        {
                            // The tax code pick list supplies the code's name, both rates, both
                            // exemption flags and the tax-on-tax flag.
                            TaxCodeList.TaxCodeListInfo TCLI = TCL[TaxPartSaleID];
                            dataRow["LT_WorkorderItemPart_Label_TaxPartSaleID"] = TCLI.Name;
                            dataRow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dataRow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            dataRow["LT_WorkorderItemPart_Label_TaxPartSaleID"] = "";
                            dataRow["LT_TaxCode_Label_TaxA"] = 0.0m;
                            dataRow["LT_TaxCode_Label_TaxB"] = 0.0m;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }


                        // The serial number comes from the APARTSERIAL join and is stored as text.
                        dataRow["LT_WorkorderItemPart_Label_PartSerialID"] = dr.GetString("aSerialNumber");

                        // Category and assembly names also appear inside the part display text;
                        // they are stored here as separate columns.
                        dataRow["LT_O_PartCategory"] = dr.GetString("aPartCategoryName");
                        dataRow["LT_O_PartAssembly"] = dr.GetString("aPartAssemblyName");
                        dataRow["LT_WorkorderItemPart_Label_Description"] = dr.GetString("aWOIPartDescription");
                        // Quantity, cost, price and discount are copied as decimals; the
                        // calculation below reads quantity, price and discount back from the row.
                        dataRow["LT_WorkorderItemPart_Label_Quantity"] = dr.GetDecimal("aQuantity");
                        dataRow["LT_WorkorderItemPart_Label_Cost"] = dr.GetDecimal("aCost");
                        dataRow["LT_WorkorderItemPart_Label_Price"] = dr.GetDecimal("aPrice");
                        dataRow["LT_WorkorderItemPart_Label_Discount"] = dr.GetDecimal("aDiscount");

                        // The used flag is stored as bool for display only and does not affect the
                        // totals.
                        dataRow["LT_WorkorderItemPart_Label_Used"] = dr.GetBoolean("aUsed");


                        //UI calculated values
                        decimal NetValue;
                        // The calculation reads its inputs back from the row, so the tax and price
                        // columns must already be set above or the casts fail.
                        decimal PartPrice;
                        decimal PartDiscount;

                        NetValue = 0.0m;

                        decimal PartQuantity = (decimal)dataRow["LT_WorkorderItemPart_Label_Quantity"];
                        PartPrice = (decimal)dataRow["LT_WorkorderItemPart_Label_Price"];
                        PartDiscount = (decimal)dataRow["LT_WorkorderItemPart_Label_Discount"];

                        // The gross amount is rounded to cents, with halves rounded away from
                        // zero. For quantity 3 at 19.99, the gross is 59.97.
                        NetValue = decimal.Round(PartQuantity * PartPrice, 2, MidpointRounding.AwayFromZero);
                        // Discount acts as a fraction of the rounded gross. At 0.10, 59.97 × 0.10
                        // = 5.997, which rounds to 6.00, leaving a net of 53.97.
                        NetValue -= decimal.Round(NetValue * PartDiscount, 2, MidpointRounding.AwayFromZero);

                        // Tax A and tax B below are both computed from this rounded net value.
                        dataRow["LT_UI_Label_NetValue"] = NetValue;

                        // Tax A is net times rate, rounded. At 0.05, 53.97 × 0.05 = 2.6985, which
                        // rounds to 2.70.
                        dataRow["LT_TaxCode_Label_TaxAValue"] = decimal.Round(NetValue * (decimal)dataRow["LT_TaxCode_Label_TaxA"], 2, MidpointRounding.AwayFromZero);
                        // With tax-on-tax on, tax B is charged on the net plus tax A. At 0.07,
                        // (53.97 + 2.70) × 0.07 = 3.9669, which rounds to 3.97; with it off, 53.97
                        // × 0.07 = 3.7779, which rounds to 3.78.
                        if ((bool)dataRow["LT_TaxCode_Label_TaxOnTax"])
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((NetValue + (decimal)dataRow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        else
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(NetValue * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);

                        // Line total is net plus both taxes, rounded once more: 53.97 + 2.70 +
                        // 3.97 = 60.64 with tax-on-tax on.
                        dataRow["LT_UI_Label_LineTotal"] = decimal.Round(NetValue + (decimal)dataRow["LT_TaxCode_Label_TaxBValue"] + (decimal)dataRow["LT_TaxCode_Label_TaxAValue"], 2, MidpointRounding.AwayFromZero);




                        // Added once per part ID.
                        ds.Tables["WorkorderItemPart"].Rows.Add(dataRow);
                    }


                    //============= LABOR =======================
                    if (!ds.Tables["WorkorderItemLabor"].Rows.Contains(dr.GetGuid("aWorkorderItemLaborID")))
                    {
                        // Labor rows link to items and keep the user, rate, tax and time details,
                        // plus the computed totals.
                        dataRow = ds.Tables["WorkorderItemLabor"].NewRow();
                        dataRow["ID"] = dr.GetGuid("aWorkorderItemLaborID");
                        dataRow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");
                        // The labor user's ID is resolved to a display value through the user pick
                        // list.
                        dataRow["LT_WorkorderItemLabor_Label_UserID"] = UPL[dr.GetGuid("aWILUserID")];
                        // Guid.Empty means no labor rate. In that case the charge is 0.00, so the
                        // net and both taxes come out as zero.
                        Guid LaborRateID = dr.GetGuid("aWILRateID");
                        if (LaborRateID != System.Guid.Empty)
                        {
                            // The rate pick list supplies name, charge, account number and the
                            // singular and plural unit names.
                            RatePickList.RatePickListInfo RPLI = RPL[LaborRateID];
                            dataRow["LT_WorkorderItemLabor_Label_ServiceRateID"] = RPLI.Name;
                            dataRow["LT_WorkorderItemLabor_Label_LaborRateCharge"] = RPLI.Charge;
                            dataRow["LT_Rate_Label_AccountNumber"] = RPLI.AccountNumber;
                            // The singular unit name is used only when the quantity is exactly
                            // 1.0; 0, 0.5 and 2 all take the plural.
                            if (dr.GetDecimal("aServiceRateQuantity") == 1.0m)
                            dataRow["LT_WorkorderItemLabor_Label_LaborRateUnit"] = RPLI.UnitNameSingle;
                            else
                            dataRow["LT_WorkorderItemLabor_Label_LaborRateUnit"] = RPLI.UnitNamePlural;
                        }
                        else
                        {
                            dataRow["LT_WorkorderItemLabor_Label_ServiceRateID"] = "";
                            dataRow["LT_WorkorderItemLabor_Label_LaborRateCharge"] = 0.0m;
                            // Without a rate, the account number column is left unset, as it is
                            // for scheduled users.
                            dataRow["LT_WorkorderItemLabor_Label_LaborRateUnit"] = "";
                        }

                        // Labor tax follows the same defaults as parts: no code means zero rates,
                        // exempt and no tax-on-tax.
                        Guid LaborTaxID = dr.GetGuid("aWILTaxRateSaleID");
                        if (LaborTaxID != System.Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo TCLI = TCL[LaborTaxID];
                            dataRow["LT_WorkorderItemLabor_Label_TaxCodeID"] = TCLI.Name;
                            dataRow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dataRow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            dataRow["LT_WorkorderItemLabor_Label_TaxCodeID"] = "";
                            dataRow["LT_TaxCode_Label_TaxA"] = 0.0m;
                            dataRow["LT_TaxCode_Label_TaxB"] = 0.0m;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }
                        // Service start and stop times are reduced to their local Date part.
                        dataRow["LT_WorkorderItemLabor_Label_ServiceStartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aServiceStartDate")).Date;
                        dataRow["LT_WorkorderItemLabor_Label_ServiceStopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aServiceStopDate")).Date;
                        dataRow["LT_WorkorderItemLabor_Label_ServiceRateQuantity"] = dr.GetDecimal("aServiceRateQuantity");
                        dataRow["LT_WorkorderItemLabor_Label_NoChargeQuantity"] = dr.GetDecimal("aNoChargeQuantity");
                        dataRow["LT_WorkorderItemLabor_Label_ServiceDetails"] = dr.GetString("aServiceDetails");
                        // Labor counts as banked whenever a service bank ID is present, that is,
                        // not Guid.Empty.
                        dataRow["LT_WorkorderItemLabor_Label_LaborBanked"] = !(dr.GetGuid("aServiceBankID") == System.Guid.Empty);


                        //UI calculated values
                        decimal NetValue;
                        // Labor has no discount, so its net value is just rate quantity times
                        // charge.
                        decimal ServiceRateQuantity;
                        decimal ServiceRateCharge;

                        NetValue = 0.0m;

                        ServiceRateQuantity = (decimal)dataRow["LT_WorkorderItemLabor_Label_ServiceRateQuantity"];
                        ServiceRateCharge = (decimal)dataRow["LT_WorkorderItemLabor_Label_LaborRateCharge"];

                        // For 2.5 units at 80.00, the net is 200.00; the no-charge quantity plays
                        // no part.
                        NetValue = decimal.Round(ServiceRateQuantity * ServiceRateCharge, 2, MidpointRounding.AwayFromZero);

                        dataRow["LT_UI_Label_NetValue"] = NetValue;

                        // Tax A and tax B use the same formulas as for parts, applied to the labor
                        // net value.
                        dataRow["LT_TaxCode_Label_TaxAValue"] = decimal.Round(NetValue * (decimal)dataRow["LT_TaxCode_Label_TaxA"], 2, MidpointRounding.AwayFromZero);
                        if ((bool)dataRow["LT_TaxCode_Label_TaxOnTax"])
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((NetValue + (decimal)dataRow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        else
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(NetValue * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);

                        // No final rounding here. Each term is already rounded to two places, so
                        // the sum also has at most two decimals; for 200.00 with 0.05 and 0.07 and
                        // no tax-on-tax, the total is 200.00 + 10.00 + 14.00 = 224.00.
                        dataRow["LT_UI_Label_LineTotal"] = NetValue + (decimal)dataRow["LT_TaxCode_Label_TaxBValue"] + (decimal)dataRow["LT_TaxCode_Label_TaxAValue"];


                        // Added once per labor ID.
                        ds.Tables["WorkorderItemLabor"].Rows.Add(dataRow);
                    }



                    //============= TRAVEL =======================
                    if (!ds.Tables["WorkorderItemTravel"].Rows.Contains(dr.GetGuid("aWorkorderItemTravelID")))
                    {
                        // Travel rows mirror labor: user, rate, tax, dates and quantities, plus
                        // the computed totals.
                        dataRow = ds.Tables["WorkorderItemTravel"].NewRow();
                        dataRow["ID"] = dr.GetGuid("aWorkorderItemTravelID");
                        dataRow["WorkorderItemID"] = dr.GetGuid("aWorkorderItemID");

                        // The travel user's ID is resolved through the user pick list.
                        dataRow["LT_WorkorderItemTravel_Label_UserID"] = UPL[dr.GetGuid("aWITUserID")];
                        // Guid.Empty means no travel rate, giving a 0.00 charge and zero totals.
                        Guid TravelRateID = dr.GetGuid("aTravelRateID");
                        if (TravelRateID != System.Guid.Empty)
                        {
                            RatePickList.RatePickListInfo RPLI = RPL[TravelRateID];
                            dataRow["LT_WorkorderItemTravel_Label_ServiceRateID"] = RPLI.Name;
                            dataRow["LT_WorkorderItemTravel_Label_TravelRateCharge"] = RPLI.Charge;
                            dataRow["LT_Rate_Label_AccountNumber"] = RPLI.AccountNumber;
                            // As with labor, only a quantity of exactly 1.0 takes the singular
                            // unit name.
                            if (dr.GetDecimal("aTravelRateQuantity") == 1.0m)
                            dataRow["LT_WorkorderItemTravel_Label_TravelRateUnit"] = RPLI.UnitNameSingle;
                            else
                            dataRow["LT_WorkorderItemTravel_Label_TravelRateUnit"] = RPLI.UnitNamePlural;
                        }
                        else
                        {
                            dataRow["LT_WorkorderItemTravel_Label_ServiceRateID"] = "";
                            dataRow["LT_WorkorderItemTravel_Label_TravelRateCharge"] = 0.0m;
                            dataRow["LT_WorkorderItemTravel_Label_TravelRateUnit"] = "";
                        }

                        // Travel tax defaults match parts and labor when no code is set.
                        Guid TravelTaxID = dr.GetGuid("aWITTaxRateSaleID");
                        if (TravelTaxID != System.Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo TCLI = TCL[TravelTaxID];
                            dataRow["LT_WorkorderItemTravel_Label_TaxCodeID"] = TCLI.Name;
                            dataRow["LT_TaxCode_Label_TaxA"] = TCLI.TaxA;
                            dataRow["LT_TaxCode_Label_TaxB"] = TCLI.TaxB;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = TCLI.TaxAExempt;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = TCLI.TaxBExempt;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = TCLI.TaxOnTax;
                        }
                        else
                        {
                            dataRow["LT_WorkorderItemTravel_Label_TaxCodeID"] = "";
                            dataRow["LT_TaxCode_Label_TaxA"] = 0.0m;
                            dataRow["LT_TaxCode_Label_TaxB"] = 0.0m;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }

                        // Travel start and stop times are reduced to their local Date part.
                        dataRow["LT_WorkorderItemTravel_Label_TravelStartDate"] = DBUtil.ToLocal(dr.GetSmartDate("aTravelStartDate")).Date;
                        dataRow["LT_WorkorderItemTravel_Label_TravelStopDate"] = DBUtil.ToLocal(dr.GetSmartDate("aTravelStopDate")).Date;
                        dataRow["LT_WorkorderItemTravel_Label_TravelRateQuantity"] = dr.GetDecimal("aTravelRateQuantity");
                        dataRow["LT_WorkorderItemTravel_Label_NoChargeQuantity"] = dr.GetDecimal("aWITNoChargeQuantity");
                        dataRow["LT_WorkorderItemTravel_Label_TravelDetails"] = dr.GetString("aTravelDetails");

                        // Distance is copied for display only and is not used in any charge.
                        dataRow["LT_WorkorderItemTravel_Label_Distance"] = dr.GetDecimal("aDistance");

                        //UI calculated values
                        decimal NetValue;
                        // Travel net value is rate quantity times charge, with no discount.
                        decimal TravelRateQuantity;
                        decimal TravelRateCharge;

                        NetValue = 0.0m;

                        TravelRateQuantity = (decimal)dataRow["LT_WorkorderItemTravel_Label_TravelRateQuantity"];
                        TravelRateCharge = (decimal)dataRow["LT_WorkorderItemTravel_Label_TravelRateCharge"];

                        // For 1.5 units at 45.50, the net is 68.25.
                        NetValue = decimal.Round(TravelRateQuantity * TravelRateCharge, 2, MidpointRounding.AwayFromZero);

                        dataRow["LT_UI_Label_NetValue"] = NetValue;

                        // Tax A and tax B use the same formulas as for parts and labor.
                        dataRow["LT_TaxCode_Label_TaxAValue"] = decimal.Round(NetValue * (decimal)dataRow["LT_TaxCode_Label_TaxA"], 2, MidpointRounding.AwayFromZero);
                        if ((bool)dataRow["LT_TaxCode_Label_TaxOnTax"])
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round((NetValue + (decimal)dataRow["LT_TaxCode_Label_TaxAValue"]) * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        else
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(NetValue * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);

                        // Summed without a final rounding, as for labor; the terms are already
                        // rounded to cents.
                        dataRow["LT_UI_Label_LineTotal"] = NetValue + (decimal)dataRow["LT_TaxCode_Label_TaxBValue"] + (decimal)dataRow["LT_TaxCode_Label_TaxAValue"];


                        // Added once per travel ID; this is the last child table handled on each
                        // pass.
                        ds.Tables["WorkorderItemTravel"].Rows.Add(dataRow);
                    }

                } //while

            }
            finally
            {
                //if we got one close it
                if (dr != null)
                    dr.Close();
            }


        }//data portal Fetch

        #endregion

    } //Class WorkorderQuoteDetailedReportData

} //namespace
