/*
 * Loads a read-only, detailed list of head office records, each with its client group, region,
 * contract, physical and postal addresses, contact fields, custom fields and latest service bank
 * balances. The static factory methods wrap an ID list, grid criteria XML and a record limit in a
 * private Criteria object and hand it to DataPortal.Fetch. DataPortal_Fetch then asks
 * ExecuteAppropriateCommand for SQL and turns each result row into a HeadOfficeListDetailedInfo
 * struct. A non-null ID list selects a fixed query filtered by those IDs; otherwise the query is
 * built from the grid's column criteria and sort order. Callers read rows through the two indexers
 * and Contains.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class HeadOfficeListDetailed : ReadOnlyCollectionBase
    {
        #region business methods

		/// <summary>
		/// Positional access to the underlying list; the cast unboxes the stored struct, so callers
		/// get a copy and not a reference to the stored row.
		/// </summary>
		public HeadOfficeListDetailedInfo this[int Item]
		{
			get	{ return (HeadOfficeListDetailedInfo)List[Item];}
		}
        /// <summary>
        /// Looks up a head office's display name by ID with a linear scan, returning the Display of
        /// the first row whose head office ID matches.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (HeadOfficeListDetailedInfo obj in List)
                {
                    if (obj.mHeadOffice.Value == ItemID)
                        return obj.mHeadOffice.Display;
                }
                // When no row matches, the indexer returns a marker string such as "Missing: "
                // followed by the GUID instead of throwing, so callers always get text back.
                return "Missing: " + ItemID.ToString();
            }
        }
		/// <summary>
		/// Membership uses the struct's Equals overload, which compares head office IDs only, so
		/// any row with the same head office ID counts as contained even if other fields differ.
		/// </summary>
		public bool Contains(HeadOfficeListDetailedInfo obj)
		{
			foreach(HeadOfficeListDetailedInfo Item in List)
			{
				if(Item.Equals(obj))
					return true;
			}
			return false;
		}

		
        #endregion

		/// <summary>
		/// One row of the detailed list; every field is filled by DataPortal_Fetch from one reader
		/// row and exposed through read-only properties.
		/// </summary>
		[Serializable()]
		public struct HeadOfficeListDetailedInfo
		{
			/// <summary>
			/// Holds the head office ID and name together, built from the aID and aName columns,
			/// and is the key used by Equals, Contains and the GUID indexer.
			/// </summary>
			internal GridNameValueCellItem mHeadOffice;
			internal GridNameValueCellItem mClientGroup;
			internal GridNameValueCellItem mRegion;
            internal string mAccountNumber;
			internal string mDeliveryAddress;
			internal string mCity;
			internal string mStateProv;
			internal string mCountry;
			internal string mPostal;
			internal bool mActive;
            internal string mWebAddress;
			internal bool mUsesBanking;
			internal GridNameValueCellItem mContract;
			/// <summary>
			/// Kept as a SmartDate and exposed through DBValue, so the property hands out an object
			/// rather than a typed date.
			/// </summary>
			internal SmartDate mContractExpires;
			/// <summary>
			/// Latitude and longitude are held as text produced by Address.LatitudeToString and
			/// Address.LongitudeToString from the decimal columns.
			/// </summary>
			internal string mLatitude;
			internal string mLongitude;
			internal string mCountryCode;
			/// <summary>
			/// The three balances come from the most recently created service bank row for this
			/// head office, via the HOURSBAL, INCIDENTSBAL and CURRENCYBAL subqueries.
			/// </summary>
			internal decimal mHoursBalance;
			internal decimal mIncidentsBalance;
			internal decimal mCurrencyBalance;
			/// <summary>
			/// The P-prefixed address fields are read from the aPOSTAL join aliases, while the
			/// unprefixed address fields come from aPHYSICAL.
			/// </summary>
			internal string mPDeliveryAddress;
			internal string mPCity;
			internal string mPStateProv;
			internal string mPCountry;
			internal string mPPostal;
			internal string mCustom1;
			internal string mCustom2;
			internal string mCustom3;
			internal string mCustom4;
			internal string mCustom5;
			internal string mCustom6;
			internal string mCustom7;
			internal string mCustom8;
			internal string mCustom9;
			internal string mCustom0;
			internal string mNotes;
			internal string mContact;
			internal string mEmail;
			internal string mPhone1;
			internal string mPhone2;
			internal string mPhone3;
			internal string mPhone4;
			internal string mPhone5;
			internal string mContactNotes;


            /// <summary>
            /// The LT_ properties simply return the matching fields; the attributes on some of them
            /// describe how a grid column maps to SQL or how it is displayed.
            /// </summary>
            public string LT_Address_Label_PostalDeliveryAddress
            { get { return mPDeliveryAddress; } }
            public string LT_Address_Label_PostalCity
            { get { return mPCity; } }
            public string LT_Address_Label_PostalStateProv
            { get { return mPStateProv; } }
            public string LT_Address_Label_PostalCountry
            { get { return mPCountry; } }
            public string LT_Address_Label_PostalPostal
            { get { return mPPostal; } }
            public string LT_HeadOffice_Label_Custom1
            { get { return mCustom1; } }
            public string LT_HeadOffice_Label_Custom2
            { get { return mCustom2; } }
            public string LT_HeadOffice_Label_Custom3
            { get { return mCustom3; } }
            public string LT_HeadOffice_Label_Custom4
            { get { return mCustom4; } }
            public string LT_HeadOffice_Label_Custom5
            { get { return mCustom5; } }
            public string LT_HeadOffice_Label_Custom6
            { get { return mCustom6; } }
            public string LT_HeadOffice_Label_Custom7
            { get { return mCustom7; } }
            public string LT_HeadOffice_Label_Custom8
            { get { return mCustom8; } }
            public string LT_HeadOffice_Label_Custom9
            { get { return mCustom9; } }
            public string LT_HeadOffice_Label_Custom0
            { get { return mCustom0; } }

            /// <summary>
            /// The SqlColumnName attribute on this property carries "grid" instead of a real column
            /// name.
            /// </summary>
            [SqlColumnName("grid")]
            public string LT_HeadOffice_Label_Notes
            { get { return mNotes; } }
            /// <summary>
            /// For the cell-item properties the name column is listed first and the ID column
            /// second, the same order used when mHeadOffice is built from aName and aID.
            /// </summary>
            [SqlColumnName("aHeadOffice.aName", "aHeadOffice.aID")]
            public GridNameValueCellItem LT_O_HeadOffice
            { get { return mHeadOffice; } }
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            public GridNameValueCellItem LT_O_Region
            { get { return mRegion; } }
            public string LT_HeadOffice_Label_AccountNumber
            { get { return mAccountNumber; } }
            [SqlColumnName("aClientGroup.aName", "aClientGroup.aID")]
            public GridNameValueCellItem LT_O_ClientGroup
            { get { return mClientGroup; } }
            public string LT_Address_Label_DeliveryAddress
            { get { return mDeliveryAddress; } }
            public string LT_Address_Label_City
            { get { return mCity; } }
            public string LT_Address_Label_StateProv
            { get { return mStateProv; } }
            public string LT_Address_Label_Country
            { get { return mCountry; } }
            public string LT_Address_Label_Postal
            { get { return mPostal; } }
            public bool LT_HeadOffice_Label_Active
            { get { return mActive; } }
            public string LT_HeadOffice_Label_WebAddress
            { get { return mWebAddress; } }
			public bool LT_HeadOffice_Label_UsesBanking
			{ get { return mUsesBanking; } }
            /// <summary>
            /// Unlike the other cell items, the ID column here is the head office's own aContractID
            /// column rather than the contract table's ID.
            /// </summary>
            [SqlColumnName("aContract.aName", "aHeadOffice.aContractID")]
            public GridNameValueCellItem LT_O_Contract
            { get { return mContract; } }
            /// <summary>
            /// The ContractExpires property returns the SmartDate's DBValue, so its type is object
            /// rather than a typed date.
            /// </summary>
            [SqlColumnName("aHeadOffice.aContractExpires")]
            public object LT_HeadOffice_Label_ContractExpires
            { get { return mContractExpires.DBValue; } }
            public string LT_Address_Label_Latitude
            { get { return mLatitude; } }
            public string LT_Address_Label_Longitude
            { get { return mLongitude; } }
            public string LT_Address_Label_CountryCode
            { get { return mCountryCode; } }
            /// <summary>
            /// These aliases are the tokens ExecuteAppropriateCommand swaps for full subqueries
            /// when they appear in grid criteria, because a select-list alias cannot be used in a
            /// SQL WHERE clause.
            /// </summary>
            [SqlColumnName("HOURSBAL")]
            public decimal LT_ServiceBank_Label_HoursBalance
            { get { return mHoursBalance; } }
            [SqlColumnName("INCIDENTSBAL")]
            public decimal LT_ServiceBank_Label_IncidentsBalance
            { get { return mIncidentsBalance; } }
            [SqlColumnName("CURRENCYBAL")]
            public decimal LT_ServiceBank_Label_CurrencyBalance
            { get { return mCurrencyBalance; } }
            /// <summary>
            /// The Display attributes mark how each contact field is presented: plain text, an
            /// email link, or multi-line text for the contact notes.
            /// </summary>
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Contact
            { get { return mContact; } }
            [Display(DisplayType.URL_Email)]
            public string LT_HeadOffice_Label_Email
            { get { return mEmail; } }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone1
            { get { return mPhone1; } }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone2
            { get { return mPhone2; } }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone3
            { get { return mPhone3; } }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone4
            { get { return mPhone4; } }
            [Display(DisplayType.Text)]
            public string LT_HeadOffice_Label_Phone5
            { get { return mPhone5; } }
            [Display(DisplayType.MultiLineText)]
            public string LT_HeadOffice_Label_ContactNotes
            { get { return mContactNotes; } }

			/// <summary>
			/// Equality looks only at the head office ID, so two rows loaded at different times for
			/// the same head office compare equal.
			/// </summary>
			public bool Equals(HeadOfficeListDetailedInfo obj)
			{return this.mHeadOffice.Value.Equals(obj.mHeadOffice.Value);}

		}

        #region factory methods 

		/// <summary>
		/// Returns a fixed key string rather than one derived from the class name.
		/// </summary>
		public static string ReportKey
		{
			get
			{
			    //Custom report key defined so HeadOffice report can use this 
			    //with special handling
			    return "HeadOfficeListDetailed";
			}
		}
		
		/// <summary>
		/// Reuses the ID field name of HeadOfficeList, so both lists identify rows by the same
		/// field.
		/// </summary>
		public static string IDField
		{
			get
			{
				return HeadOfficeList.IDField;
			}
		}
		
		/// <summary>
		/// IDFieldDetailed returns the same value as IDField.
		/// </summary>
		public static string IDFieldDetailed
		{
			get
			{
				return IDField;
			}
		}

		/// <summary>
		/// When IDList is non-null, ExecuteAppropriateCommand takes the ID branch, which uses
		/// neither Filter nor MaxRecords, so both are ignored in that case.
		/// </summary>
		internal static HeadOfficeListDetailed Get(string Filter, int MaxRecords, List<Guid> IDList)
		{
			return (HeadOfficeListDetailed)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
		}

        /// <summary>
        /// Get criteria driven dynamic list 
        /// </summary>
		public static HeadOfficeListDetailed GetListByCriteria(string xmlCriteria)
        {
            // Passing a null ID list and -1 forces the criteria branch with no TOP limit, so every
            // matching head office is returned.
            return (HeadOfficeListDetailed)DataPortal.Fetch(new Criteria(xmlCriteria,null,-1));
        }


        /// <summary>
        /// Wraps one ID in a list so a single head office is loaded through the same ID-filtered
        /// query as a batch.
        /// </summary>
        public static HeadOfficeListDetailed GetListForSingleItem(Guid HeadOfficeID)
        {
            List<Guid> IDL = new List<Guid>();
            IDL.Add(HeadOfficeID);
            return GetListFromIDList(IDL);
        }
		
        /// <summary>
        /// An empty list returns an empty collection without touching the database; this also
        /// ensures the IN clause built later never has zero entries when reached from here.
        /// </summary>
        public static HeadOfficeListDetailed GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
                return new HeadOfficeListDetailed();

            // The empty filter string is irrelevant here, because a non-null ID list always
            // selects the ID branch.
            return (HeadOfficeListDetailed)DataPortal.Fetch(new Criteria("", IDList, -1));
        }



        #endregion

        #region constructors
		/// <summary>
		/// The protected constructor means callers outside the class hierarchy obtain instances
		/// only through the static factory methods.
		/// </summary>
		protected HeadOfficeListDetailed(){/* require use of factory methods */}
        public static HeadOfficeListDetailed GetEmptyList()
        { return new HeadOfficeListDetailed(); }
        #endregion


        #region data access

        /// <summary>
        /// Marked serializable so it can be passed through the DataPortal together with the fetch
        /// request.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// A null IDList selects criteria-driven SQL, and a non-null IDList selects the
            /// ID-filtered query.
            /// </summary>
            public List<Guid > IDList;
            public string CriteriaXML;
            /// <summary>
            /// Values above zero become a TOP clause; zero or negative means no row limit, and the
            /// ID branch never applies it.
            /// </summary>
            public int MaxRecords;
            public Criteria(string _CriteriaXML, List<Guid> _IDList,
                int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

		/// <summary>
		/// Runs one query, reads every row in order and appends a fully built struct per row; the
		/// row order is the SQL ORDER BY order.
		/// </summary>
		protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // The using block closes the reader when reading ends, including when a column read
            // throws partway through.
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(this.ExecuteAppropriateCommand(crit))))
            {
                while (dr.Read())
                {
                    HeadOfficeListDetailedInfo obj = new HeadOfficeListDetailedInfo();
                    // Column names here must match the aliases in both SQL texts built by
                    // ExecuteAppropriateCommand; renaming an alias there without changing it here
                    // breaks the fetch.
                    obj.mHeadOffice = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.HeadOffice);
                    obj.mClientGroup = new GridNameValueCellItem(dr.GetGuid("aClientGroupID"), dr.GetString("aClientGroupName"), RootObjectTypes.ClientGroup);
                    obj.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    obj.mContact = dr.GetString("ACONTACT");
                    obj.mEmail = dr.GetString("AEMAIL");
                    obj.mPhone1 = dr.GetString("APHONE1");
                    obj.mPhone2 = dr.GetString("APHONE2");
                    obj.mPhone3 = dr.GetString("APHONE3");
                    obj.mPhone4 = dr.GetString("APHONE4");
                    obj.mPhone5 = dr.GetString("APHONE5");
                    obj.mContactNotes = dr.GetString("ACONTACTNOTES");
                    obj.mAccountNumber = dr.GetString("AACCOUNTNUMBER");
					obj.mDeliveryAddress = dr.GetString("aDeliveryAddress");
					obj.mCity = dr.GetString("aCity");
					obj.mStateProv = dr.GetString("aStateProv");
					obj.mCountry = dr.GetString("aCountry");
					obj.mPostal = dr.GetString("aPostal");
					obj.mActive = dr.GetBoolean("AACTIVE");
					obj.mWebAddress = dr.GetString("aWebAddress");
					obj.mUsesBanking = dr.GetBoolean("aUsesBanking");
					obj.mContract = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
					// The contract expiry value is passed through DBUtil.ToLocal before it is
					// stored.
					obj.mContractExpires = DBUtil.ToLocal(dr.GetSmartDate("aContractExpires"));
					obj.mLatitude = Address.LatitudeToString(dr.GetDecimal("aLatitude"));
					obj.mLongitude = Address.LongitudeToString(dr.GetDecimal("aLongitude"));
					obj.mCountryCode = dr.GetString("aCountryCode");
					obj.mHoursBalance = dr.GetDecimal("HOURSBAL");
					obj.mIncidentsBalance = dr.GetDecimal("INCIDENTSBAL");
					obj.mCurrencyBalance = dr.GetDecimal("CURRENCYBAL");
					obj.mPDeliveryAddress = dr.GetString("aPDeliveryAddress");
					obj.mPCity = dr.GetString("aPCity");
					obj.mPStateProv = dr.GetString("aPStateProv");
					obj.mPCountry = dr.GetString("aPCountry");
					obj.mPPostal = dr.GetString("aPPostal");
					obj.mCustom1 = dr.GetString("aCustom1");
					obj.mCustom2 = dr.GetString("aCustom2");
					obj.mCustom3 = dr.GetString("aCustom3");
					obj.mCustom4 = dr.GetString("aCustom4");
					obj.mCustom5 = dr.GetString("aCustom5");
					obj.mCustom6 = dr.GetString("aCustom6");
					obj.mCustom7 = dr.GetString("aCustom7");
					obj.mCustom8 = dr.GetString("aCustom8");
					obj.mCustom9 = dr.GetString("aCustom9");
					obj.mCustom0 = dr.GetString("aCustom0");
					obj.mNotes = dr.GetString("aNotes");
                    // Adding the struct stores a boxed copy, so obj is fully populated before this
                    // call; changes made to obj afterwards would not reach the list.
                    InnerList.Add(obj);
                }
            }
        }

		
		/// <summary>
		/// Builds one of two SELECT commands; both return the same column aliases, so
		/// DataPortal_Fetch can read either result the same way.
		/// </summary>
		private DBCommandWrapper ExecuteAppropriateCommand(Criteria Criteria)
        {
            DBCommandWrapper command;
            // With an ID list, the query filters on those IDs; it ignores both CriteriaXML and
            // MaxRecords.
            if (Criteria.IDList != null)
            {
                StringBuilder sb = new StringBuilder();
                // For IDs A and B this builds " AND (aHeadOffice.aID in ('{A}','{B}')) " with
                // braces and upper-case hex, matching how the IDs appear in the SQL text.
                sb.Append(" AND (aHeadOffice.aID in (");
                foreach (Guid Id in Criteria.IDList)
                {
                    sb.Append("'");
                    sb.Append("{");
                    sb.Append(Id.ToString().ToUpperInvariant());
                    sb.Append("}");
                    sb.Append("',");
                }
                // Drops the trailing comma left by the last loop pass, so that 'x','y', becomes
                // 'x','y' before the closing brackets.
                sb.Length = sb.Length - 1;
                sb.Append(")) ");
                // AADDRESS is joined twice: physical rows must have address type 2 and postal rows
                // type 1, and the IS NULL tests keep head offices that have no address rows.
                command = DBUtil.DB.GetSqlStringCommandWrapper(@"SELECT aHeadOffice.aID, aHeadOffice.aName, aHeadOffice.aModified,  aHeadOffice.AACTIVE, aHeadOffice.aUsesBanking,  aHeadOffice.aWebAddress,  aHeadOffice.aClientGroupID,  (SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, (SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL,  (SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL, aHeadOffice.AACCOUNTNUMBER,  AHEADOFFICE.ACONTACT, AHEADOFFICE.AEMAIL, AHEADOFFICE.APHONE1, AHEADOFFICE.APHONE2, AHEADOFFICE.APHONE3, AHEADOFFICE.APHONE4, AHEADOFFICE.APHONE5, AHEADOFFICE.ACONTACTNOTES, aHeadOffice.aName AS aHeadOfficeName, aHeadOffice.aID AS aHeadOfficeID,  aHeadOffice.aRegionID, aRegion.aName AS aRegionName, aClientGroup.aName AS aClientGroupName, aPHYSICAL.aDeliveryAddress, aPHYSICAL.aCity, aPHYSICAL.aStateProv, aPHYSICAL.aCountry,  aPHYSICAL.aPostal, aPHYSICAL.AADDRESSTYPE,  aPHYSICAL.aLongitude, aPHYSICAL.aLatitude,  aHeadOffice.aContractID, aContract.aName AS aContractName, aHeadOffice.aContractExpires, aPHYSICAL.aCountryCode,  aPOSTAL.AADDRESSTYPE AS aPAddressType,  aPOSTAL.aDeliveryAddress AS aPDeliveryAddress,  aPOSTAL.aCity AS aPCity, aPOSTAL.aStateProv AS aPStateProv, aPOSTAL.aCountryCode AS aPCountryCode,  aPOSTAL.aCountry AS aPCountry, aPOSTAL.aPostal AS aPPostal, aHeadOffice.aCustom1, aHeadOffice.aCustom2,  aHeadOffice.aCustom3, aHeadOffice.aCustom4,  aHeadOffice.aCustom5, aHeadOffice.aCustom6,  aHeadOffice.aCustom7, aHeadOffice.aCustom8, aHeadOffice.aCustom9,  aHeadOffice.aCustom0,  aHeadOffice.aNotes FROM  AHEADOFFICE  LEFT OUTER JOIN ACLIENTGROUP ON (aHeadOffice.ACLIENTGROUPID=ACLIENTGROUP.AID)  LEFT OUTER JOIN AADDRESS APHYSICAL ON (aHeadOffice.AID=APHYSICAL.AROOTOBJECTID)  LEFT OUTER JOIN AADDRESS APOSTAL ON (aHeadOffice.AID=APOSTAL.AROOTOBJECTID)  LEFT OUTER JOIN ACONTRACT ON (aHeadOffice.ACONTRACTID=ACONTRACT.AID)  LEFT OUTER JOIN AREGION ON (aHeadOffice.AREGIONID=AREGION.AID) WHERE (aPHYSICAL.AADDRESSTYPE IS NULL OR aPHYSICAL.AADDRESSTYPE = 2) AND (aPOSTAL.AADDRESSTYPE IS NULL OR aPOSTAL.AADDRESSTYPE = 1)  " + sb.ToString() + " ORDER BY AHEADOFFICE.ANAME ");
            }
            else
            {
                // These subqueries reproduce the HOURSBAL, INCIDENTSBAL and CURRENCYBAL select
                // columns so that criteria using those aliases become valid in the WHERE clause.
                string sqlCurrencyBalanceTemplate =
                    @" (SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) ";
                string sqlIncidentsBalanceTemplate =
                    @" (SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) ";
                string sqlHoursBalanceTemplate =
                    @" (SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) ";

                // Column criteria text comes from the grid criteria XML and is appended directly
                // after the fixed WHERE conditions, so it is expected to begin with its own
                // joining keyword.
                string colCriteria = AyaBizUtils.GetGridColumnCriteria(Criteria.CriteriaXML, false);
                // The replacements are case-sensitive and the inserted subqueries contain none of
                // the three tokens, so one replacement cannot trigger another.
                colCriteria = colCriteria.Replace("CURRENCYBAL", sqlCurrencyBalanceTemplate);
                colCriteria = colCriteria.Replace("INCIDENTSBAL", sqlIncidentsBalanceTemplate);
                colCriteria = colCriteria.Replace("HOURSBAL", sqlHoursBalanceTemplate);
                
                // Criteria written against the AADDRESS table are redirected to the
                // physical-address alias, because the table appears only under the aliases
                // aPHYSICAL and aPOSTAL.
                colCriteria = colCriteria.Replace("AADDRESS", "aPHYSICAL");
                
                // The sort text gets the same AADDRESS redirection so that ordering by address
                // columns uses the physical address.
                string sortOrderCols = AyaBizUtils.GetGridSortOrderColumns(Criteria.CriteriaXML);
                sortOrderCols = sortOrderCols.Replace("AADDRESS", "aPHYSICAL");
                // This query also joins ACONTACT, ACONTACTPHONE and ACONTACTTITLE without
                // selecting their columns, so those tables are reachable only through the spliced
                // criteria or sort text.
                string SQL = @"SELECT ~MAXRECS~ aHeadOffice.aID, aHeadOffice.aName, aHeadOffice.aModified,  aHeadOffice.AACTIVE, aHeadOffice.aUsesBanking,  aHeadOffice.aWebAddress,  aHeadOffice.aClientGroupID,  (SELECT TOP 1 aSBANK.aHoursBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS HOURSBAL, (SELECT TOP 1 aSBANK.aIncidentsBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS INCIDENTSBAL,  (SELECT TOP 1 aSBANK.aCurrencyBalance FROM aServiceBank aSBANK WHERE aSBANK.AAPPLIESTOROOTOBJECTID = aHeadOffice.aID ORDER BY aSBANK.aCreated DESC) AS CURRENCYBAL,  AHEADOFFICE.ACONTACT, AHEADOFFICE.AEMAIL, AHEADOFFICE.APHONE1, AHEADOFFICE.APHONE2, AHEADOFFICE.APHONE3, AHEADOFFICE.APHONE4, AHEADOFFICE.APHONE5, AHEADOFFICE.ACONTACTNOTES, aHeadOffice.AACCOUNTNUMBER, aHeadOffice.aName AS aHeadOfficeName, aHeadOffice.aID AS aHeadOfficeID,  aHeadOffice.aRegionID, aRegion.aName AS aRegionName, aClientGroup.aName AS aClientGroupName, aPHYSICAL.aDeliveryAddress, aPHYSICAL.aCity, aPHYSICAL.aStateProv, aPHYSICAL.aCountry,  aPHYSICAL.aPostal, aPHYSICAL.AADDRESSTYPE,  aPHYSICAL.aLongitude, aPHYSICAL.aLatitude,  aHeadOffice.aContractID, aContract.aName AS aContractName, aHeadOffice.aContractExpires, aPHYSICAL.aCountryCode,  aPOSTAL.AADDRESSTYPE AS aPAddressType,  aPOSTAL.aDeliveryAddress AS aPDeliveryAddress,  aPOSTAL.aCity AS aPCity, aPOSTAL.aStateProv AS aPStateProv, aPOSTAL.aCountryCode AS aPCountryCode,  aPOSTAL.aCountry AS aPCountry, aPOSTAL.aPostal AS aPPostal, aHeadOffice.aCustom1, aHeadOffice.aCustom2,  aHeadOffice.aCustom3, aHeadOffice.aCustom4,  aHeadOffice.aCustom5, aHeadOffice.aCustom6,  aHeadOffice.aCustom7, aHeadOffice.aCustom8, aHeadOffice.aCustom9,  aHeadOffice.aCustom0,  aHeadOffice.aNotes FROM  AHEADOFFICE aHeadOffice  LEFT OUTER JOIN ACLIENTGROUP ON (aHeadOffice.ACLIENTGROUPID=ACLIENTGROUP.AID)  LEFT OUTER JOIN AADDRESS APHYSICAL ON (aHeadOffice.AID=APHYSICAL.AROOTOBJECTID)  LEFT OUTER JOIN AADDRESS APOSTAL ON (aHeadOffice.AID=APOSTAL.AROOTOBJECTID)  LEFT OUTER JOIN ACONTACT ON (aHeadOffice.AID=ACONTACT.AROOTOBJECTID)  LEFT OUTER JOIN ACONTACTPHONE ON (ACONTACT.AID=ACONTACTPHONE.ACONTACTID)  LEFT OUTER JOIN ACONTRACT ON (aHeadOffice.ACONTRACTID=ACONTRACT.AID)  LEFT OUTER JOIN AREGION ON (aHeadOffice.AREGIONID=AREGION.AID)  LEFT OUTER JOIN ACONTACTTITLE ON (ACONTACT.ACONTACTTITLEID=ACONTACTTITLE.AID) WHERE (aPHYSICAL.AADDRESSTYPE IS NULL OR aPHYSICAL.AADDRESSTYPE = 2) AND (aPOSTAL.AADDRESSTYPE IS NULL OR aPOSTAL.AADDRESSTYPE = 1) " + colCriteria +
                    " \r\n " 
                    +sortOrderCols;

                
                // For example, MaxRecords 50 turns "SELECT ~MAXRECS~ aHeadOffice.aID" into "SELECT
                // TOP 50 aHeadOffice.aID", while -1 removes the placeholder and returns all rows.
                if (Criteria.MaxRecords > 0)
                    SQL = SQL.Replace("~MAXRECS~", "TOP " + Criteria.MaxRecords.ToString());
                else
                    SQL = SQL.Replace("~MAXRECS~", "");

                command = DBUtil.DB.GetSqlStringCommandWrapper(SQL);
            }

            // The @TRUE boolean parameter is added after either branch has built its command, so
            // both query forms carry it.
            command.AddInParameter("@TRUE", DbType.Boolean, true);
            return command;
        }
		
		#endregion
    }
}
