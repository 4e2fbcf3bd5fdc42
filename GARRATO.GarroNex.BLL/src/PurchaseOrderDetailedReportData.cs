/*
 * Builds the data set behind a detailed purchase order report: one row per purchase order, vendor
 * and client address rows linked to it, and one row per order item with its tax and line totals.
 * The static entry points build a Criteria from grid filter XML, a list of purchase order IDs, or
 * both, plus a record cap. They pass it to DataPortal.Fetch, which runs DataPortal_Fetch on a
 * fresh instance, and they return that instance's ds field. DataPortal_Fetch first loads the empty
 * schema through InitDS, then runs one header query and, for each header row, a second query for
 * that order's items. An empty ID list skips the database and returns the schema-only set.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace GARRATO.GarroNex.BLL
{

    /// <summary>
    /// Instances exist only inside the data portal or in GetListFromIDList, because the constructor
    /// is private, and callers receive the ds field rather than the object itself.
    /// </summary>
    [Serializable()]
    public class PurchaseOrderDetailedReportData : ReadOnlyBase
    {
        /// <summary>
        /// Report data filled by InitDS and DataPortal_Fetch; it stays null until InitDS runs, so
        /// every path that returns it calls InitDS first.
        /// </summary>
        private ReportDataSet ds;
        #region Business Methods



        /// <summary>
        /// Serializable so the data portal can carry it to wherever DataPortal_Fetch runs; a
        /// non-null IDList takes precedence, and CriteriaXML is then ignored by the fetch.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// Positive values add TOP n to the header query; zero or negative values, such as the
            /// -1 passed by the public factories, leave it uncapped.
            /// </summary>
            public int MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                this.CriteriaXML = _CriteriaXML;
                this.IDList = _IDList;
                this.MaxRecords = _MaxRecords;
            }
        }


        private PurchaseOrderDetailedReportData()
        { /* require use of factory methods */ }

        #endregion

		#region Data Access


        /// <summary>
        /// Passes both a filter and an ID list; if IDList is non-null the fetch builds its own
        /// WHERE clause from the IDs and Filter goes unused, while MaxRecords still caps the header
        /// rows.
        /// </summary>
        internal static ReportDataSet Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return ((PurchaseOrderDetailedReportData)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords))).ds;
		}
        #endregion

        #region Factory Methods

        public static string ReportKey
        {
            get { return "PurchaseOrderDetailed"; }
        }

        /// <summary>
        /// A little app consistency in naming our ID field/criteria 
        /// </summary>
        public static string IDField
        {
            // Delegates to PurchaseOrderList so this report and the list share one criteria name.
            get { return PurchaseOrderList.IDField; }
        }

        /// <summary>
        /// A service centre detailed record ID "field name" is the same as the list ID field name
        /// but if other reports surface that are lists and detailed forms then this could cause a problem
        /// so we explicitly state the "field name" or "criteria name" for a detailed ID in a report
        /// </summary>
        public static string IDFieldDetailed
        {
            // Resolves through IDField, so it yields the same value as PurchaseOrderList.IDField.
            get { return IDField; }
        }

 
        /// <summary>
        /// Fetches every purchase order matching the grid filter and sort held in xmlCriteria, with
        /// no ID list and no record cap.
        /// </summary>
        public static ReportDataSet GetItems(string xmlCriteria)
        {
            return ((PurchaseOrderDetailedReportData)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1))).ds;
        }

        //Single item - for the cases where we need to show just one item
        //eg: immediate printing from a form
        public static ReportDataSet GetItem(Guid PurchaseOrderID)
        {
            // Wraps the one ID in a list so single-order printing shares the ID-list path,
            // including its fixed ordering by aPurchaseOrder.aID.
            return GetListFromIDList(new List<Guid>() { PurchaseOrderID });
        }

        public static ReportDataSet GetListFromIDList(List<Guid> WorkorderIDList)
        {
            //SPECIAL CASE, dev express chokes sometimes if no data is returned so give it an empty one
            if (WorkorderIDList.Count == 0)
            {
                // A throwaway instance is built directly, bypassing the data portal, so InitDS can
                // produce a dataset with all tables defined but no rows.
                PurchaseOrderDetailedReportData dldTemp = new PurchaseOrderDetailedReportData();
                dldTemp.InitDS();
                return dldTemp.ds;
            }
            // Reached only with at least one ID, which the trailing-comma trim in DataPortal_Fetch
            // relies on; the empty filter string is unused on this path.
            return ((PurchaseOrderDetailedReportData)DataPortal.Fetch(new Criteria("", WorkorderIDList, -1))).ds;
        }
        #endregion

        /// <summary>
        /// Creates a new ReportDataSet and loads its tables and columns from the XSD embedded in
        /// this assembly, so every column name written by DataPortal_Fetch has to exist in that
        /// schema or the row indexer throws.
        /// </summary>
        private void InitDS()
        {
            ds = new ReportDataSet();


            //SCHEMA DEFINITION
            /////////////////////////////////////////////////////
            //NOTE that mandatory column "Criteria" is not defined here - not applicable as this is a single form not a list view          




            //define a schema and load it from the designtime-constructed schema file used by the report designer
            Stream str = Assembly.GetExecutingAssembly().GetManifestResourceStream("GARRATO.GarroNex.BLL.PurchaseOrderDetailedSchema.xsd");
            // The resource name must match the embedded XSD's full manifest name, or no stream is
            // found and no tables get defined.
            ds.ReadXmlSchema(str);
            // Sets the dataset's ShowOnlyStartingWith filter to the PurchaseOrder prefix, the name
            // of the root table filled by the fetch.
            ds.ShowOnlyStartingWith = "PurchaseOrder";
        }


        /// <summary>
        /// Rebuilds ds from the schema, reads the header rows, and for each one adds the
        /// PurchaseOrder row, the optional vendor and client rows and the item rows, all linked by
        /// the purchase order ID. Lookup lists and status texts are loaded once before the loop so
        /// each row only indexes into them.
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            //INIT DATASET and view schema
            //use this to ensure if no records a clean set is still returned
            InitDS();

            //FETCH PAGE OF DATA
            //FETCH BUILDER VALUES
            /////////////////////////
            Criteria myCriteria = (Criteria)Criteria;
            // Declared outside the try so the finally block can close the header reader even when
            // a row conversion or a child query throws.
            SafeDataReader dr = null;
            try
            {
                // Each status label is looked up once here and reused for every row by the switch
                // below.
                string LocalizedText_PurchaseOrderStatus_OpenNotYetOrdered = LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.PurchaseOrderStatus.OpenNotYetOrdered");
                string LocalizedText_PurchaseOrderStatus_OpenOrdered = LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.PurchaseOrderStatus.OpenOrdered");
                string LocalizedText_PurchaseOrderStatus_OpenPartialReceived = LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.PurchaseOrderStatus.OpenPartialReceived");
                string LocalizedText_PurchaseOrderStatus_ClosedPartialReceived = LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.PurchaseOrderStatus.ClosedPartialReceived");
                string LocalizedText_PurchaseOrderStatus_ClosedFullReceived = LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.PurchaseOrderStatus.ClosedFullReceived");
                string LocalizedText_PurchaseOrderStatus_ClosedNoneReceived = LocalizedTextTable.GetLocalizedTextDirect("PurchaseOrder.Label.PurchaseOrderStatus.ClosedNoneReceived");



                // Tax codes, users and units of measure are loaded once; rows later index into
                // them by ID instead of querying again.
                TaxCodeList TaxCodeList = TaxCodeList.GetList();
                UserPickList UserList = UserPickList.GetList(false);
                RatePickList RateList = RatePickList.GetList(false);
                UnitOfMeasurePickList UnitOfMeasureList = UnitOfMeasurePickList.GetList(false);



                //DYNAMIC SQL FOR REPORT DATA
                ////////////////////////////////////////////////////////////////////////////
                DBCommandWrapper cmdWrapper = null;

                // The ~MAXRECS~ placeholder sits right after SELECT and is replaced on both
                // branches before the query runs. All joins are outer joins, so a purchase order
                // with no creator, client, vendor or project still returns a row.
                string sql = "SELECT ~MAXRECS~ aPurchaseOrder.aID, aPurchaseOrder.aPONumber, aPurchaseOrder.aStatus, aPurchaseOrder.aVendorMemo, " +
                    "aPurchaseOrder.aNotes, aClient.aID AS aClientID, aClient.aName AS aClientName,  " +
                    "aPurchaseOrder.aReferenceNumber, aProject.aID AS aProjectID, aProject.aName AS aProjectName, " +
                    "aVendor.aID AS aVendorID, aVendor.aName AS aVendorName, aVendor.AACCOUNTNUMBER AS aVendorAccount, " +
                    "aPurchaseOrder.aOrderedDate, aPurchaseOrder.aExpectedReceiveDate, aPurchaseOrder.aCreated AS aCreatedDate, " +
                    "aPurchaseOrder.aCreator AS aCreatorID, aPurchaseOrder.aModified AS aModifiedDate, " +
                    "aCreatorUser.aInitials AS aCreatorInitials,  aModifierUser.aInitials AS aModifierInitials,  aPurchaseOrder.aCustom1,  " +
                    "aPurchaseOrder.aCustom2, aPurchaseOrder.aCustom3,  aPurchaseOrder.aCustom4,  aPurchaseOrder.aCustom5, " +
                    "aPurchaseOrder.aCustom6,  aPurchaseOrder.aCustom7, aPurchaseOrder.aCustom8,  aPurchaseOrder.aCustom9,  " +
                    "aPurchaseOrder.aCustom0 FROM aPurchaseOrder " +
                    "LEFT OUTER JOIN aUser aModifierUser ON aPurchaseOrder.aModifier = aModifierUser.aID " +
                    "LEFT OUTER JOIN aUser aCreatorUser ON aPurchaseOrder.aCreator = aCreatorUser.aID " +
                    "LEFT OUTER JOIN aClient ON aPurchaseOrder.aDropShipToClientID = aClient.aID " +
                    "LEFT OUTER JOIN aVendor ON aPurchaseOrder.aVendorID = aVendor.aID " +
                    "LEFT OUTER JOIN aProject ON aPurchaseOrder.aProjectID = aProject.aID ";

                if (myCriteria.MaxRecords > 0)
                {
                    // Example: MaxRecords 50 turns the start into SELECT TOP 50
                    // aPurchaseOrder.aID, and so on.
                    sql = sql.Replace("~MAXRECS~", "TOP " + myCriteria.MaxRecords.ToString());
                }
                else
                {
                    // Zero or negative leaves a plain SELECT with no row cap.
                    sql = sql.Replace("~MAXRECS~", "");
                }

                //if no order cols then use first col for sorting
                string orderByCol = " aPurchaseOrder.aID ";
                //if IDList criteria then convert to filter
                if (myCriteria.IDList != null)
                {

                    // Each ID is appended as a quoted, braced, upper-cased GUID followed by a
                    // comma, so two IDs yield in ('{X}','{Y}', before the last comma is trimmed.
                    StringBuilder sbIDListCriteria = new StringBuilder();

                    sbIDListCriteria.Append(" WHERE (aPurchaseOrder.aID in (");
                    foreach (Guid id in myCriteria.IDList)
                    {
                        sbIDListCriteria.Append("'");
                        sbIDListCriteria.Append("{");
                        sbIDListCriteria.Append(id.ToString().ToUpperInvariant());
                        sbIDListCriteria.Append("}");
                        sbIDListCriteria.Append("',");
                    }
                    //remove trailing comma
                    sbIDListCriteria.Length = sbIDListCriteria.Length - 1;
                    // The comma after the last ID was already cut by shortening Length by one;
                    // this closes both the IN list and the WHERE group, and ORDER BY
                    // aPurchaseOrder.aID follows.
                    sbIDListCriteria.Append(")) ");
                    cmdWrapper = DBUtil.DB.GetSqlStringCommandWrapper(sql + sbIDListCriteria.ToString() + " ORDER BY " + orderByCol);

                }
                else
                {
                    // Without an ID list, the WHERE text and the ORDER BY come from the criteria
                    // XML through the AyaBizUtils helpers and are appended straight after the
                    // joins.
                    cmdWrapper = DBUtil.DB.GetSqlStringCommandWrapper(sql + AyaBizUtils.GetGridColumnCriteria(myCriteria.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(myCriteria.CriteriaXML));
                }


                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmdWrapper));//NOTE: SafeDataReader implements IDisposable

                DataRow dataRow = null;
                while (dr.Read())
                {
                    // One PurchaseOrder row per header record; the LT_ column names come from the
                    // embedded schema.
                    dataRow = ds.Tables["PurchaseOrder"].NewRow();

                    dataRow["LT_PurchaseOrder_Label_ID"] = dr.GetGuid("aID");
                    // The PO number is stored as text, not as a number.
                    dataRow["LT_PurchaseOrder_Label_PONumber"] = dr.GetInt32("aPONumber").ToString();

                    dataRow["LT_O_Vendor"] = dr.GetString("aVendorName");
                    dataRow["LT_O_Project"] = dr.GetString("aProjectName");
                    dataRow["LT_PurchaseOrder_Label_DropShipToClientID"] = dr.GetString("aClientName");
                    dataRow["LT_PurchaseOrder_Label_ReferenceNumber"] = dr.GetString("aReferenceNumber");
                    dataRow["LT_PurchaseOrder_Label_VendorMemo"] = dr.GetString("aVendorMemo");
                    dataRow["LT_PurchaseOrder_Label_Notes"] = dr.GetString("aNotes");
                    dataRow["LT_Vendor_Label_AccountNumber"] = dr.GetString("aVendorAccount");
                    // Maps the stored status to its localized label; a stored value outside these
                    // six cases leaves the status column unset.
                    switch ((PurchaseOrderStatus)dr.GetInt16("aStatus"))
                    {
                        case PurchaseOrderStatus.OpenNotYetOrdered:
                            dataRow["LT_PurchaseOrder_Label_Status"] = LocalizedText_PurchaseOrderStatus_OpenNotYetOrdered;
                            break;
                        case PurchaseOrderStatus.OpenOrdered:
                            dataRow["LT_PurchaseOrder_Label_Status"] = LocalizedText_PurchaseOrderStatus_OpenOrdered;
                            break;
                        case PurchaseOrderStatus.OpenPartialReceived:
                            dataRow["LT_PurchaseOrder_Label_Status"] = LocalizedText_PurchaseOrderStatus_OpenPartialReceived;
                            break;
                        case PurchaseOrderStatus.ClosedPartialReceived:
                            dataRow["LT_PurchaseOrder_Label_Status"] = LocalizedText_PurchaseOrderStatus_ClosedPartialReceived;
                            break;
                        case PurchaseOrderStatus.ClosedFullReceived:
                            dataRow["LT_PurchaseOrder_Label_Status"] = LocalizedText_PurchaseOrderStatus_ClosedFullReceived;
                            break;
                        case PurchaseOrderStatus.ClosedNoneReceived:
                            dataRow["LT_PurchaseOrder_Label_Status"] = LocalizedText_PurchaseOrderStatus_ClosedNoneReceived;
                            break;
                    }
                    // Dates pass through DBUtil.ToLocal and keep only the date part, dropping the
                    // time of day.
                    dataRow["LT_PurchaseOrder_Label_OrderedDate"] = DBUtil.ToLocal(dr.GetSmartDate("aOrderedDate")).Date;
                    dataRow["LT_PurchaseOrder_Label_ExpectedReceiveDate"] = DBUtil.ToLocal(dr.GetSmartDate("aExpectedReceiveDate")).Date;
                    dataRow["LT_Common_Label_Created"] = DBUtil.ToLocal(dr.GetDateTime("aCreatedDate")).Date;
                    // The creator column gets whatever UserList returns for the creator ID.
                    dataRow["LT_Common_Label_Creator"] = UserList[dr.GetGuid("aCreatorID")];


                    dataRow["LT_PurchaseOrder_Label_Custom1"] = dr.GetString("aCustom1");
                    dataRow["LT_PurchaseOrder_Label_Custom2"] = dr.GetString("aCustom2");
                    dataRow["LT_PurchaseOrder_Label_Custom3"] = dr.GetString("aCustom3");
                    dataRow["LT_PurchaseOrder_Label_Custom4"] = dr.GetString("aCustom4");
                    dataRow["LT_PurchaseOrder_Label_Custom5"] = dr.GetString("aCustom5");
                    dataRow["LT_PurchaseOrder_Label_Custom6"] = dr.GetString("aCustom6");
                    dataRow["LT_PurchaseOrder_Label_Custom7"] = dr.GetString("aCustom7");
                    dataRow["LT_PurchaseOrder_Label_Custom8"] = dr.GetString("aCustom8");
                    dataRow["LT_PurchaseOrder_Label_Custom9"] = dr.GetString("aCustom9");
                    dataRow["LT_PurchaseOrder_Label_Custom0"] = dr.GetString("aCustom0");


                    // The header row is added before the child rows that point at it through
                    // PurchaseOrderID.
                    ds.Tables["PurchaseOrder"].Rows.Add(dataRow);


                    //Vendor physical and postal address and contact info block(only if assigned vendor)
                    //////////////////////////////
                    Guid VendorID = dr.GetGuid("aVendorID");
                    // Vendor rows are written only when the order has a non-empty vendor ID; the
                    // vendor then yields one physical address row and one postal address plus
                    // primary contact row, both keyed by the purchase order ID.
                    if (VendorID != Guid.Empty)
                    {
                        Vendor v = Vendor.GetItemNoMRU(VendorID);
                        dataRow = ds.Tables["VendorPhysicalAddress"].NewRow();
                        dataRow["PurchaseOrderID"] = dr.GetGuid("aID");
                        dataRow["LT_Address_Label_FullAddress"] = v.GoToAddress.FullAddress;
                        ds.Tables["VendorPhysicalAddress"].Rows.Add(dataRow);
                        dataRow = ds.Tables["VendorPostalAddressAndContact"].NewRow();
                        dataRow["PurchaseOrderID"] = dr.GetGuid("aID");
                        dataRow["LT_Contact_Label_FullContact"] = v.GetPrimaryContactDefaultContactInfo();
                        dataRow["LT_Address_Label_FullAddress"] = v.MailToAddress.FullAddress;
                        ds.Tables["VendorPostalAddressAndContact"].Rows.Add(dataRow);
                    }

                    //client physical and POSTAL address block(NO LONGER CONTACT INFO)
                    //////////////////////////////
                    Guid ClientID = dr.GetGuid("aClientID");
                    // Client rows follow the same pattern for the drop-ship client, giving a
                    // physical address row and a postal address plus primary contact row.
                    if (ClientID != Guid.Empty)
                    {
                        Client c = Client.GetItemNoMRU(ClientID);
                        dataRow = ds.Tables["ClientPhysicalAddress"].NewRow();
                        dataRow["PurchaseOrderID"] = dr.GetGuid("aID");
                        dataRow["LT_Address_Label_FullAddress"] = c.GoToAddress.FullAddress;
                        ds.Tables["ClientPhysicalAddress"].Rows.Add(dataRow);
                        dataRow = ds.Tables["ClientPostalAddressAndContact"].NewRow();
                        dataRow["PurchaseOrderID"] = dr.GetGuid("aID");
                        dataRow["LT_Address_Label_FullAddress"] = c.MailToAddress.FullAddress;
                        dataRow["LT_Contact_Label_FullContact"] = c.GetPrimaryContactDefaultContactInfo();
                        ds.Tables["ClientPostalAddressAndContact"].Rows.Add(dataRow);
                    }


                    //PO Items
                    //////////////////////////////////////////////////////////////////
                    SafeDataReader dr2 = DBUtil.GetReaderFromSQLString("SELECT aPartCategory.aName AS aPartCategoryName,  aPartManufacturers.aName AS aPartManufacturerName,  aPartAssembly.aName AS aPartAssemblyName, " +
                        "aPart.aName AS aPartName, aPart.aPartNumber,  aPart.aUPC, aPurchaseOrderItem.aPartID, aPurchaseOrderItem.aPurchaseOrderID, " +
                        "aPurchaseOrderItem.aID,  aPurchaseOrderItem.aQuantityOrdered,  aPurchaseOrderItem.aPurchaseOrderCost,  " +
                        "aPurchaseOrderItem.aQuantityReceived, aPartWarehouse.aName AS aPartWarehouseName, aWorkorderService.aServiceNumber,  " +
                        "aPurchaseOrderItem.aPartRequestedByID,  aPurchaseOrderItem.aClosed,  aPurchaseOrderItem.aPurchaseTaxCodeID, " +
                        "aPart.aManufacturerNumber,  aPart.aWholesalerNumber,  APART.AUNITOFMEASUREID,  aPart.AALTERNATIVEWHOLESALERNUMBER " +
                        "FROM  APURCHASEORDERITEM  " +
                        "LEFT OUTER JOIN APART ON (APURCHASEORDERITEM.APARTID=APART.AID)  " +
                        "LEFT OUTER JOIN AVENDOR aPartManufacturers ON (APART.AMANUFACTURERID=aPartManufacturers.AID)  " +
                        "LEFT OUTER JOIN AWORKORDERITEMPARTREQUEST ON (AWORKORDERITEMPARTREQUEST.AID=APURCHASEORDERITEM.AWORKORDERITEMPARTREQUESTID)  " +
                        "LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDERITEMPARTREQUEST.AWORKORDERITEMID=AWORKORDERITEM.AID)  " +
                        "LEFT OUTER JOIN AWORKORDERSERVICE ON (AWORKORDERITEM.AWORKORDERID=AWORKORDERSERVICE.AWORKORDERID)  " +
                        "LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID)  " +
                        "LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID)  " +
                        "LEFT OUTER JOIN APARTWAREHOUSE ON (APURCHASEORDERITEM.APARTWAREHOUSEID=APARTWAREHOUSE.AID) " +
                        "WHERE aPurchaseOrderItem.aPurchaseOrderID=@ID", dr.GetGuid("aID"));

                    // dr2 holds this order's items, read by a second query with the current
                    // order's aID bound as @ID while dr stays open on the header row; the joins
                    // through the work order item part request supply the service number for
                    // linked items.
                    while (dr2.Read())
                    {
                        // One Item row per order item, linked back to its header by
                        // PurchaseOrderID.
                        dataRow = ds.Tables["Item"].NewRow();
                        dataRow["ID"] = dr2.GetGuid("aID");
                        dataRow["LT_PurchaseOrderItem_Label_QuantityReceived"] = dr2.GetDecimal("aQuantityReceived");
                        dataRow["LT_PurchaseOrderItem_Label_QuantityOrdered"] = dr2.GetDecimal("aQuantityOrdered");
                        dataRow["LT_PurchaseOrderItem_Label_PartRequestedByID"] = UserList[dr2.GetGuid("aPartRequestedByID")];
                        // A service number of 0 is shown as blank text, any other value as its
                        // digits.
                        dataRow["LT_PurchaseOrderItem_Label_WorkorderNumber"] = dr2.GetInt32("aServiceNumber") == 0 ? "" : dr2.GetInt32("aServiceNumber").ToString();
                        dataRow["LT_PurchaseOrderItem_Label_PurchaseOrderCost"] = dr2.GetDecimal("aPurchaseOrderCost");
                        dataRow["LT_O_PartWarehouse"] = dr2.GetString("aPartWarehouseName");
                        dataRow["LT_PurchaseOrderItem_Label_Closed"] = dr2.GetBoolean("aClosed");
                        dataRow["PurchaseOrderID"] = dr2.GetGuid("aPurchaseOrderID");

                        //tax code
                        Guid ItemTaxCodeID = dr2.GetGuid("aPurchaseTaxCodeID");
                        // With a tax code, the rates and flags are copied from the preloaded
                        // TaxCodeList entry; without one, rates are 0, both taxes are exempt and
                        // tax-on-tax is off, so both tax values below come out 0 and the line
                        // total equals the net value.
                        if (ItemTaxCodeID != Guid.Empty)
                        {
                            TaxCodeList.TaxCodeListInfo tc = TaxCodeList[ItemTaxCodeID];
                            dataRow["LT_O_TaxCode"] = tc.Name;
                            dataRow["LT_TaxCode_Label_TaxA"] = tc.TaxA;
                            dataRow["LT_TaxCode_Label_TaxB"] = tc.TaxB;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = tc.TaxAExempt;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = tc.TaxBExempt;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = tc.TaxOnTax;
                        }
                        else
                        {
                            dataRow["LT_O_TaxCode"] = "";
                            dataRow["LT_TaxCode_Label_TaxA"] = 0m;
                            dataRow["LT_TaxCode_Label_TaxB"] = 0m;
                            dataRow["LT_TaxCode_Label_TaxAExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxBExempt"] = true;
                            dataRow["LT_TaxCode_Label_TaxOnTax"] = false;
                        }

                        // The part's display text is built from its name, number, UPC,
                        // manufacturer, category and assembly in the global default part display
                        // format.
                        dataRow["LT_O_Part"] = Part.PartDisplayFormatter(dr2.GetString("aPartName"), dr2.GetString("aPartNumber"), dr2.GetString("aUPC"), dr2.GetString("aPartManufacturerName"), dr2.GetString("aPartCategoryName"), dr2.GetString("aPartAssemblyName"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);
                        dataRow["LT_Part_Label_ManufacturerNumber"] = dr2.GetString("aManufacturerNumber");
                        dataRow["LT_Part_Label_WholesalerNumber"] = dr2.GetString("aWholesalerNumber");
                        dataRow["LT_Part_Label_AlternativeWholesalerNumber"] = dr2.GetString("AALTERNATIVEWHOLESALERNUMBER");


                        // Defaults to empty text and is replaced only when the part has a unit of
                        // measure ID that the preloaded list contains, so an unknown ID never
                        // indexes the list.
                        dataRow["LT_O_UnitOfMeasure"] = string.Empty;
                        Guid uomID = dr2.GetGuid("AUNITOFMEASUREID");
                        if (uomID != Guid.Empty && UnitOfMeasureList.Contains(uomID))
                        {
                            dataRow["LT_O_UnitOfMeasure"] = UnitOfMeasureList[uomID].Name;
                        }

                        //calculate and full fill NetValue
                        decimal netValue = 0;
                        // Quantity and cost are read back from the row just filled, so their
                        // assignments above must come first; both were stored as decimals from
                        // GetDecimal, so the casts hold.
                        decimal qty = (decimal)dataRow["LT_PurchaseOrderItem_Label_QuantityOrdered"];
                        decimal cost = (decimal)dataRow["LT_PurchaseOrderItem_Label_PurchaseOrderCost"];
                        // Example: quantity 3 at cost 10.005 gives 30.015, which rounds away from
                        // zero to 30.02.
                        netValue = decimal.Round(qty * cost, 2, MidpointRounding.AwayFromZero);
                        dataRow["LT_UI_Label_NetValue"] = netValue;

                        // Tax A is the rounded net value times the TaxA rate: 30.02 at 0.05 gives
                        // 1.501, rounded to 1.50.
                        dataRow["LT_TaxCode_Label_TaxAValue"] = decimal.Round(netValue * (decimal)dataRow["LT_TaxCode_Label_TaxA"], 2, MidpointRounding.AwayFromZero);
                        // With tax-on-tax, tax B applies to net plus tax A: (30.02 + 1.50) at 0.07
                        // gives 2.2064, rounded to 2.21; without it, 30.02 at 0.07 gives 2.1014,
                        // rounded to 2.10.
                        if ((bool)dataRow["LT_TaxCode_Label_TaxOnTax"])
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(((decimal)dataRow["LT_TaxCode_Label_TaxAValue"] + netValue) * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);
                        else
                            dataRow["LT_TaxCode_Label_TaxBValue"] = decimal.Round(netValue * (decimal)dataRow["LT_TaxCode_Label_TaxB"], 2, MidpointRounding.AwayFromZero);

                        // Sums parts that are already rounded, so no further rounding is applied:
                        // 30.02 + 2.21 + 1.50 gives 33.73.
                        dataRow["LT_UI_Label_LineTotal"] = netValue + (decimal)dataRow["LT_TaxCode_Label_TaxBValue"] + (decimal)dataRow["LT_TaxCode_Label_TaxAValue"];

                        ds.Tables["Item"].Rows.Add(dataRow);
                    }//while more items
                    // Closes the item reader before the header loop moves on to the next order.
                    dr2.Close();



                }/*while next PO*/
            }
            finally
            {
                //READER
                if (dr != null)
                    dr.Close();
            }
        }
    }
}
