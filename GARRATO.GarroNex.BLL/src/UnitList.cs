/*
 * Loads a read-only, grid-ready list of units through the CSLA data portal and exposes each row as
 * a UnitListInfo struct whose properties carry SQL column and display attributes. The static
 * factory methods wrap their arguments in a private Criteria object and call DataPortal.Fetch,
 * which runs DataPortal_Fetch on this class. That method either selects the units whose IDs are
 * listed, or builds a filtered, sorted and optionally TOP-limited query from grid criteria XML.
 * Each reader row is copied field by field into a UnitListInfo and added to the inner list.
 * Callers can then read rows by position, look up a serial by unit ID, or test membership by unit
 * ID, while static members describe the list for report, template and grid selection.
 */
using System;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Collections.Generic;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Serializable so the filled list can be returned across the CSLA data portal; rows are added
    /// only by DataPortal_Fetch, through InnerList.
    /// </summary>
    [Serializable()]
    public class UnitList : ReadOnlyCollectionBase
    {

        #region ICollection Members

        //indexer
        public UnitListInfo this[int Item]
        {
            // The stored struct is boxed, so the cast unboxes a copy: changing the returned value
            // does not change the row held in the list. An index outside 0 to Count-1 throws from
            // the underlying list.
            get { return (UnitListInfo)List[Item]; }
        }

        //indexer
        public string this[Guid ItemID]
        {
            get
            {
                // Scans rows in load order and returns the serial text of the first row whose unit
                // ID matches, so each lookup costs up to one comparison per row.
                foreach (UnitListInfo item in List)
                {
                    if (item.mSerial.Value == ItemID)
                        return item.mSerial.Display;

                }
                // No match yields placeholder text rather than null or an exception: "Missing: "
                // followed by the ID in Guid's default hyphenated form. Callers can only tell it
                // apart from a real serial by that prefix.
                return "Missing: " + ItemID.ToString();
            }

        }

        #endregion
        #region Find

        /// <summary>
        /// Membership is decided by UnitListInfo.Equals, which compares unit IDs only, so a row
        /// with the same ID but different other values still counts as contained; an empty list
        /// returns false.
        /// </summary>
        public bool Contains(UnitListInfo obj)
        {          
            foreach (UnitListInfo item in List)
            {
                if (item.Equals(obj))
                    return true;
            }
            return false;
        }

        #endregion
        #region Protected ctor
        /// <summary>
        /// Protected constructor
        /// </summary>
        protected UnitList() { ; }
        #endregion

        #region List type info
        //static type information

        //for report selection
        public static string ReportKey { get { return "UnitList"; } }
        //if has detailed version, else blank for same as standard report
        public static string DetailedReportKey { get { return ""; } }

        //for template item selection, what type of object is this list
        public static RootObjectTypes BaseObjectType
        {
            // Tells template selection that the rows of this list are units.
            get { return RootObjectTypes.Unit; }
        }

        /// <summary>
        /// Unlike the static members around it, this is an instance property, so reading it needs a
        /// list object.
        /// </summary>
        public string LocaleKey { get { return "Unit.Label.List"; } }

        //for list grid display types (one per list grid and one per field, rest will get default display)
        public static Type ListRecordType { get { return typeof(UnitListInfo); } }
        /// <summary>
        /// The string names a UnitListInfo property, and the compiler does not check it, so
        /// renaming LT_Unit_Label_Serial needs this value changed too.
        /// </summary>
        public static string IDField { get { return "LT_Unit_Label_Serial"; } }
        public static string IDFieldDetailed { get { return IDField; } }//if detailed version has a different format then override this field

        #endregion

        #region List properties

        //OPERATIONAL MEMBERS (not persisted)

        [Serializable()]
        public struct UnitListInfo
        {
            #region Fields
           /// <summary>
           /// Fields are internal so DataPortal_Fetch can fill them directly while other code reads
           /// them through the read-only properties. Every field must be assigned in the fetch
           /// loop, because the item there is a local struct declared without initialization.
           /// </summary>
           internal bool  mActive;
           /// <summary>
           /// Holds the unit's own ID and serial text; Equals, Contains and the Guid indexer all
           /// use its Value as the row's identity.
           /// </summary>
           internal GridNameValueCellItem  mSerial;
           internal GridNameValueCellItem  mClient;
           internal GridNameValueCellItem  mUnitModel;
           /// <summary>
           /// Kept as a SmartDate so an empty date stays distinguishable from a real one; the
           /// property exposes it through DBValue.
           /// </summary>
           internal SmartDate  mPurchasedDate;
           internal GridNameValueCellItem mParentUnit;
           internal GridNameValueCellItem mWorkorder;
           internal SmartDate mServiceDate;
           internal GridNameValueCellItem mUnitModelNumber;
           internal GridNameValueCellItem mUnitModelCategory;
           /// <summary>
           /// The three balances come from the newest service bank row for the unit. They read as
           /// zero, like the last meter value, when the unit has no such row.
           /// </summary>
           internal decimal  mHoursBalance;
           internal decimal  mIncidentsBalance;
           internal decimal  mCurrencyBalance;
           internal bool  mUsesBanking;
           internal bool  mMetered;
           internal bool  mOverrideModelWarranty;
           internal int  mWarrantyLength;
           internal bool  mLifeTimeWarranty;
           internal bool  mUnitHasOwnAddress;
           internal decimal  mLastMeter;
           internal string  mCustom1;
           internal string  mCustom2;
           internal string  mCustom3;
           internal string  mCustom4;
           internal string  mCustom5;
           internal string  mCustom6;
           internal string  mCustom7;
           internal string  mCustom8;
           internal string  mCustom9;
           internal string  mCustom0;
           internal string  mDeliveryAddress;
           internal string  mCity;
           internal string  mStateProv;
           internal string  mCountry;
           internal string  mPostal;
           internal string  mCountryCode;
           /// <summary>
           /// Latitude and longitude are held as text already formatted by Address, not as numbers.
           /// </summary>
           internal string  mLatitude;
           internal string  mLongitude;
           internal string  mWarrantyTerms;
           internal string mNotes;
           internal string mReceipt;
           internal GridNameValueCellItem mPurchaseFromID;
           internal GridNameValueCellItem mModelVendorID;
           internal string mDescription;
           internal string  mText1;
           internal string  mText2;
           internal string  mText3;
           internal string  mText4;
           internal GridNameValueCellItem mRegion;
           internal bool  mBoughtHere;
            #endregion

            #region props

            /// <summary>
            /// The first SqlColumnName argument is the joined client name and the second the unit's
            /// client ID column, matching the two values the fetch puts into mClient.
            /// </summary>
            [SqlColumnName("aClient.aName", "aChildUnits.aClientID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Client)]
            public GridNameValueCellItem LT_O_Client
            {
                get { return mClient; }
            }

            [SqlColumnName("aUnitModel.aName", "aChildUnits.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_O_UnitModel
            {
                get { return mUnitModel; }
            }

            /// <summary>
            /// Uses the same unit model ID as LT_O_UnitModel but shows only the model number, while
            /// LT_O_UnitModel shows name and number together.
            /// </summary>
            [SqlColumnName("aUnitModel.aModelNumber", "aChildUnits.aUnitModelID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModel)]
            public GridNameValueCellItem LT_UnitModel_Label_ModelNumber
            {
                get { return mUnitModelNumber; }
            }

            /// <summary>
            /// The category is reached through the unit's model, so with the outer joins a unit
            /// without a model has no category either.
            /// </summary>
            [SqlColumnName("aUnitModelCategory.aName", "aUnitModel.aUnitModelCategoryID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitModelCategory)]
            public GridNameValueCellItem LT_O_UnitModelCategory
            {
                get { return mUnitModelCategory; }
            }

            /// <summary>
            /// Typed as Object because SmartDate.DBValue gives DBNull for an empty date and a
            /// DateTime otherwise.
            /// </summary>
            [SqlColumnName("aChildUnits.aPurchasedDate")]
            [Display(DisplayType.DateTime)]
            public Object LT_Unit_Label_PurchasedDate
            {
                get { return mPurchasedDate.DBValue; }
            }

            [SqlColumnName("aChildUnits.AACTIVE")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Unit_Label_Active
            {
                get { return mActive; }
            }

            /// <summary>
            /// This is the property that IDField names; its cell carries the unit's own ID.
            /// </summary>
            [SqlColumnName("aChildUnits.aSerial", "aChildUnits.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_Serial {
                get { return mSerial; }
            }

            /// <summary>
            /// The parent serial comes from a second join of the unit table, aliased aParentUnits,
            /// on the child's parent ID.
            /// </summary>
            [SqlColumnName("aParentUnits.aSerial", "aChildUnits.aParentUnitID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Unit)]
            public GridNameValueCellItem LT_Unit_Label_ParentUnitID
            {
                get { return mParentUnit; }
            }

            /// <summary>
            /// Shows the service number of the unit's last workorder; the fetch leaves the text
            /// empty when that number is zero.
            /// </summary>
            [SqlColumnName("aWorkorderService.aServiceNumber", "aChildUnits.aLastWorkorderID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.WorkorderService)]
            public GridNameValueCellItem LT_UI_Label_LastWorkorder
            {
                get { return mWorkorder; }
            }

            [SqlColumnName("aChildUnits.aLastServiceDate")]
            [Display(DisplayType.DateTime)]
            public Object LT_UI_Label_LastServiceDate
            {
                get { return mServiceDate.DBValue; }
            }

            /// <summary>
            /// Marked "grid" instead of a table column, like the other balances, the last meter,
            /// the custom fields and the notes; the balance and meter values are computed by
            /// subqueries in the fetch.
            /// </summary>
            [SqlColumnName("grid")]
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_ServiceBank_Label_HoursBalance {
                get { return mHoursBalance; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_ServiceBank_Label_IncidentsBalance {
                get { return mIncidentsBalance; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Currency)]
            public decimal LT_ServiceBank_Label_CurrencyBalance {
                get { return mCurrencyBalance; }
            }

            [SqlColumnName("aChildUnits.aUsesBanking")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Client_Label_UsesBanking {
                get { return mUsesBanking; }
            }

            [SqlColumnName("aChildUnits.aMetered")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Unit_Label_Metered {
                get { return mMetered; }
            }

            [SqlColumnName("aChildUnits.aOverrideModelWarranty")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Unit_Label_OverrideWarranty {
                get { return mOverrideModelWarranty; }
            }

            [SqlColumnName("aChildUnits.aWarrantyLength")]
            [Display(DisplayType.WholeNumber)]
            public int LT_Unit_Label_OverrideLength {
                get { return mWarrantyLength; }
            }

            [SqlColumnName("aChildUnits.aLifeTimeWarranty")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Unit_Label_OverrideLifeTime {
                get { return mLifeTimeWarranty; }
            }

            [SqlColumnName("aChildUnits.aUnitHasOwnAddress")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Unit_Label_UnitHasOwnAddress {
                get { return mUnitHasOwnAddress; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_Unit_Label_LastMeter {
                get { return mLastMeter; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom1 {
                get { return mCustom1; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom2 {
                get { return mCustom2; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom3 {
                get { return mCustom3; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom4 {
                get { return mCustom4; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom5 {
                get { return mCustom5; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom6 {
                get { return mCustom6; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom7 {
                get { return mCustom7; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom8 {
                get { return mCustom8; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom9 {
                get { return mCustom9; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Custom0 {
                get { return mCustom0; }
            }

            /// <summary>
            /// The address properties carry no SqlColumnName; their values come from the AADDRESS
            /// row joined on the unit ID.
            /// </summary>
            [Display(DisplayType.Text)]
            public string LT_Address_Label_DeliveryAddress {
                get { return mDeliveryAddress; }
            }

            [Display(DisplayType.Text)]
            public string LT_Address_Label_City {
                get { return mCity; }
            }

            [Display(DisplayType.Text)]
            public string LT_Address_Label_StateProv {
                get { return mStateProv; }
            }

            [Display(DisplayType.Text)]
            public string LT_Address_Label_Country {
                get { return mCountry; }
            }

            [Display(DisplayType.Text)]
            public string LT_Address_Label_Postal {
                get { return mPostal; }
            }

            [Display(DisplayType.Text)]
            public string LT_Address_Label_CountryCode {
                get { return mCountryCode; }
            }

            /// <summary>
            /// Displayed as coordinates but held as the strings returned by
            /// Address.LatitudeToString and LongitudeToString.
            /// </summary>
            [Display(DisplayType.GeoCoordinate)]
            public string LT_Address_Label_Latitude {
                get { return mLatitude; }
            }

            [Display(DisplayType.GeoCoordinate)]
            public string LT_Address_Label_Longitude {
                get { return mLongitude; }
            }

            [SqlColumnName("aChildUnits.aWarrantyTerms")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_OverrideWarrantyTerms {
                get { return mWarrantyTerms; }
            }

            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Notes {
                get { return mNotes; }
            }

            [SqlColumnName("aChildUnits.ARECEIPT")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Receipt {
                get { return mReceipt; }
            }

            /// <summary>
            /// AVendor is joined twice and kept apart by alias: this join is on the vendor the unit
            /// was purchased from, and the one behind LT_UnitModel_Label_VendorID is on the vendor
            /// of the unit's model.
            /// </summary>
            [SqlColumnName("APurchaseFromVendors.AName", "aChildUnits.aPurchasedFromID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Unit_Label_PurchaseFromID
            {
                get { return mPurchaseFromID; }
            }

            [SqlColumnName("AUnitModelVendors.AName", "aUnitModel.AVendorID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_UnitModel_Label_VendorID
            {
                get { return mModelVendorID; }
            }

            [SqlColumnName("aChildUnits.ADescription")]
            [Display( DisplayType.Text)]
            public string LT_Unit_Label_Description
            {
                get { return mDescription; }
            }

            [SqlColumnName("aChildUnits.ATEXT1")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Text1
            {
                get { return mText1; }
            }

            [SqlColumnName("aChildUnits.ATEXT2")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Text2
            {
                get { return mText2; }
            }

            [SqlColumnName("aChildUnits.ATEXT3")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Text3
            {
                get { return mText3; }
            }

            [SqlColumnName("aChildUnits.ATEXT4")]
            [Display(DisplayType.Text)]
            public string LT_Unit_Label_Text4
            {
                get { return mText4; }
            }

            /// <summary>
            /// The region follows the unit's client: the query joins aRegion on aClient.aRegionID,
            /// so a unit without a client has no region.
            /// </summary>
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region {
                get { return mRegion; }
            }

            [SqlColumnName("aChildUnits.aBoughtHere")]
            [Display(DisplayType.TrueFalse)]
            public bool LT_Unit_Label_BoughtHere {
                get { return mBoughtHere; }
            }

            #endregion

            #region custom

            /// <summary>
            /// Equality is by unit ID alone, so two rows for the same unit fetched at different
            /// times compare equal even if their other values differ.
            /// </summary>
            public bool Equals(UnitListInfo obj)
            {
                return this.mSerial.Value.Equals(obj.mSerial.Value);
            }

            #endregion 
        }

        #endregion
        #region Factory Methods

        /// <summary>
        /// Gets a list of object based on the filter criteria
        /// </summary>
        /// <returns></returns>
        static internal UnitList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // Internal entry point for other business classes. When IDList is not null, the fetch
            // uses only the IDs and ignores Filter and MaxRecords.
            return (UnitList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// Gets the objects in a grid format
        /// </summary>
        /// <param name="xmlCriteria"> xml for grid filtering</param>
        /// <returns></returns>
        public static UnitList GetList(string xmlCriteria)
        {
            // MaxRecords of -1 means no TOP clause, so every row that passes the criteria is
            // returned.
            return (UnitList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }


        public static UnitList GetList(string Filter, int MaxRecords)
        {
            // A positive MaxRecords caps the rows; for example, 100 becomes SELECT TOP 100. Zero
            // or less returns all rows.
            return (UnitList)DataPortal.Fetch(new Criteria(Filter, null, MaxRecords));
        }

        public static UnitList GetListForSingleItem(Guid UnitID)
        {
            // Reuses the ID-list path with a one-element list, so the result has one row if the
            // unit exists and none otherwise.
            return GetListFromIDList(new List<Guid> { UnitID });
        }

        public static UnitList GetListFromIDList(List<Guid> IDList)
        {
            // An empty list returns an unfilled list without a database call, so the fetch always
            // gets at least one ID from here. A null list throws on Count.
            if (IDList.Count == 0)
                return new UnitList();
            // The empty filter text and -1 are not read on the ID-list branch.
            return (UnitList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }
        

        /// <summary>
        /// Creates an empty list
        /// </summary>
        /// <returns></returns>
        public static UnitList GetEmptyList()
        {
            // Creates the list directly rather than through the data portal, so no query runs.
            return new UnitList();
        }

        #endregion
        #region Server side Data Access

        //criteria
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// Carried by DataPortal.Fetch to DataPortal_Fetch. A non-null IDList selects the ID
            /// branch there; otherwise CriteriaXML and MaxRecords drive the query.
            /// </summary>
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;

            public Criteria(string _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        /// <summary>
        /// Fetches the list items from SQL Server using Factory parameters criteria
        /// Or from the Idlist if is passed for the criteria
        /// </summary>
        /// <param name="Criteria">Criteria containing datasource restriction</param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            // The parameter is the Criteria built by the factory methods; any other object makes
            // this cast throw.
            Criteria criteria = (Criteria)Criteria;

            // Assigned in either branch below and closed in the finally block once reading starts.
            SafeDataReader dr = null;

            //if an idlist, then get that, no parms
            if (criteria.IDList != null)
            {
                //Build the where clause
                StringBuilder sb = new StringBuilder();
                // Each ID goes into the IN list as a quoted, braced, upper-case Guid string, so
                // two IDs X and Y build "'{X}','{Y}',". A repeated ID only repeats in the IN list
                // and does not by itself repeat a unit's row.
                sb.Append(" WHERE (aChildUnits.aID in (");
                foreach (Guid id in criteria.IDList)
                {
                    sb.Append("'");
                    sb.Append("{");
                    sb.Append(id.ToString().ToUpperInvariant());
                    sb.Append("}");
                    sb.Append("',");
                }

                // Drops the comma after the last quoted ID, so the text ends "'{Y}'", and the next
                // append closes both the IN list and the outer parenthesis.
                sb.Length = sb.Length - 1;
                sb.Append(")) ");

                // The select list and joins are the same as in the grid branch's query, apart from
                // the ~MAXRECS~ marker. Columns and aliases here must stay in step with the names
                // the reader loop reads, or reading that column fails. Every join is LEFT OUTER,
                // so a unit row is kept even when its address, client, model, vendors, region or
                // last workorder is absent.
                string sql = @"SELECT aUnitModelCategory.aName as aUnitModelCategoryName, aUnitModel.aUnitModelCategoryID, aChildUnits.aID, aChildUnits.aSerial, aChildUnits.AACTIVE, aChildUnits.ATEXT1, aChildUnits.ATEXT2, aChildUnits.ATEXT3, aChildUnits.ATEXT4, 
                aClient.aRegionID, aRegion.aName AS aRegionName, 
                aChildUnits.aLastWorkorderID, aChildUnits.aLastServiceDate, aUnitModel.aModelNumber, 
                aUnitModel.aName AS aUnitModelName, (SELECT     TOP 1 aSBANK.aHoursBalance
                FROM          aServiceBank aSBANK
                                                      WHERE  aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, 
                                                          (SELECT     TOP 1 aSBANK.aIncidentsBalance
                FROM          aServiceBank aSBANK
                                                      WHERE      aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL, 
                                                          (SELECT     TOP 1 aSBANK.aCurrencyBalance
                FROM          aServiceBank aSBANK
                                                      WHERE      aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL, 
                                                          (SELECT TOP 1 aMeter FROM aUnitMeterReading WHERE (aUnitMeterReading.aUnitID = aChildUnits.aID) ORDER BY aCreated DESC) AS aLASTMETERCOUNT, 
                aChildUnits.aUnitModelID, aClient.aName AS aClientName, aChildUnits.aClientID, aChildUnits.aPurchasedDate, 
                aChildUnits.aParentUnitID, 
                aParentUnits.aSerial AS aParentUnitName, aWorkorderService.aServiceNumber, 
                aChildUnits.aMetered, 
                aChildUnits.aOverrideModelWarranty, aChildUnits.aWarrantyLength, 
                aChildUnits.aLifeTimeWarranty, aChildUnits.aUnitHasOwnAddress, aChildUnits.aCustom1,
                aChildUnits.aCustom2, aChildUnits.aCustom3, aChildUnits.aCustom4, 
                aChildUnits.aCustom5, aChildUnits.aCustom6, 
                aChildUnits.aCustom7, aChildUnits.aCustom8, 
                aChildUnits.aCustom9, aChildUnits.aCustom0, 
                aChildUnits.ABoughtHere, 
                AChildUnits.APurchasedFromID AS ACHILDPURCHASEDFROMID, APurchaseFromVendors.AName AS APURCHASEVENDORNAME, 
                aUnitModel.AVendorID AS AMODELVENDORID, AUnitModelVendors.AName AS AMODELVENDORNAME, 
                AChildUnits.ADescription AS ACHILDDESCRIPTION, 
                AADDRESS.aLatitude, AADDRESS.aLongitude, 
                AADDRESS.aPostal, AADDRESS.aCountry, AADDRESS.aCountryCode, 
                AADDRESS.aStateProv, AADDRESS.aCity, 
                AADDRESS.aDeliveryAddress, aChildUnits.aWarrantyTerms, 
                aChildUnits.aNotes, aChildUnits.aReceipt, 
                aChildUnits.aUsesBanking
                FROM aUnit aChildUnits LEFT OUTER JOIN
                AADDRESS ON aChildUnits.aID = AADDRESS.aRootObjectID LEFT OUTER JOIN
                aWorkorderService ON aChildUnits.aLastWorkorderID = aWorkorderService.aWorkorderID LEFT OUTER JOIN
                aUnit aParentUnits ON aChildUnits.aParentUnitID = aParentUnits.aID LEFT OUTER JOIN
                aClient ON aChildUnits.aClientID = aClient.aID LEFT OUTER JOIN
                aUnitModel ON aChildUnits.aUnitModelID = aUnitModel.aID 
                LEFT OUTER JOIN aUnitModelCategory ON aUnitModel.aUnitModelCategoryID = aUnitModelCategory.aID 
                LEFT OUTER JOIN AVendor APurchaseFromVendors ON aChildUnits.aPurchasedFromID = APurchaseFromVendors.aID 
                LEFT OUTER JOIN AVendor AUnitModelVendors ON aUnitModel.AVendorID = AUnitModelVendors.aID 
                LEFT OUTER JOIN aRegion ON aClient.aRegionID = aRegion.aID " + sb.ToString();

                // This branch applies no region filter and no sort order.
                dr = DBUtil.GetReaderFromSQLString(sql);
            }
            else
            {
                // The balance and meter subqueries are repeated as text so they can stand in for
                // their aliases in the filter, because SQL Server does not let a WHERE clause
                // refer to a select-list alias.
                string HOURSBAL = @" (SELECT     TOP 1 aSBANK.aHoursBalance
                FROM          aServiceBank aSBANK
                                                      WHERE  aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) ";
                string INCIDENTSBAL = @" (SELECT     TOP 1 aSBANK.aIncidentsBalance
                FROM          aServiceBank aSBANK
                                                      WHERE      aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) ";
                string CURRENCYBAL = @" (SELECT     TOP 1 aSBANK.aCurrencyBalance
                FROM          aServiceBank aSBANK
                                                      WHERE      aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) ";
                string aLASTMETERCOUNT = @" (SELECT TOP 1 aMeter FROM aUnitMeterReading WHERE (aUnitMeterReading.aUnitID = aChildUnits.aID) ORDER BY aCreated DESC) ";

                // Turns the grid criteria XML into filter text, which is appended straight after
                // the last join.
                string columnCriteria = AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, true);
                // Replace is case-sensitive, and no inserted subquery contains another of the four
                // tokens, so the order of these four calls does not change the result.
                columnCriteria = columnCriteria.Replace("CURRENCYBAL", CURRENCYBAL);
                columnCriteria = columnCriteria.Replace("INCIDENTSBAL", INCIDENTSBAL);
                columnCriteria = columnCriteria.Replace("HOURSBAL", HOURSBAL);
                columnCriteria = columnCriteria.Replace("aLASTMETERCOUNT", aLASTMETERCOUNT);

                // Sort columns are not rewritten, since ORDER BY can use select-list aliases such
                // as HOURSBAL directly.
                string order = AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML);

                // ~MAXRECS~ is a marker that the lines below either replace with a TOP clause or
                // remove. The filter text and then the order text are concatenated after the
                // joins.
                string sql = @"SELECT ~MAXRECS~ aUnitModelCategory.aName as aUnitModelCategoryName, aUnitModel.aUnitModelCategoryID, aChildUnits.aID, aChildUnits.aSerial, aChildUnits.AACTIVE, aChildUnits.ATEXT1, aChildUnits.ATEXT2, aChildUnits.ATEXT3, aChildUnits.ATEXT4, 
                aClient.aRegionID, aRegion.aName AS aRegionName, 
                aChildUnits.aLastWorkorderID, aChildUnits.aLastServiceDate, aUnitModel.aModelNumber, 
                aUnitModel.aName AS aUnitModelName, (SELECT     TOP 1 aSBANK.aHoursBalance
                FROM          aServiceBank aSBANK
                                                      WHERE  aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, 
                                                          (SELECT     TOP 1 aSBANK.aIncidentsBalance
                FROM          aServiceBank aSBANK
                                                      WHERE      aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL, 
                                                          (SELECT     TOP 1 aSBANK.aCurrencyBalance
                FROM          aServiceBank aSBANK
                                                      WHERE      aSBANK.AAPPLIESTOROOTOBJECTID = aChildUnits.aID 
                                                      ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL, 
                                                          (SELECT TOP 1 aMeter FROM aUnitMeterReading WHERE (aUnitMeterReading.aUnitID = aChildUnits.aID) ORDER BY aCreated DESC) AS aLASTMETERCOUNT, 
                aChildUnits.aUnitModelID, aClient.aName AS aClientName, aChildUnits.aClientID, aChildUnits.aPurchasedDate, 
                aChildUnits.aParentUnitID, 
                aParentUnits.aSerial AS aParentUnitName, aWorkorderService.aServiceNumber, 
                aChildUnits.aMetered, 
                aChildUnits.aOverrideModelWarranty, aChildUnits.aWarrantyLength, 
                aChildUnits.aLifeTimeWarranty, aChildUnits.aUnitHasOwnAddress, aChildUnits.aCustom1,
                aChildUnits.aCustom2, aChildUnits.aCustom3, aChildUnits.aCustom4, 
                aChildUnits.aCustom5, aChildUnits.aCustom6, 
                aChildUnits.aCustom7, aChildUnits.aCustom8, 
                aChildUnits.aCustom9, aChildUnits.aCustom0, 
                aChildUnits.ABoughtHere, 
                AChildUnits.APurchasedFromID AS ACHILDPURCHASEDFROMID, APurchaseFromVendors.AName AS APURCHASEVENDORNAME, 
                aUnitModel.AVendorID AS AMODELVENDORID, AUnitModelVendors.AName AS AMODELVENDORNAME, 
                AChildUnits.ADescription AS ACHILDDESCRIPTION, 
                AADDRESS.aLatitude, AADDRESS.aLongitude, 
                AADDRESS.aPostal, AADDRESS.aCountry, AADDRESS.aCountryCode, 
                AADDRESS.aStateProv, AADDRESS.aCity, 
                AADDRESS.aDeliveryAddress, aChildUnits.aWarrantyTerms, 
                aChildUnits.aNotes, aChildUnits.aReceipt, 
                aChildUnits.aUsesBanking
                FROM aUnit aChildUnits LEFT OUTER JOIN
                AADDRESS ON aChildUnits.aID = AADDRESS.aRootObjectID LEFT OUTER JOIN
                aWorkorderService ON aChildUnits.aLastWorkorderID = aWorkorderService.aWorkorderID LEFT OUTER JOIN
                aUnit aParentUnits ON aChildUnits.aParentUnitID = aParentUnits.aID LEFT OUTER JOIN
                aClient ON aChildUnits.aClientID = aClient.aID LEFT OUTER JOIN
                aUnitModel ON aChildUnits.aUnitModelID = aUnitModel.aID 
                LEFT OUTER JOIN aUnitModelCategory ON aUnitModel.aUnitModelCategoryID = aUnitModelCategory.aID 
                LEFT OUTER JOIN AVendor APurchaseFromVendors ON aChildUnits.aPurchasedFromID = APurchaseFromVendors.aID 
                LEFT OUTER JOIN AVendor AUnitModelVendors ON aUnitModel.AVendorID = AUnitModelVendors.aID 
                LEFT OUTER JOIN aRegion ON aClient.aRegionID = aRegion.aID " + columnCriteria + @" 
                 " + order;


                // Worked case: MaxRecords 25 turns "SELECT ~MAXRECS~ aUnitModelCategory..." into
                // "SELECT TOP 25 aUnitModelCategory...". The factories' -1 removes the marker and
                // leaves only a double space.
                if (criteria.MaxRecords > 0)
                    sql = sql.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
                else
                    sql = sql.Replace("~MAXRECS~", "");

                // Only this branch passes the finished query through DBUtil.AddRegionFilter, with
                // empty second and third arguments, and runs the string it returns.
                sql = DBUtil.AddRegionFilter(sql, "", "");

                dr = DBUtil.GetReaderFromSQLString(sql);
            }
            // Reading happens inside try so the reader is closed even when a column read or
            // conversion throws partway through the rows.
            try
            {
                while (dr.Read())
                {
                    // Declared without initialization, so C# requires every field below to be
                    // assigned before the struct can be added; a field added to UnitListInfo must
                    // also be set here.
                    UnitListInfo thisitem;
                    thisitem.mActive = dr.GetBoolean("AACTIVE");
                    // CSLA's SafeDataReader returns empty defaults for the NULLs that the outer
                    // joins produce, so a unit with no client gets an empty ID and empty name
                    // rather than an exception.
                    thisitem.mClient = new GridNameValueCellItem(dr.GetGuid("aClientID"), dr.GetString("aClientName"), RootObjectTypes.Client);
                    // Dates pass through DBUtil.ToLocal before they are stored, so the struct
                    // holds the converted value rather than the raw column.
                    thisitem.mPurchasedDate = DBUtil.ToLocal(dr.GetSmartDate("aPurchasedDate"));
                    thisitem.mSerial = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aSerial"), RootObjectTypes.Unit);
                    // The model cell's text is AyaBizUtils.SS applied to the model name with a
                    // single space, followed by the model number; LT_UnitModel_Label_ModelNumber
                    // gets the number on its own.
                    thisitem.mUnitModel = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), AyaBizUtils.SS("", dr.GetString("aUnitModelName"), " ") + dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    thisitem.mUnitModelNumber = new GridNameValueCellItem(dr.GetGuid("aUnitModelID"), dr.GetString("aModelNumber"), RootObjectTypes.UnitModel);
                    thisitem.mUnitModelCategory = new GridNameValueCellItem(dr.GetGuid("aUnitModelCategoryID"), dr.GetString("aUnitModelCategoryName"), RootObjectTypes.UnitModelCategory);
                    thisitem.mParentUnit = new GridNameValueCellItem(dr.GetGuid("aParentUnitID"), dr.GetString("aParentUnitName"), RootObjectTypes.Unit);
                    // A service number of 0, which is also what a unit with no last workorder
                    // reads as, becomes empty text, while for example 1042 becomes "1042".
                    thisitem.mWorkorder = new GridNameValueCellItem(dr.GetGuid("aLastWorkorderID"), dr.GetInt32("aServiceNumber") == 0 ? "" : dr.GetInt32("aServiceNumber").ToString(), RootObjectTypes.Workorder);
                    thisitem.mServiceDate = DBUtil.ToLocal(dr.GetSmartDate("aLastServiceDate"));
                    thisitem.mMetered = dr.GetBoolean("aMetered");
                    thisitem.mOverrideModelWarranty = dr.GetBoolean("aOverrideModelWarranty");
                    thisitem.mWarrantyLength = dr.GetInt32("aWarrantyLength");
                    thisitem.mLifeTimeWarranty = dr.GetBoolean("aLifeTimeWarranty");
                    thisitem.mUnitHasOwnAddress = dr.GetBoolean("aUnitHasOwnAddress");
                    thisitem.mCustom0 = dr.GetString("aCustom0");
                    thisitem.mCustom1 = dr.GetString("aCustom1");
                    thisitem.mCustom2 = dr.GetString("aCustom2");
                    thisitem.mCustom3 = dr.GetString("aCustom3");
                    thisitem.mCustom4 = dr.GetString("aCustom4");
                    thisitem.mCustom5 = dr.GetString("aCustom5");
                    thisitem.mCustom6 = dr.GetString("aCustom6");
                    thisitem.mCustom7 = dr.GetString("aCustom7");
                    thisitem.mCustom8 = dr.GetString("aCustom8");
                    thisitem.mCustom9 = dr.GetString("aCustom9");
                    thisitem.mDeliveryAddress = dr.GetString("aDeliveryAddress");
                    thisitem.mCity = dr.GetString("aCity");
                    thisitem.mStateProv = dr.GetString("aStateProv");
                    thisitem.mCountry = dr.GetString("aCountry");
                    thisitem.mPostal = dr.GetString("aPostal");
                    // Coordinates are read as decimals and stored as text formatted by Address;
                    // like the other address columns, they come from the AADDRESS join on the unit
                    // ID.
                    thisitem.mLatitude = Address.LatitudeToString(dr.GetDecimal("aLatitude"));
                    thisitem.mLongitude = Address.LongitudeToString(dr.GetDecimal("aLongitude"));
                    thisitem.mCountryCode = dr.GetString("aCountryCode");
                    thisitem.mWarrantyTerms = dr.GetString("aWarrantyTerms");
                    thisitem.mNotes = dr.GetString("aNotes");
                    // HOURSBAL, INCIDENTSBAL and CURRENCYBAL are read by their aliases and hold
                    // values from the unit's newest service bank row by aCreated.
                    thisitem.mHoursBalance = dr.GetDecimal("HOURSBAL");
                    thisitem.mIncidentsBalance = dr.GetDecimal("INCIDENTSBAL");
                    thisitem.mCurrencyBalance = dr.GetDecimal("CURRENCYBAL");
                    // The meter subquery is read as a 64-bit integer and converted to decimal,
                    // which keeps every digit.
                    thisitem.mLastMeter = (decimal)dr.GetInt64("aLASTMETERCOUNT");
                    thisitem.mUsesBanking = dr.GetBoolean("aUsesBanking");
                    thisitem.mReceipt = dr.GetString("aReceipt");
                    thisitem.mPurchaseFromID = new GridNameValueCellItem(dr.GetGuid("ACHILDPURCHASEDFROMID"), dr.GetString("APURCHASEVENDORNAME"), RootObjectTypes.Vendor);
                    thisitem.mModelVendorID = new GridNameValueCellItem(dr.GetGuid("AMODELVENDORID"), dr.GetString("AMODELVENDORNAME"), RootObjectTypes.Vendor);
                    // Read under its alias ACHILDDESCRIPTION, as the two vendor ID and name pairs
                    // above are read under theirs.
                    thisitem.mDescription = dr.GetString("ACHILDDESCRIPTION");
                    thisitem.mText1 = dr.GetString("aText1");
                    thisitem.mText2 = dr.GetString("aText2");
                    thisitem.mText3 = dr.GetString("aText3");
                    thisitem.mText4 = dr.GetString("aText4");
                    // The region ID and name come through the client join, not from the unit row.
                    thisitem.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    thisitem.mBoughtHere = dr.GetBoolean("aBoughtHere");
                    // Rows keep the order the reader returns them in: the criteria sort on the
                    // grid branch, and no requested order on the ID branch.
                    InnerList.Add(thisitem);
                }
            }
            finally
            {
                // Closes the reader only if one was assigned.
                if (dr != null)
                    dr.Close();
            }
        }
    }
        #endregion
}
