/*
 * Loads read-only grid rows for part lines on workorders that have a quote row. It runs one large
 * SQL join and filters the rows either by a list of part line IDs or by grid criteria XML. Each
 * row is read into a WorkorderQuotePartListInfo struct. The static factories wrap their arguments
 * in a private Criteria object and pass it to DataPortal.Fetch, which lands in DataPortal_Fetch; a
 * request with an empty ID list returns an empty list without touching the database. While
 * reading, each row's sale tax code is looked up in a tax code list fetched once per call, and
 * net, tax and line totals are computed with two-place rounding. The static key properties and the
 * attributes on the struct describe the list to the grid and report layer.
 */
using System;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Text;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// A read-only collection of WorkorderQuotePartListInfo rows. In this class, items are added
    /// through InnerList inside DataPortal_Fetch, and callers read them back through the two
    /// indexers and Contains. It is marked Serializable so the list can be returned through the
    /// DataPortal.
    /// </summary>
    [Serializable()]
    public class WorkorderQuotePartList : ReadOnlyCollectionBase
    {
        #region attributes
        // Used to covert static/info text
        private RelativeTimeFormatter rtfm;

        /// <summary>
        /// Protected, so outside code gets instances from the static factories or the DataPortal.
        /// Every instance looks up a RelativeTimeFormatter for User.CurrentUserLanguage here,
        /// including the empty lists that are returned without a database call.
        /// </summary>
        protected WorkorderQuotePartList()
        {
            //get local relative time formatter                
            rtfm = RelativeTimeFormatter.GetItem(User.CurrentUserLanguage);
        }
        /// <summary>
        /// Return the inner object with given index.  
        /// </summary>
        public WorkorderQuotePartListInfo this[int Item]
        {
            // Casts the stored object back to the struct. Because WorkorderQuotePartListInfo is a
            // value type, the cast unboxes a copy, so setting fields on the returned value does
            // not change the row held in the list.
            get
            {
                { return (WorkorderQuotePartListInfo)List[Item]; }
            }
        } 

        /// <summary>
        /// Return the display text of the item with the given workorder ID.  
        /// </summary>
        /// <value></value>
        public string this[Guid ItemID]
        {
            // Scans the rows in order and returns the display text of the first row whose
            // mWorkorder value equals ItemID. mWorkorder holds the workorder ID with the quote
            // number as its text, so for a workorder whose quote is number 1042 this returns
            // "1042". Several part rows can share one workorder, and the first in list order wins.
            // An ID not found in the list yields "Missing: " followed by the ID, rather than null
            // or an exception.
            get
            {
                foreach (WorkorderQuotePartListInfo item in List)
                    if (item.mWorkorder.Value == ItemID)
                        return item.mWorkorder.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// A linear search that uses the struct's typed Equals overload, which compares only
        /// mWorkorderItemPartID. Two rows with the same part line ID count as equal even when every
        /// other field differs.
        /// </summary>
        public bool Contains(WorkorderQuotePartListInfo obj)
        {
            foreach (WorkorderQuotePartListInfo item in List)
                if (item.Equals(obj))
                    return true;

            return false;
        }
        #endregion

        #region list properties overrides

        /// <summary>
        /// These static keys describe this list to the report and grid layer. The report key is a
        /// literal string that happens to equal the class name, so renaming the class does not
        /// change it.
        /// </summary>
        public static string ReportKey
        {
            get { return "WorkorderQuotePartList"; }
        }

        public static string DetailedReportKey
        {
            get { return ""; }
        }
        /// <summary>
        /// Ties the list to workorder quotes as its root object type, even though each row stands
        /// for a part line.
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.WorkorderQuote; }
        }
        //No sortfield!    
        public static Type ListRecordType
        {
            // Points at the row struct, whose properties and their Display and SqlColumnName
            // attributes describe the columns of this list.
            get { return typeof(WorkorderQuotePartListInfo); }
        }

        //put this in here so it keeps tracking with the type definition above.
        public String LocaleKey
        {
            // Unlike the other keys in this region, this one is an instance property, so reading
            // it needs a list object.
            get { return "WorkorderItem.Label.Parts"; }
        }

        public static String IDField
        {
            // Repeats the name of the struct property LT_WorkorderItemPart_Label_ID as text, so
            // rows are identified by part line ID rather than by workorder ID. The string and that
            // property name must be changed together.
            get { return "LT_WorkorderItemPart_Label_ID"; }
        }

        //put this in here so it keeps tracking with the type definition above.
        public static String IDFieldDetailed
        {
            // Delegates to WorkorderQuoteList, so the detailed ID field is whatever that list
            // reports.
            get { return WorkorderQuoteList.IDFieldDetailed; }

        }

        #endregion

        #region criteria

        /// <summary>
        /// Carries the fetch arguments through DataPortal.Fetch to DataPortal_Fetch, which casts
        /// them back, so the class must stay Serializable for that trip. A non-null IDList selects
        /// rows by part line ID and ignores CriteriaXML; a null IDList filters and sorts by
        /// CriteriaXML instead.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            // Individual properties (one for each!)            
            public System.Collections.Generic.List<Guid> IDList;
            /// <summary>
            /// Grid criteria XML that AyaBizUtils reads for both the extra filter clause and the
            /// sort columns, used only when IDList is null.
            /// </summary>
            public string CriteriaXML;
            /// <summary>
            /// The row cap: a value above zero becomes TOP n in the query, while zero or a negative
            /// value leaves the query uncapped, which is why the public factories pass -1.
            /// </summary>
            public int MaxRecords;

            public Criteria(string _CriteriaXML, System.Collections.Generic.List<Guid> _IDList, int _MaxRecords)
            {
                //Assign them in here                
                CriteriaXML = _CriteriaXML;
                // May be null, and null and non-null take different query branches. A non-null
                // list is expected to hold at least one ID.
                IDList = _IDList;
                MaxRecords = _MaxRecords;

            }
        }
        #endregion

        #region factory methods & constructor helper methods

        /// <summary>
        /// An internal entry point that passes all three arguments through unchanged. A non-null
        /// IDList makes the fetch ignore Filter, while MaxRecords caps the row count in both
        /// branches.
        /// </summary>
        internal static WorkorderQuotePartList Get(string Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList)
        {
            return (WorkorderQuotePartList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        public static WorkorderQuotePartList GetList(string xmlCriteria)
        {
            // Passes a null ID list and -1, so the fetch builds its filter and sort from the
            // criteria XML and returns every matching row.
            return (WorkorderQuotePartList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        public static WorkorderQuotePartList GetListForSingleItem(Guid WorkorderItemPartID)
        {
            // Wraps the single ID in a one-element list so it takes the ID branch. That list is
            // never empty, so this path queries the database.
            return GetListFromIDList(new System.Collections.Generic.List<Guid>() { WorkorderItemPartID });
        }

        public static WorkorderQuotePartList GetListFromIDList(System.Collections.Generic.List<Guid> IDList)
        {
            // An empty list returns a new, empty collection without touching the database, which
            // keeps DataPortal_Fetch from building an IN clause with no values. A null IDList
            // throws here when Count is read.
            if (IDList.Count == 0)
                return new WorkorderQuotePartList();

            // The empty criteria string is not read in the ID branch, and -1 leaves the row count
            // uncapped.
            return (WorkorderQuotePartList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }
        public static WorkorderQuotePartList GetEmptyList()
        {
            // Gives the same result as the empty-ID case above: a fresh list with no rows and no
            // database call.
            return new WorkorderQuotePartList();
        }
        #endregion
        #region Data Access
        /// <summary>
        /// Runs for each DataPortal.Fetch made by the factories. It fetches the tax code list once
        /// per call, builds the SQL for one of two modes, and reads each returned row into a new
        /// struct. For each row it fills in tax details from the tax code list, computes the net,
        /// tax and line totals, and then adds the row. Rows keep the order the database returns
        /// them in.
        /// </summary>
        protected override void DataPortal_Fetch(Object Criteria)
        {

            //Get a list of tax codes
            TaxCodeList taxcodes = TaxCodeList.GetList();
            // Any argument other than this class's Criteria makes the cast throw
            // InvalidCastException.
            Criteria crit = (Criteria)Criteria;

            // Assigned in exactly one of the two branches below, before the reader is opened.
            DBCommandWrapper cm = null;
            // One join from clients through workorders, their quote rows, items and part lines.
            // The inner joins to AWORKORDER and AWORKORDERQUOTE keep only workorders that have a
            // client and a quote row. The other joins are left outer, so a missing project,
            // region, unit or part lookup gives nulls instead of dropping the row. The WHERE
            // clause keeps rows that have a part line and a fixed aWorkorderType value. ~MAXRECS~
            // is replaced next: MaxRecords 50 gives SELECT TOP 50, while -1 just removes the
            // marker. The text ends inside the WHERE clause, so any appended filter must start
            // with AND.
            string q = "SELECT ~MAXRECS~ ACLIENT.aName AS aClientName, ACLIENT.aID AS aClientID, aWorkorder.aInternalReferenceNumber,  aWorkorder.aCustomerReferenceNumber,  aProject.aName AS aProjectName, aProject.aID AS aProjectID, aRegion.aName AS aRegionName,  aRegion.aID AS aRegionID, aWorkorder.aOnsite,  aWorkorder.aClosed, aWorkorder.aServiceCompleted,  aWorkorder.aCustomerContactName,  aWorkorder.aSummary, aWorkorderCategory.aName AS aWorkorderCategoryName, aWorkorderCategory.aID AS aWorkorderCategoryID, aWorkorder.aFromPMID,  aWorkorder.aFromQuoteID, ACLIENT.aDispatchZoneID,  aDispatchZone.aName AS aDispatchZoneName,  ACLIENT.aClientGroupID, aClientGroup.aName AS aClientGroupName, AWORKORDERITEM.aSummary AS aWORKORDERITEMSUMMARY, AWORKORDERITEM.aTypeID,  aWorkorderItemType.aName AS aTypeName, AWORKORDERITEM.aRequestDate, aPriority.aName AS aPriorityName, AWORKORDERITEM.aPriorityID,  AWORKORDERITEM.aWorkorderStatusID AS aWorkorderItemStatusID, aWorkorderItemStatus.aName AS aWorkorderItemStatusName, aWorkorderItemStatus.aargb AS aWIARGB, AWORKORDERITEM.aUnitID,  aUnitModel.aName AS aUnitModelName, aUnitModel.aModelNumber,  aUnitModelVendor.aName AS aUnitVendorName,  aUnit.aSerial, AUNIT.ADESCRIPTION AS AUNITDESCRIPTION, aUnit.aUnitModelID, AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, aUnitServiceType.aName AS aWIUnitServiceTypeName,  AWORKORDERITEM.aTechNotes, AWORKORDERITEM.aWarrantyService,  aPart.aName AS aPartName,  aPart.aPartNumber, aPart.aUPC, aPartManufacturers.aName AS aPartManufacturerName, aPartCategory.aName AS aPartCategoryName, aPartAssembly.aName AS aPartAssemblyName, aWorkorderItemPart.aPartWarehouseID,  aPartWarehouse.aName AS aPartWarehouseName, aWorkorderItemPart.aTaxPartSaleID,  aWorkorderItemPart.aDescription AS aWOIPartDescription, aWorkorderItemPart.aQuantity,  aWorkorderItemPart.aCost, aWorkorderItemPart.aPrice,  aWorkorderItemPart.aDiscount,  aWorkorderItemPart.aPartID, aWorkorder.aID,  AWORKORDERITEM.aID AS aWorkorderItemID, aWorkorderItemPart.aID AS aWorkorderItemPartID,  aWorkorderQuote.aQuoteNumber, aWorkorderQuote.aQuoteStatusType,  aWorkorderQuote.aPreparedByID,  aWorkorderQuote.aQuoteRequestDate, aWorkorderQuote.aIntroduction,  aWorkorderQuote.aValidUntilDate,  aWorkorderQuote.aDateSubmitted,  aWorkorderQuote.aDateApproved, aWorkorderQuote.aCreated,  aUser.aFirstName, aUser.aLastName,  aUser.aInitials, aUser.aEmployeeNumber,  aWorkorderQuote.aWorkorderID FROM  ACLIENT  LEFT OUTER JOIN ADISPATCHZONE ON (ACLIENT.ADISPATCHZONEID=ADISPATCHZONE.AID)  LEFT OUTER JOIN ACLIENTGROUP ON (ACLIENT.ACLIENTGROUPID=ACLIENTGROUP.AID)  INNER JOIN AWORKORDER ON (ACLIENT.AID=AWORKORDER.ACLIENTID)  LEFT OUTER JOIN AREGION ON (ACLIENT.AREGIONID=AREGION.AID)  LEFT OUTER JOIN AWORKORDERCATEGORY ON (AWORKORDER.AWORKORDERCATEGORYID=AWORKORDERCATEGORY.AID)  INNER JOIN AWORKORDERQUOTE ON (AWORKORDERQUOTE.AWORKORDERID=AWORKORDER.AID)  LEFT OUTER JOIN aUser ON (aWorkorderQuote.aPreparedByID = aUser.aID)  LEFT OUTER JOIN APROJECT ON (APROJECT.AID=AWORKORDER.APROJECTID)  LEFT OUTER JOIN AWORKORDERITEM ON (AWORKORDER.AID=AWORKORDERITEM.AWORKORDERID)  LEFT OUTER JOIN AWORKORDERSTATUS aWorkorderItemStatus ON (AWORKORDERITEM.AWORKORDERSTATUSID=aWorkorderItemStatus.AID)  LEFT OUTER JOIN APRIORITY ON (AWORKORDERITEM.APRIORITYID=APRIORITY.AID)  LEFT OUTER JOIN AUNITSERVICETYPE ON (AWORKORDERITEM.AWORKORDERITEMUNITSERVICETYPEID=AUNITSERVICETYPE.AID)  LEFT OUTER JOIN AWORKORDERITEMTYPE ON (AWORKORDERITEM.ATYPEID=AWORKORDERITEMTYPE.AID)  LEFT OUTER JOIN AUNIT ON (AUNIT.AID=AWORKORDERITEM.AUNITID)  LEFT OUTER JOIN AUNITMODEL ON (AUNIT.AUNITMODELID=AUNITMODEL.AID)  LEFT OUTER JOIN AVENDOR aUnitModelVendor ON (AUNITMODEL.AVENDORID=aUnitModelVendor.AID)  LEFT OUTER JOIN AWORKORDERITEMPART ON (AWORKORDERITEM.AID=AWORKORDERITEMPART.AWORKORDERITEMID)  LEFT OUTER JOIN APARTSERIAL ON (AWORKORDERITEMPART.APARTSERIALID=APARTSERIAL.AID)  LEFT OUTER JOIN APART ON (AWORKORDERITEMPART.APARTID=APART.AID)  LEFT OUTER JOIN APARTWAREHOUSE ON (AWORKORDERITEMPART.APARTWAREHOUSEID=APARTWAREHOUSE.AID)  LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID)  LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID)  LEFT OUTER JOIN AVENDOR aPartManufacturers ON (APART.AMANUFACTURERID=aPartManufacturers.AID) WHERE (aWorkorder.aWorkorderType = 3) AND (aWorkorderItemPart.aID IS NOT NULL) ";

            //limit the number of records returned if requested
            if (crit.MaxRecords > 0)
                q = q.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                q = q.Replace("~MAXRECS~", "");

            // Used only by the ID branch; the criteria branch takes its sort order from the XML
            // instead.
            string orderBy = " aWorkorder.aID ";

            // ID branch: selects the requested part lines by their IDs and does not read
            // CriteriaXML.
            if (crit.IDList != null)
            {
                //Fetch only the requested part records
                StringBuilder sbIN = new StringBuilder();
                // Builds a clause such as AND (aWorkorderItemPart.aID in ('{ID1}','{ID2}')) that
                // extends the WHERE clause of the base query.
                sbIN.Append(" AND (aWorkorderItemPart.aID in (");
                // Each Guid is written in its default hyphenated form, upper-cased, wrapped in
                // braces and single quotes, and followed by a comma.
                foreach (Guid gItem in crit.IDList)
                {
                    sbIN.Append("'");
                    sbIN.Append("{");
                    // Guid.ToString gives lower-case hex, and ToUpperInvariant turns it upper case
                    // without depending on the current culture.
                    sbIN.Append(gItem.ToString().ToUpperInvariant());
                    sbIN.Append("}");
                    sbIN.Append("',");
                }
                // Drops the comma written after the last ID. This assumes the loop wrote at least
                // one ID, which GetListFromIDList ensures by returning early on an empty list.
                sbIN.Length = sbIN.Length - 1;
                sbIN.Append(")) ");

                // Orders by workorder ID so the part lines of one workorder come out next to each
                // other. This branch does not go through DBUtil.AddRegionFilter.
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sbIN.ToString() + " ORDER BY " + orderBy);
            }
            else
            {
                // Criteria branch: the XML supplies an extra filter clause and then the sort
                // columns, appended in that order so the sort columns follow the filter. The whole
                // statement is then passed through DBUtil.AddRegionFilter.
                cm = DBUtil.DB.GetSqlStringCommandWrapper(DBUtil.AddRegionFilter(q + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML)));
            }

            // SafeDataReader wraps the raw reader so that null columns from the left joins read as
            // default values such as empty strings or Guid.Empty. The using block closes the
            // reader even if building a row throws.
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
            {

                // Builds one struct per returned row; no grouping or de-duplication happens here.
                while (dr.Read())
                {
                    // Every field must be set before the InnerList.Add at the end of the loop,
                    // because Add stores a boxed copy of the struct.
                    WorkorderQuotePartListInfo info = new WorkorderQuotePartListInfo();
                    info.mWorkorderID = dr.GetGuid("aWorkorderID");
                    // Value holds the workorder ID while the display text is the quote number, so
                    // the string indexer looks rows up by workorder and returns the quote number.
                    info.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aWorkorderID"), dr.GetInt32("aQuoteNumber").ToString(), RootObjectTypes.Workorder);
                    // Read as a 16-bit integer and cast to the enum; the cast also accepts values
                    // the enum does not name.
                    info.mQuoteStatusType = (WorkorderQuoteStatusTypes)dr.GetInt16("aQuoteStatusType");
                    // The display name comes from User.NameFormatter under the global
                    // schedulable-user format. The region passed in is the client's region name
                    // from the joined aRegion row, not the user's region.
                    info.mPreparedBy = new GridNameValueCellItem(dr.GetGuid("aPreparedByID"), User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat), RootObjectTypes.User);
                    // Each date from the query goes through DBUtil.ToLocal before it is stored,
                    // and the struct getters later expose it as SmartDate.DBValue.
                    info.mQuoteRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aQuoteRequestDate"));
                    info.mValidUntilDate = DBUtil.ToLocal(dr.GetSmartDate("aValidUntilDate"));
                    info.mDateSubmitted = DBUtil.ToLocal(dr.GetSmartDate("aDateSubmitted"));
                    info.mDateApproved = DBUtil.ToLocal(dr.GetSmartDate("aDateApproved"));
                    info.mIntroduction = dr.GetString("aIntroduction");
                    // Lookups are stored as GridNameValueCellItem values made of an ID, a display
                    // text and a RootObjectTypes value. When a left join finds nothing, the ID and
                    // name come back as the reader's defaults.
                    info.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    info.mProject = new GridNameValueCellItem(dr.GetGuid("aProjectID"), dr.GetString("aProjectName"), RootObjectTypes.Project);
                    info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    info.mCategory = new GridNameValueCellItem(dr.GetGuid("aWorkorderCategoryID"), dr.GetString("aWorkorderCategoryName"), RootObjectTypes.WorkorderCategory);
                    info.mInternalReferenceNumber = dr.GetString("aInternalReferenceNumber");
                    info.mCustomerReferenceNumber = dr.GetString("aCustomerReferenceNumber");
                    info.mCustomerContactName = dr.GetString("aCustomerContactName");
                    info.mSummary = dr.GetString("aSummary");
                    info.mOnsite = dr.GetBoolean("aOnsite");
                    info.mServiceCompleted = dr.GetBoolean("aServiceCompleted");
                    info.mDispatchZone = new GridNameValueCellItem(dr.GetGuid("aDispatchZoneID"), dr.GetString("aDispatchZoneName"), RootObjectTypes.DispatchZone);
                    info.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    // Item-level fields follow, so part rows from the same workorder item carry
                    // the same item values.
                    info.mWorkorderItemID = dr.GetGuid("aWorkorderItemID");
                    info.mWorkorderItemSummary = dr.GetString("aWORKORDERITEMSUMMARY");
                    info.mWorkorderItemType = new GridNameValueCellItem(dr.GetGuid("aTypeID"), dr.GetString("aTypeName"), RootObjectTypes.WorkorderItemType);
                    info.mRequestDate = DBUtil.ToLocal(dr.GetSmartDate("aRequestDate"));
                    info.mPriority = new GridNameValueCellItem(dr.GetGuid("aPriorityID"), dr.GetString("aPriorityName"), RootObjectTypes.Priority);
                    info.mWorkorderItemStatus = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemStatusID"), dr.GetString("aWorkorderItemStatusName"), RootObjectTypes.WorkorderStatus);
                    // The status colour as an integer, stored for the hidden
                    // WorkorderItemStatusARGB column that the status column's ColorField names.
                    info.mWorkorderItemStatusARGB = dr.GetInt32("aWIARGB");
                    // The unit cell shows text from Unit.UnitNameFormatter, built from model,
                    // vendor, serial and description under the global unit display format, rather
                    // than the serial alone.
                    info.mSerial = new GridNameValueCellItem(dr.GetGuid("aUnitID"), Unit.UnitNameFormatter(dr.GetString("aModelNumber"), dr.GetString("aUnitModelName"), dr.GetString("aUnitVendorName"), dr.GetString("aSerial"), dr.GetString("AUNITDESCRIPTION"), AyaBizUtils.GlobalSettings.DefaultUnitNameDisplayFormat), RootObjectTypes.Unit);
                    info.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    info.mWorkorderItemUnitServiceType = new GridNameValueCellItem(dr.GetGuid("aWorkorderItemUnitServiceTypeID"), dr.GetString("aWIUnitServiceTypeName"), RootObjectTypes.UnitServiceType);
                    info.mWarrantyService = dr.GetBoolean("aWarrantyService");
                    // The part line ID, which the typed Equals compares and IDField names.
                    info.mWorkorderItemPartID = dr.GetGuid("aWorkorderItemPartID");
                    // The part cell text comes from Part.PartDisplayFormatter under the global
                    // part display format. The category and assembly names feed it here and are
                    // also stored as separate columns further down.
                    info.mPart = new GridNameValueCellItem(dr.GetGuid("aPartID"), Part.PartDisplayFormatter(dr.GetString("aPartName"), dr.GetString("aPartNumber"), dr.GetString("aUPC"), dr.GetString("aPartManufacturerName"), dr.GetString("aPartCategoryName"), dr.GetString("aPartAssemblyName"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat), RootObjectTypes.Part);
                    info.mPartWarehouse = new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"), dr.GetString("aPartWarehouseName"), RootObjectTypes.PartWarehouse);

                    //Get the tax codes
                    Guid taxid = dr.GetGuid("aTaxPartSaleID");

                    // Guid.Empty, which is also what a null aTaxPartSaleID reads as, means the
                    // part line has no sale tax code.
                    if (taxid != System.Guid.Empty)
                    {
                        // Looked up in the tax code list fetched once at the top of this method,
                        // not queried per row.
                        TaxCodeList.TaxCodeListInfo tax = taxcodes[taxid];
                        // The name, not the ID, goes into mTaxPartSale, so the TaxPartSaleID
                        // column shows the tax code name.
                        info.mTaxPartSale = tax.Name;
                        info.mPartTaxA = tax.TaxA;
                        info.mPartTaxB = tax.TaxB;
                        info.mPartTaxAExempt = tax.TaxAExempt;
                        info.mPartTaxBExempt = tax.TaxBExempt;
                        info.mPartTaxOnTax = tax.TaxOnTax;
                    }
                    else
                    {
                        // With no tax code both rates are zero, so the tax values below come out
                        // as 0.00 and the line total equals the net.
                        info.mTaxPartSale = "";
                        info.mPartTaxA = 0;
                        info.mPartTaxB = 0;
                        // Both exempt flags are set to true for display; the sums below read only
                        // the rates and the tax-on-tax flag.
                        info.mPartTaxAExempt = true;
                        info.mPartTaxBExempt = true;
                        info.mPartTaxOnTax = false;
                    }
                    info.mPartCategory = dr.GetString("aPartCategoryName");
                    info.mPartAssembly = dr.GetString("aPartAssemblyName");
                    info.mDescription = dr.GetString("aWOIPartDescription");
                    // Decimal reads keep the money sums below free of binary floating-point error.
                    info.mQuantity = dr.GetDecimal("aQuantity");
                    info.mCost = dr.GetDecimal("aCost");
                    info.mPrice = dr.GetDecimal("aPrice");
                    // The discount is applied as a fraction of the net. Example: quantity 3, price
                    // 19.99 and discount 0.1 give 3 x 19.99 = 59.97; then 59.97 x 0.1 = 5.997,
                    // which rounds to 6.00, so the net is 53.97. Each step rounds to two places
                    // with midpoints going away from zero, so 2.665 becomes 2.67 rather than the
                    // banker's 2.66.
                    info.mDiscount = dr.GetDecimal("aDiscount");
                    //do some calcs
                    info.mNet = Decimal.Round((info.mQuantity * info.mPrice), 2, MidpointRounding.AwayFromZero);
                    //new discount
                    info.mNet -= Decimal.Round(info.mNet * info.mDiscount, 2, MidpointRounding.AwayFromZero);

                    //Tax A
                    info.mTaxAValue = Decimal.Round(info.mNet * info.mPartTaxA, 2, MidpointRounding.AwayFromZero);
                    //Tax B
                    if (info.mPartTaxOnTax)
                    {
                        // Tax on tax: tax B is charged on the net plus tax A. With a net of 53.97,
                        // a tax A rate of 0.05 and a tax B rate of 0.07, tax A is 2.6985, rounded
                        // to 2.70. Tax B is then 56.67 x 0.07 = 3.9669, rounded to 3.97.
                        info.mTaxBValue = Decimal.Round((info.mNet + info.mTaxAValue) * info.mPartTaxB, 2, MidpointRounding.AwayFromZero);
                    }
                    else
                    {
                        // Otherwise tax B is charged on the net alone: 53.97 x 0.07 = 3.7779,
                        // rounded to 3.78.
                        info.mTaxBValue = Decimal.Round(info.mNet * info.mPartTaxB, 2, MidpointRounding.AwayFromZero);
                    }

                    //line total
                    info.mLineTotal = Decimal.Round(info.mNet + info.mTaxBValue + info.mTaxAValue, 2, MidpointRounding.AwayFromZero);
                    // Boxes a copy of the finished row into the protected InnerList, which sits
                    // behind the collection's read-only public surface. The line total just before
                    // this was the net plus both taxes: for example 53.97 + 2.70 + 3.97 = 60.64
                    // with tax on tax, or 53.97 + 2.70 + 3.78 = 60.45 without it.
                    InnerList.Add(info);
                }
            }
        }
        


        /// <summary>
        /// Each row carries workorder, quote, item, unit and part details plus the computed money
        /// fields. The fields are internal so DataPortal_Fetch can fill them directly, and
        /// read-only public getters with Display attributes expose them. A SqlColumnName of "grid"
        /// marks the properties that are filled from the tax code list or computed in
        /// DataPortal_Fetch, rather than read from a single query column.
        /// </summary>
        [Serializable()]
        public struct WorkorderQuotePartListInfo
        {
            #region public list property SQL Column provenance comments
            /*LISTFIELD: LT_Workorder_Label_ID, text: aWorkorder.aID, type: System.Guid*/
        
            /*ALIASEDLIST: LT_O_WorkorderQuote, text: aWorkorderQuote.aQuoteNumber, linkTo:aWorkorder.aID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: LT_WorkorderQuote_Label_QuoteStatusType, text: aWorkorderQuote.aQuoteStatusType, type: WorkorderQuoteStatusTypes*/
        
            /*ALIASEDLIST: LT_WorkorderQuote_Label_PreparedByID, text: aUser.aLastName, linkTo:aWorkorderQuote.aPreparedByID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: LT_WorkorderQuote_Label_QuoteRequestDate, text: aWorkorderQuote.aQuoteRequestDate, type: object*/
        
            /*LISTFIELD: LT_WorkorderQuote_Label_ValidUntilDate, text: aWorkorderQuote.aValidUntilDate, type: object*/
        
            /*LISTFIELD: LT_WorkorderQuote_Label_DateSubmitted, text: aWorkorderQuote.aDateSubmitted, type: object*/
        
            /*LISTFIELD: LT_WorkorderQuote_Label_DateApproved, text: aWorkorderQuote.aDateApproved, type: object*/
        
            /*LISTFIELD: LT_WorkorderQuote_Label_Introduction, text: aWorkorderQuote.aIntroduction, type: string*/
        
            /*ALIASEDLIST: LT_O_Client, text: aClient.aName, linkTo:aClient.aID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_O_Project, text: aProject.aName, linkTo:aProject.aID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_O_Region, text: aRegion.aName, linkTo:aRegion.aID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_O_WorkorderCategory, text: aWorkorderCategory.aName, linkTo:aWorkorderCategory.aID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: LT_Workorder_Label_InternalReferenceNumber, text: aWorkorder.aInternalReferenceNumber, type: string*/
        
            /*LISTFIELD: LT_Workorder_Label_CustomerReferenceNumber, text: aWorkorder.aCustomerReferenceNumber, type: string*/
        
            /*LISTFIELD: LT_Workorder_Label_CustomerContactName, text: aWorkorder.aCustomerContactName, type: string*/
        
            /*LISTFIELD: LT_Workorder_Label_Summary, text: aWorkorder.aSummary, type: string*/
        
            /*LISTFIELD: LT_Workorder_Label_Onsite, text: aWorkorder.aOnsite, type: bool*/
        
            /*LISTFIELD: LT_Workorder_Label_ServiceCompleted, text: aWorkorder.aServiceCompleted, type: bool*/
        
            /*ALIASEDLIST: LT_O_ClientGroup, text: aClientGroup.aName, linkTo:aClientGroup.aID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_O_DispatchZone, text: aDispatchZone.aName, linkTo:aDispatchZone.aID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: LT_WorkorderItem_Label_ID, text: AWORKORDERITEM.aID, type: System.Guid*/
        
            /*LISTFIELD: LT_WorkorderItem_Label_Summary, text: AWORKORDERITEM.aSummary, type: string*/
        
            /*ALIASEDLIST: LT_WorkorderItem_Label_TypeID, text: aWorkorderItemType.aName, linkTo:AWORKORDERITEM.aTypeID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: LT_WorkorderItem_Label_RequestDate, text: AWORKORDERITEM.aRequestDate, type: object*/
        
            /*ALIASEDLIST: LT_WorkorderItem_Label_PriorityID, text: aPriority.aName, linkTo:AWORKORDERITEM.aPriorityID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_WorkorderItem_Label_WorkorderStatusID, text: aWorkorderItemStatus.aName, linkTo:AWORKORDERITEM.aWorkorderStatusID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: WorkorderItemStatusARGB, text: aWorkorderItemStatus.aargb, type: int*/
        
            /*ALIASEDLIST: LT_Unit_Label_Serial, text: aUnit.aSerial, linkTo:AWORKORDERITEM.aUnitID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_O_UnitModel, text: aUnitModel.aName, linkTo:aUnit.aUnitModelID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_O_UnitServiceType, text: aUnitServiceType.aName, linkTo:AWORKORDERITEM.aWorkorderItemUnitServiceTypeID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: LT_WorkorderItem_Label_WarrantyService, text: AWORKORDERITEM.aWarrantyService, type: bool*/
        
            /*LISTFIELD: LT_WorkorderItemPart_Label_ID, text: aWorkorderItemPart.aID, type: System.Guid*/
        
            /*ALIASEDLIST: LT_WorkorderItemPart_Label_PartID, text: aPart.aPartNumber, linkTo:aWorkorderItemPart.aPartID, type: GridNameValueCellItem*/
        
            /*ALIASEDLIST: LT_WorkorderItemPart_Label_PartWarehouseID, text: , linkTo:aWorkorderItemPart.aPartWarehouseID, type: GridNameValueCellItem*/
        
            /*LISTFIELD: LT_WorkorderItemPart_Label_TaxPartSaleID, text: aWorkorderItemPart.aTaxPartSaleID, type: string*/
        
            /*CUSTOMLIST: LT_TaxCode_Label_TaxA, text: , type: decimal	mPartTaxA*/
        
            /*CUSTOMLIST: LT_TaxCode_Label_TaxB, text: , type: decimal	mPartTaxB*/
        
            /*CUSTOMLIST: LT_TaxCode_Label_TaxAExempt, text: , type: bool	mPartTaxAExempt*/
        
            /*CUSTOMLIST: LT_TaxCode_Label_TaxBExempt, text: , type: bool	mPartTaxBExempt*/
        
            /*CUSTOMLIST: LT_TaxCode_Label_TaxOnTax, text: , type: bool	mPartTaxOnTax*/
        
            /*LISTFIELD: LT_O_PartCategory, text: aPartCategory.aName, type: string*/
        
            /*LISTFIELD: LT_O_PartAssembly, text: aPartAssembly.aName, type: string*/
        
            /*LISTFIELD: LT_WorkorderItemPart_Label_Description, text: aWorkorderItemPart.aDescription, type: string*/
        
            /*LISTFIELD: LT_WorkorderItemPart_Label_Quantity, text: aWorkorderItemPart.aQuantity, type: decimal	mQuantity*/
        
            /*LISTFIELD: LT_WorkorderItemPart_Label_Cost, text: aWorkorderItemPart.aCost, type: decimal	mCost*/
        
            /*LISTFIELD: LT_WorkorderItemPart_Label_Price, text: aWorkorderItemPart.aPrice, type: decimal	mPrice*/
        
            /*LISTFIELD: LT_WorkorderItemPart_Label_Discount, text: aWorkorderItemPart.aDiscount, type: decimal	mDiscount*/
        
            /*CUSTOMLIST: LT_UI_Label_NetValue, text: , type: decimal	mNet*/
        
            /*CUSTOMLIST: LT_TaxCode_Label_TaxAValue, text: , type: decimal	mTaxAValue*/
        
            /*CUSTOMLIST: LT_TaxCode_Label_TaxBValue, text: , type: decimal	mTaxBValue*/
        
            /*CUSTOMLIST: LT_UI_Label_LineTotal, text: , type: decimal	mLineTotal*/
            #endregion

            //Note: any ALIASEDLIST fields were created by a SqlColumnName attribute with comma syntax like
            //[SqlColumnName("aUnitModel.aName","aUnit.aUnitModelID")]            

            //** do not change ID **
            internal Guid mWorkorderID;
            /// <summary>
            /// The hidden ID columns marked do not change ID hold the workorder, item and part line
            /// IDs for each row.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public System.Guid LT_Workorder_Label_ID
            { get { return mWorkorderID; } }

            //** do not change ID **
            internal GridNameValueCellItem mWorkorder;
            /// <summary>
            /// The display text is an Int32 quote number rendered as text, which matches the
            /// StringToInt32 compare setting. The SqlColumnName pairs the quote number column with
            /// the workorder ID column.
            /// </summary>
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderQuote, CompareAs = CompareType.StringToInt32)]
            [SqlColumnName("aWorkorderQuote.aQuoteNumber", "aWorkorder.aID")]
            public GridNameValueCellItem LT_O_WorkorderQuote
            { get { return mWorkorder; } }

            /// <summary>
            /// Holds the quote status cast from a 16-bit database value.
            /// </summary>
            internal WorkorderQuoteStatusTypes mQuoteStatusType;
            [Display(DisplayType.ListQuoteStatusTypes)]
            public WorkorderQuoteStatusTypes LT_WorkorderQuote_Label_QuoteStatusType
            { get { return mQuoteStatusType; } }

            /// <summary>
            /// The display text is the full formatted name, while SqlColumnName points at
            /// aUser.aLastName, so the shown text and the named column can differ.
            /// </summary>
            internal GridNameValueCellItem mPreparedBy;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            [SqlColumnName("aUser.aLastName", "aWorkorderQuote.aPreparedByID")]
            public GridNameValueCellItem LT_WorkorderQuote_Label_PreparedByID
            { get { return mPreparedBy; } }

            /// <summary>
            /// The date getters return SmartDate.DBValue as an object rather than the SmartDate
            /// itself.
            /// </summary>
            internal SmartDate mQuoteRequestDate;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderQuote_Label_QuoteRequestDate
            { get { return this.mQuoteRequestDate.DBValue; } }

            internal SmartDate mValidUntilDate;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderQuote_Label_ValidUntilDate
            { get { return this.mValidUntilDate.DBValue; } }

            internal SmartDate mDateSubmitted;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderQuote_Label_DateSubmitted
            { get { return this.mDateSubmitted.DBValue; } }

            internal SmartDate mDateApproved;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderQuote_Label_DateApproved
            { get { return this.mDateApproved.DBValue; } }

            internal String mIntroduction;
            [Display(DisplayType.Text)]
            public String LT_WorkorderQuote_Label_Introduction
            { get { return mIntroduction; } }

            /// <summary>
            /// The client, project, region, category, group and zone cells each pair a name column
            /// with its ID column in SqlColumnName.
            /// </summary>
            internal GridNameValueCellItem mClient;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            [SqlColumnName("aClient.aName", "aClient.aID")]
            public GridNameValueCellItem LT_O_Client
            { get { return mClient; } }

            internal GridNameValueCellItem mProject;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Project)]
            [SqlColumnName("aProject.aName", "aProject.aID")]
            public GridNameValueCellItem LT_O_Project
            { get { return mProject; } }

            internal GridNameValueCellItem mRegion;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            public GridNameValueCellItem LT_O_Region
            { get { return mRegion; } }

            internal GridNameValueCellItem mCategory;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderCategory)]
            [SqlColumnName("aWorkorderCategory.aName", "aWorkorderCategory.aID")]
            public GridNameValueCellItem LT_O_WorkorderCategory
            { get { return mCategory; } }

            internal String mInternalReferenceNumber;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_InternalReferenceNumber
            { get { return mInternalReferenceNumber; } }

            internal String mCustomerReferenceNumber;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_CustomerReferenceNumber
            { get { return mCustomerReferenceNumber; } }

            internal String mCustomerContactName;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_CustomerContactName
            { get { return mCustomerContactName; } }

            internal String mSummary;
            [Display(DisplayType.Text)]
            public String LT_Workorder_Label_Summary
            { get { return mSummary; } }

            internal bool mOnsite;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_Onsite
            { get { return mOnsite; } }

            internal bool mServiceCompleted;
            [Display(DisplayType.TrueFalse)]
            public bool LT_Workorder_Label_ServiceCompleted
            { get { return mServiceCompleted; } }

            internal GridNameValueCellItem mClientGroup;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.ClientGroup)]
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            public GridNameValueCellItem LT_O_ClientGroup
            { get { return mClientGroup; } }

            internal GridNameValueCellItem mDispatchZone;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.DispatchZone)]
            [SqlColumnName("aDispatchZone.aName", "aDispatchZone.aID")]
            public GridNameValueCellItem LT_O_DispatchZone
            { get { return mDispatchZone; } }


            //** do not change ID **
            internal Guid mWorkorderItemID;
            [Display(DisplayType.Hidden)]
            public System.Guid LT_WorkorderItem_Label_ID
            { get { return mWorkorderItemID; } }

            internal String mWorkorderItemSummary;
            [Display(DisplayType.Text)]
            public String LT_WorkorderItem_Label_Summary
            { get { return mWorkorderItemSummary; } }

            internal GridNameValueCellItem mWorkorderItemType;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderItemType)]
            [SqlColumnName("aWorkorderItemType.aName", "aWorkorderItem.aTypeID")]
            public GridNameValueCellItem LT_WorkorderItem_Label_TypeID
            { get { return mWorkorderItemType; } }

            internal SmartDate mRequestDate;
            [Display(DisplayType.DateTime)]
            public Object LT_WorkorderItem_Label_RequestDate
            { get { return this.mRequestDate.DBValue; } }

            internal GridNameValueCellItem mPriority;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Priority)]
            [SqlColumnName("aPriority.aName", "aWorkorderItem.aPriorityID")]
            public GridNameValueCellItem LT_WorkorderItem_Label_PriorityID
            { get { return mPriority; } }

            internal GridNameValueCellItem mWorkorderItemStatus;
            /// <summary>
            /// ColorField names the WorkorderItemStatusARGB property as a string, so renaming that
            /// property means changing this text too.
            /// </summary>
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderStatus, Color = true, ColorField = "WorkorderItemStatusARGB")]
            [SqlColumnName("aWorkorderItemStatus.aName", "aWorkorderItem.aWorkorderStatusID")]
            public GridNameValueCellItem LT_WorkorderItem_Label_WorkorderStatusID
            { get { return mWorkorderItemStatus; } }

            internal int mWorkorderItemStatusARGB;
            [Display(DisplayType.Hidden)]
            public int WorkorderItemStatusARGB
            { get { return mWorkorderItemStatusARGB; } }

            /// <summary>
            /// SqlColumnName names aUnit.aSerial, although the cell text is the formatted unit
            /// name.
            /// </summary>
            internal GridNameValueCellItem mSerial;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            [SqlColumnName("aUnit.aSerial", "aWorkorderItem.aUnitID")]
            public GridNameValueCellItem LT_Unit_Label_Serial
            { get { return mSerial; } }

            internal GridNameValueCellItem mUnitModel;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            [SqlColumnName("aUnitModel.aName", "aUnit.aUnitModelID")]
            public GridNameValueCellItem LT_O_UnitModel
            { get { return mUnitModel; } }

            internal GridNameValueCellItem mWorkorderItemUnitServiceType;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitServiceType)]
            [SqlColumnName("aUnitServiceType.aName", "aWorkorderItem.aWorkorderItemUnitServiceTypeID")]
            public GridNameValueCellItem LT_O_UnitServiceType
            { get { return mWorkorderItemUnitServiceType; } }

            internal bool mWarrantyService;
            [Display(DisplayType.TrueFalse)]
            public bool LT_WorkorderItem_Label_WarrantyService
            { get { return mWarrantyService; } }


            //** do not change ID **
            internal Guid mWorkorderItemPartID;
            /// <summary>
            /// This ID is the row's identity: Contains and the typed Equals compare it, and IDField
            /// names this property.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public System.Guid LT_WorkorderItemPart_Label_ID
            { get { return mWorkorderItemPartID; } }

            internal GridNameValueCellItem mPart;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            [SqlColumnName("aPart.aPartNumber", "aWorkorderItemPart.aPartID")]
            public GridNameValueCellItem LT_WorkorderItemPart_Label_PartID
            { get { return mPart; } }

            internal GridNameValueCellItem mPartWarehouse;
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartWarehouse)]
            [SqlColumnName("", "aWorkorderItemPart.aPartWarehouseID")]
            public GridNameValueCellItem LT_WorkorderItemPart_Label_PartWarehouseID
            { get { return mPartWarehouse; } }

            /// <summary>
            /// Holds the tax code name looked up in DataPortal_Fetch, or an empty string when the
            /// part line has no tax code.
            /// </summary>
            internal String mTaxPartSale;
            [Display(DisplayType.Text)]
            public String LT_WorkorderItemPart_Label_TaxPartSaleID
            { get { return mTaxPartSale; } }

            /// <summary>
            /// The rate is applied as a plain multiplier, so 0.05 means five percent of the net.
            /// </summary>
            internal decimal mPartTaxA;
            [Display(DisplayType.Percentage)]
            [SqlColumnName("grid")]
            public decimal LT_TaxCode_Label_TaxA
            { get { return mPartTaxA; } }

            internal decimal mPartTaxB;
            [Display(DisplayType.Percentage)]
            [SqlColumnName("grid")]
            public decimal LT_TaxCode_Label_TaxB
            { get { return mPartTaxB; } }

            /// <summary>
            /// The exempt flags are copied from the tax code for display and do not enter the tax
            /// sums.
            /// </summary>
            internal bool mPartTaxAExempt;
            [Display(DisplayType.TrueFalse)]
            [SqlColumnName("grid")]
            public bool LT_TaxCode_Label_TaxAExempt
            { get { return mPartTaxAExempt; } }

            internal bool mPartTaxBExempt;
            [Display(DisplayType.TrueFalse)]
            [SqlColumnName("grid")]
            public bool LT_TaxCode_Label_TaxBExempt
            { get { return mPartTaxBExempt; } }

            /// <summary>
            /// Chooses between the two tax B formulas in DataPortal_Fetch.
            /// </summary>
            internal bool mPartTaxOnTax;
            [Display(DisplayType.TrueFalse)]
            [SqlColumnName("grid")]
            public bool LT_TaxCode_Label_TaxOnTax
            { get { return mPartTaxOnTax; } }


            /// <summary>
            /// Also one of the inputs to the part cell text.
            /// </summary>
            internal String mPartCategory;
            [Display(DisplayType.Text)]
            [SqlColumnName("aPartCategory.aName")]
            public String LT_O_PartCategory
            { get { return mPartCategory; } }

            internal String mPartAssembly;
            [Display(DisplayType.Text)]
            [SqlColumnName("aPartAssembly.aName")]
            public String LT_O_PartAssembly
            { get { return mPartAssembly; } }

            internal String mDescription;
            [Display(DisplayType.Text)]
            public String LT_WorkorderItemPart_Label_Description
            { get { return mDescription; } }

            /// <summary>
            /// Quantity is a decimal, so fractional quantities carry through to the net.
            /// </summary>
            internal decimal mQuantity;
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_WorkorderItemPart_Label_Quantity
            { get { return mQuantity; } }

            internal decimal mCost;
            [Display(DisplayType.Currency)]
            public decimal LT_WorkorderItemPart_Label_Cost
            { get { return mCost; } }

            internal decimal mPrice;
            [Display(DisplayType.Currency)]
            public decimal LT_WorkorderItemPart_Label_Price
            { get { return mPrice; } }

            /// <summary>
            /// A fraction, not a percent number: 0.1 takes ten percent off the net.
            /// </summary>
            internal decimal mDiscount;
            [Display(DisplayType.Percentage)]
            public decimal LT_WorkorderItemPart_Label_Discount
            { get { return mDiscount; } }

            /// <summary>
            /// Quantity times price, less the discount, rounded to cents.
            /// </summary>
            internal decimal mNet;
            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_UI_Label_NetValue
            { get { return mNet; } }

            /// <summary>
            /// Tax A on the net; zero when the part line has no tax code.
            /// </summary>
            internal decimal mTaxAValue;
            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_TaxCode_Label_TaxAValue
            { get { return mTaxAValue; } }

            /// <summary>
            /// Tax B on the net, or on the net plus tax A when the tax-on-tax flag is set.
            /// </summary>
            internal decimal mTaxBValue;
            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_TaxCode_Label_TaxBValue
            { get { return mTaxBValue; } }

            /// <summary>
            /// The net plus both tax values, rounded to cents.
            /// </summary>
            internal decimal mLineTotal;
            [Display(DisplayType.Currency)]
            [SqlColumnName("grid")]
            public decimal LT_UI_Label_LineTotal
            { get { return mLineTotal; } }

            /// <summary>
            /// A typed overload, not an override of Equals(object). Only calls with a
            /// WorkorderQuotePartListInfo argument reach it; comparisons through object keep the
            /// default value-type comparison of all fields.
            /// </summary>
            public Boolean Equals(WorkorderQuotePartListInfo obj)
            {
                return (mWorkorderItemPartID.Equals(obj.mWorkorderItemPartID));
            }
        }
        #endregion
    }

}
