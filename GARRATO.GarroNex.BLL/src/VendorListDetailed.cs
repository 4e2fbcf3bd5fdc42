/*
 * Loads a read-only collection of detailed vendor rows, one VendorListDetailedInfo struct each,
 * carrying what the summary list has plus contact notes, general notes, ten custom fields and a
 * second, postal address. It follows the same flow as VendorList: static factories build a private
 * Criteria, CSLA's DataPortal.Fetch creates the list and calls DataPortal_Fetch, which builds one
 * SQL statement, reads each row and appends it to InnerList. The query joins the address table
 * twice, as aPHYSICAL limited to type 2 and as aPOSTAL limited to type 1. Its report key is the
 * one VendorList.DetailedReportKey returns, and its ID column name comes from VendorList.
 */
using System;
using System.Collections.Generic;
using System.Text;
using GARRATO.Data;
using CSLA;
using CSLA.Data;
using System.Data;
using System.Reflection;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Read-only list of basic information about objects
	/// </summary>
	[Serializable()]
    public class VendorListDetailed : ReadOnlyCollectionBase
    {
        #region  Business Properties and Methods 

        //declare members
        /// <summary>
        /// Support strongly typed collection
        /// </summary>
        /// <param name="Item">Index of item as an int</param>
        public VendorListDetailedInfo this[int Item]
        {
            // Unboxes a copy of the stored struct; edits to the returned value never reach the
            // list.
            get
            {
                return (VendorListDetailedInfo)List[Item];
            }
        }

        /// <summary>
        /// Get the text of the item with the given ID
        /// </summary>
        /// <param name="ItemID"></param>
        public string this[Guid ItemID]
        {
            get
            {
                // Linear scan by vendor ID; the first match returns the name held in the cell's
                // Display.
                foreach (VendorListDetailedInfo lItem in List)
                {
                    if (lItem.mVendor.Value == ItemID)
                        return lItem.mVendor.Display;
                }

                // No match, including on an empty list, yields a Missing: marker string followed
                // by the ID rather than null or an exception.
                return "Missing: " + ItemID.ToString();
            }
        }


        #endregion
        #region IEnumerable Support and indexer member
        /// <summary>
        /// Matches by vendor ID only, through the typed Equals in the struct, so rows that differ
        /// elsewhere still count as contained.
        /// </summary>
        public bool Contains(VendorListDetailedInfo obj)
        {
            foreach (VendorListDetailedInfo lItem in List)
            {
                if (lItem.Equals(obj))//now a struct because of Serialization Deserialization issue
                    return true;
            }

            return false;
        }
        #endregion
        #region Report Support
        public static string ReportKey
        {
            get
            {
                // VendorList.DetailedReportKey returns this same value, so renaming it changes the
                // detailed report lookup from both lists.
                return "VendorListDetailed";
            }
        }
        #endregion
        #region List Column Support
        /// <summary>
        /// Name of the basic ID column in the List type record
        /// </summary>
        public static string IDField
        {
            get
            {
                // Delegates to VendorList, so both lists name their ID column LT_Vendor_Label_ID
                // and stay in step if that name changes.
                return VendorList.IDField;
            }

        }

        /// <summary>
        /// Name of the ID Column (there may be more than one) in the List type record that references ID in the detailed list
        /// </summary>
        public static string IDFieldDetailed
        {
            get
            {
                //same as basic
                return VendorListDetailed.IDField;
            }

        }

        /// <summary>
        /// One detailed vendor row as a serializable struct; DataPortal_Fetch writes every internal
        /// field and each public LT_ property returns one of them unchanged.
        /// </summary>
        [Serializable()]
        public struct VendorListDetailedInfo
        {

            /// <summary>
            /// Vendor ID and name in one cell; equality, Contains and the Guid indexer all use its
            /// Value.
            /// </summary>
            internal GridNameValueCellItem mVendor;				// LT_Vendor_Label_ID

            internal VendorTypes mVendorType;// LT_Vendor_Label_VendorType

            /// <summary>
            /// Address fields without a P prefix come from the aPHYSICAL join, the type 2 address
            /// row.
            /// </summary>
            internal string mDeliveryAddress;			// LT_Address_Label_DeliveryAddress


            internal string mCity;			// LT_Address_Label_City


            internal string mStateProv;		// LT_Address_Label_StateProv


            internal string mCountry;		// LT_Address_Label_Country


            internal string mPostal;		// LT_Address_Label_Postal

            internal bool mActive;			// LT_Vendor_Label_Active


            internal string mAccountNumber;		// LT_Vendor_Label_AccountNumber

            internal string mWebAddress;	// LT_Vendor_Label_WebAddress


            /// <summary>
            /// Already formatted text from the Address helpers, not the decimal stored in the
            /// database.
            /// </summary>
            internal string mLatitude;		// LT_Address_Label_Latitude

            internal string mLongitude;		// LT_Address_Label_Longitude

            internal string mCountryCode;		// LT_Address_Label_CountryCode




            /// <summary>
            /// P-prefixed fields hold the aPOSTAL join, the type 1 address row, read from the aP
            /// column aliases in the query.
            /// </summary>
            internal string mPDeliveryAddress;/* LT_Address_Label_PostalDeliveryAddress */

            internal string mPCity;/* LT_Address_Label_PostalCity */

            internal string mPStateProv;/* LT_Address_Label_PostalStateProv */

            internal string mPCountry;/* LT_Address_Label_PostalCountry */

            internal string mPPostal;/* LT_Address_Label_PostalPostal */



            /// <summary>
            /// The ten custom fields are read as strings from ACUSTOM1 through ACUSTOM9 and then
            /// ACUSTOM0; mCustom0 is declared and read last.
            /// </summary>
            internal string mCustom1;/* LT_Vendor_Label_Custom1 */

            internal string mCustom2;/* LT_Vendor_Label_Custom2 */

            internal string mCustom3;/* LT_Vendor_Label_Custom3 */

            internal string mCustom4;/* LT_Vendor_Label_Custom4 */

            internal string mCustom5;/* LT_Vendor_Label_Custom5 */

            internal string mCustom6;/* LT_Vendor_Label_Custom6 */

            internal string mCustom7;/* LT_Vendor_Label_Custom7 */

            internal string mCustom8;/* LT_Vendor_Label_Custom8 */

            internal string mCustom9;/* LT_Vendor_Label_Custom9 */

            internal string mCustom0;/* LT_Vendor_Label_Custom0 */
            /// <summary>
            /// Filled from the ANOTES column.
            /// </summary>
            internal string mNotes;/* LT_Vendor_Label_Notes */

            internal string mContact;		// LT_Vendor_Label_Contact



            internal string mEmail;			// LT_Vendor_Label_Email



            internal string mPhone1;		// LT_Vendor_Label_Phone1


            internal string mPhone2;		// LT_Vendor_Label_Phone2


            internal string mPhone3;		// LT_Vendor_Label_Phone3


            internal string mPhone4;		// LT_Vendor_Label_Phone4


            internal string mPhone5;		// LT_Vendor_Label_Phone5

            /// <summary>
            /// Filled from ACONTACTNOTES and shown as multi-line text by its property.
            /// </summary>
            internal string mContactNotes;		// LT_Vendor_Label_ContactNotes



            /* LT_Address_Label_PostalDeliveryAddress */
            public string LT_Address_Label_PostalDeliveryAddress
            {
                get { return mPDeliveryAddress; }
            }

            /* LT_Address_Label_PostalCity */
            public string LT_Address_Label_PostalCity
            {
                get { return mPCity; }
            }

            /* LT_Address_Label_PostalStateProv */
            public string LT_Address_Label_PostalStateProv
            {
                get { return mPStateProv; }
            }

            /* LT_Address_Label_PostalCountry */
            public string LT_Address_Label_PostalCountry
            {
                get { return mPCountry; }
            }

            /* LT_Address_Label_PostalPostal */
            public string LT_Address_Label_PostalPostal
            {
                get { return mPPostal; }
            }

            /* LT_Vendor_Label_Custom1 */
            public string LT_Vendor_Label_Custom1
            {
                get { return mCustom1; }
            }

            /* LT_Vendor_Label_Custom2 */
            public string LT_Vendor_Label_Custom2
            {
                get { return mCustom2; }
            }

            /* LT_Vendor_Label_Custom3 */
            public string LT_Vendor_Label_Custom3
            {
                get { return mCustom3; }
            }

            /* LT_Vendor_Label_Custom4 */
            public string LT_Vendor_Label_Custom4
            {
                get { return mCustom4; }
            }

            /* LT_Vendor_Label_Custom5 */
            public string LT_Vendor_Label_Custom5
            {
                get { return mCustom5; }
            }

            /* LT_Vendor_Label_Custom6 */
            public string LT_Vendor_Label_Custom6
            {
                get { return mCustom6; }
            }

            /* LT_Vendor_Label_Custom7 */
            public string LT_Vendor_Label_Custom7
            {
                get { return mCustom7; }
            }

            /* LT_Vendor_Label_Custom8 */
            public string LT_Vendor_Label_Custom8
            {
                get { return mCustom8; }
            }

            /* LT_Vendor_Label_Custom9 */
            public string LT_Vendor_Label_Custom9
            {
                get { return mCustom9; }
            }

            /* LT_Vendor_Label_Custom0 */
            public string LT_Vendor_Label_Custom0
            {
                get { return mCustom0; }
            }


            /// <summary>
            /// Unlike the ID properties, which give a table and column pair, this one names grid as
            /// its SqlColumnName; it returns the ANOTES text unchanged.
            /// </summary>
            [SqlColumnName("grid")]
            public string LT_Vendor_Label_Notes
            {
                get { return mNotes; }
            }



            /// <summary>
            /// LT_Vendor_Label_ID and LT_O_Vendor return the same cell with the same SqlColumnName
            /// pair; only LT_O_Vendor carries a Display attribute, marking it hidden.
            /// </summary>
            [SqlColumnName("aVendor.aName", "AVendor.AID")]
            public GridNameValueCellItem LT_Vendor_Label_ID
            {
                get { return mVendor; }
            }


            [SqlColumnName("aVendor.aName", "AVendor.AID")]
            [Display(DisplayType.Hidden, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_O_Vendor
            {
                get { return mVendor; }
            }


            /// <summary>
            /// Filled by casting the Int16 aVendorType column; no range check is made on the value.
            /// </summary>
            public VendorTypes LT_Vendor_Label_VendorType
            {
                get { return mVendorType; }
            }


            public string LT_Vendor_Label_AccountNumber
            {
                get { return mAccountNumber; }
            }


            public string LT_Address_Label_DeliveryAddress
            {
                get { return mDeliveryAddress; }
            }

            public string LT_Address_Label_City
            {
                get { return mCity; }
            }
            public string LT_Address_Label_StateProv
            {
                get { return mStateProv; }
            }
            public string LT_Address_Label_Country
            {
                get { return mCountry; }
            }
            public string LT_Address_Label_Postal
            {
                get { return mPostal; }
            }


            public bool LT_Vendor_Label_Active
            {
                get { return mActive; }
            }


            public string LT_Vendor_Label_WebAddress
            {
                get { return mWebAddress; }
            }


            /// <summary>
            /// Text produced by Address.LatitudeToString; a NULL column reaches it as zero through
            /// SafeDataReader.
            /// </summary>
            public string LT_Address_Label_Latitude
            {
                get { return mLatitude; }
            }

            public string LT_Address_Label_Longitude
            {
                get { return mLongitude; }
            }

            public string LT_Address_Label_CountryCode
            {
                get { return mCountryCode; }
            }


            #region IEquatable<VendorListDetailedInfo> Members

            /// <summary>
            /// Compares vendor IDs only. The struct does not declare IEquatable, so this overload
            /// applies only where the argument is statically a VendorListDetailedInfo, as in
            /// Contains; a call with an object argument goes to the value type's own Equals
            /// instead.
            /// </summary>
            public bool Equals(VendorListDetailedInfo obj)
            {
                return mVendor.Value.Equals(obj.mVendor.Value);
            }

            #endregion

            /// <summary>
            /// Contact, email and phone properties carry the same Display attributes as in the
            /// summary struct.
            /// </summary>
            [Display(DisplayType.Text)]
            public string LT_Vendor_Label_Contact
            {
                get { return mContact; }
            }

            [Display(DisplayType.URL_Email)]
            public string LT_Vendor_Label_Email
            {
                get { return mEmail; }
            }

            [Display(DisplayType.Text)]
            public string LT_Vendor_Label_Phone1
            {
                get { return mPhone1; }
            }

            [Display(DisplayType.Text)]
            public string LT_Vendor_Label_Phone2
            {
                get { return mPhone2; }
            }
            [Display(DisplayType.Text)]
            public string LT_Vendor_Label_Phone3
            {
                get { return mPhone3; }
            }
            [Display(DisplayType.Text)]
            public string LT_Vendor_Label_Phone4
            {
                get { return mPhone4; }
            }
            [Display(DisplayType.Text)]
            public string LT_Vendor_Label_Phone5
            {
                get { return mPhone5; }
            }


            [Display(DisplayType.MultiLineText)]
            public string LT_Vendor_Label_ContactNotes
            {
                get { return mContactNotes; }
            }
        }

        #endregion

        #region GetList
        /// <summary>
        /// Non-public so lists come only from the factories below; the CSLA data portal uses this
        /// parameterless constructor before calling DataPortal_Fetch.
        /// </summary>
        protected VendorListDetailed()
        {
        }

        /// <summary>
        /// A non-null IDList sends DataPortal_Fetch down the ID path, where Filter is used only for
        /// sort order and MaxRecords is ignored.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        internal static VendorListDetailed Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            return (VendorListDetailed)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }


        /// <summary>
        /// Return a Vendor list based on a Criteria structure
        /// that allows us to search for range, equal to, contains, etc
        /// in a list of columns we choose. 
        /// 
        /// Criteria for string columns starting with
        /// an equal sign indicate a search that
        /// should result in a match of the whole
        /// string.  Otherwise we always assume
        /// a starts with search.
        /// </summary>
        /// <param name="xmlCriteria"></param>
        /// <returns></returns>
        public static VendorListDetailed GetListByCriteria(string xmlCriteria)
        {
            // A null ID list with -1 takes the criteria path with no TOP limit.
            return (VendorListDetailed)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }



        public static VendorListDetailed GetListForSingleItem(Guid VendorID)
        {
            // A one-item list, so the IN clause gets a single value.
            return GetListFromIDList(new List<Guid> { VendorID });
        }
        public static VendorListDetailed GetListFromIDList(List<Guid> IDList)
        {
            // An empty ID list returns a new empty list with no database call; otherwise the
            // criteria XML is empty and the IN clause alone selects the rows.
            if (IDList.Count == 0)
                return new VendorListDetailed();
            else
                return (VendorListDetailed)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static VendorListDetailed GetEmptyList()
        {
           // Built directly, without the data portal or a query.
           return new VendorListDetailed();
        }


        #endregion





        #region Data Access
        /// <summary>
        /// Serializable so DataPortal.Fetch can carry it to wherever data access runs; IDList picks
        /// the query shape, CriteriaXML supplies filter and sort, MaxRecords caps rows only when
        /// positive.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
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
        /// Fill this object's values from the database.
        /// </summary>	
        protected override void DataPortal_Fetch(object Criteria)
        {

            // Casts to this class's own private Criteria, which the data portal passes as object.
            Criteria crit = (Criteria)Criteria;

            // Declared outside try so finally can close the reader whichever step throws.
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper SQL = null;
                // Non-null IDList fetches exactly those vendors; null builds the filter from
                // CriteriaXML.
                if (crit.IDList != null)
                {
                    System.Text.StringBuilder sb = new System.Text.StringBuilder();

                    // Builds an IN clause of quoted, braced, upper-cased GUID strings, for two IDs
                    // a and b giving AND (aVendor.aID in ('{A}','{B}')).
                    sb.Append(" AND (aVendor.aID in (");
                    //IN values
                    foreach (Guid _id in crit.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(_id.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    // Removes the comma after the last ID; this relies on at least one ID having
                    // been appended.
                    sb.Length -= 1;//knock off trailing comma
                    sb.Append(")) ");


                    // Two left joins on the same address table yield every physical and postal row
                    // pair per vendor; the WHERE keeps pairs where aPHYSICAL is type 2 or absent
                    // and aPOSTAL is type 1 or absent. A vendor with one address of each type
                    // gives one row, and one with no address gives a single all-null pair that
                    // passes. Postal columns are aliased with an aP prefix so they do not clash
                    // with the physical ones.
                    SQL = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aVendor.aID, " +
                        "aVendor.aName, " +
                        "aVendor.AACTIVE, " +
                        "aVendor.aWebAddress, " +
                        "aVendor.aVendorType, " +
                        "aVendor.AACCOUNTNUMBER,  " +
                        "AVENDOR.ACONTACT, " +
                        "AVENDOR.AEMAIL, " +
                        "AVENDOR.APHONE1, " +
                        "AVENDOR.APHONE2, " +
                        "AVENDOR.APHONE3, " +
                        "AVENDOR.APHONE4, " +
                        "AVENDOR.APHONE5, " +
                        "AVENDOR.ACONTACTNOTES, " +
                        "AVENDOR.ANOTES,  " +
                        "AVENDOR.ACUSTOM1, " +
                        "AVENDOR.ACUSTOM2,  " +
                        "AVENDOR.ACUSTOM3, " +
                        "AVENDOR.ACUSTOM4,  " +
                        "AVENDOR.ACUSTOM5, " +
                        "AVENDOR.ACUSTOM6,  " +
                        "AVENDOR.ACUSTOM7, " +
                        "AVENDOR.ACUSTOM8, " +
                        "AVENDOR.ACUSTOM9,  " +
                        "AVENDOR.ACUSTOM0,  " +
                        "aPHYSICAL.aDeliveryAddress, " +
                        "aPHYSICAL.aCity, " +
                        "aPHYSICAL.aStateProv, " +
                        "aPHYSICAL.aCountry,  " +
                        "aPHYSICAL.aPostal, " +
                        "aPHYSICAL.AADDRESSTYPE,  " +
                        "aPHYSICAL.aLongitude, " +
                        "aPHYSICAL.aLatitude, " +
                        "aPHYSICAL.aCountryCode,  " +
                        "aPOSTAL.AADDRESSTYPE AS aPAddressType,  " +
                        "aPOSTAL.aDeliveryAddress AS aPDeliveryAddress,  " +
                        "aPOSTAL.aCity AS aPCity, " +
                        "aPOSTAL.aStateProv AS aPStateProv, " +
                        "aPOSTAL.aCountryCode AS aPCountryCode,  " +
                        "aPOSTAL.aCountry AS aPCountry, " +
                        "aPOSTAL.aPostal AS aPPostal " +
                        "FROM  AVENDOR  " +
                        "LEFT OUTER JOIN AADDRESS aPHYSICAL ON (AVENDOR.AID=aPHYSICAL.AROOTOBJECTID)  " +
                        "LEFT OUTER JOIN AADDRESS aPOSTAL ON (AVENDOR.AID=aPOSTAL.AROOTOBJECTID) " +
                        "WHERE  (aPHYSICAL.AADDRESSTYPE IS NULL OR " +
                        "aPHYSICAL.AADDRESSTYPE = 2) AND " +
                        "(aPOSTAL.AADDRESSTYPE IS NULL OR " +
                        "aPOSTAL.AADDRESSTYPE = 1) " + sb.ToString() +
                        AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML).Replace("AADDRESS", "aPHYSICAL"));

                }
                else
                {

                    // Same columns and joins as the ID path, but with the ~MAXRECS~ placeholder
                    // after SELECT and the column criteria from CriteriaXML on its own line; only
                    // the sort text gets the AADDRESS to aPHYSICAL rewrite.
                    string sql = "SELECT ~MAXRECS~ aVendor.aID, " +
                        "aVendor.aName, " +
                        "aVendor.AACTIVE, " +
                        "aVendor.aWebAddress, " +
                        "aVendor.aVendorType, " +
                        "aVendor.AACCOUNTNUMBER,  " +
                        "AVENDOR.ACONTACT, " +
                        "AVENDOR.AEMAIL, " +
                        "AVENDOR.APHONE1, " +
                        "AVENDOR.APHONE2, " +
                        "AVENDOR.APHONE3, " +
                        "AVENDOR.APHONE4, " +
                        "AVENDOR.APHONE5, " +
                        "AVENDOR.ACONTACTNOTES, " +
                        "AVENDOR.ANOTES,  " +
                        "AVENDOR.ACUSTOM1, " +
                        "AVENDOR.ACUSTOM2,  " +
                        "AVENDOR.ACUSTOM3, " +
                        "AVENDOR.ACUSTOM4,  " +
                        "AVENDOR.ACUSTOM5, " +
                        "AVENDOR.ACUSTOM6,  " +
                        "AVENDOR.ACUSTOM7, " +
                        "AVENDOR.ACUSTOM8, " +
                        "AVENDOR.ACUSTOM9,  " +
                        "AVENDOR.ACUSTOM0,  " +
                        "aPHYSICAL.aDeliveryAddress, " +
                        "aPHYSICAL.aCity, " +
                        "aPHYSICAL.aStateProv, " +
                        "aPHYSICAL.aCountry,  " +
                        "aPHYSICAL.aPostal, " +
                        "aPHYSICAL.AADDRESSTYPE,  " +
                        "aPHYSICAL.aLongitude, " +
                        "aPHYSICAL.aLatitude, " +
                        "aPHYSICAL.aCountryCode,  " +
                        "aPOSTAL.AADDRESSTYPE AS aPAddressType,  " +
                        "aPOSTAL.aDeliveryAddress AS aPDeliveryAddress,  " +
                        "aPOSTAL.aCity AS aPCity, " +
                        "aPOSTAL.aStateProv AS aPStateProv, " +
                        "aPOSTAL.aCountryCode AS aPCountryCode,  " +
                        "aPOSTAL.aCountry AS aPCountry, " +
                        "aPOSTAL.aPostal AS aPPostal " +
                        "FROM  AVENDOR  " +
                        "LEFT OUTER JOIN AADDRESS aPHYSICAL ON (AVENDOR.AID=aPHYSICAL.AROOTOBJECTID)  " +
                        "LEFT OUTER JOIN AADDRESS aPOSTAL ON (AVENDOR.AID=aPOSTAL.AROOTOBJECTID) " +
                        "WHERE  (aPHYSICAL.AADDRESSTYPE IS NULL OR " +
                        "aPHYSICAL.AADDRESSTYPE = 2) AND " +
                        "(aPOSTAL.AADDRESSTYPE IS NULL OR " +
                        "aPOSTAL.AADDRESSTYPE = 1) \r\n" +
                        AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + "\r\n" +
                        AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML).Replace("AADDRESS", "aPHYSICAL");

                    if (crit.MaxRecords > 0)
                    {
                        // For MaxRecords 25 the statement begins SELECT TOP 25 aVendor.aID.
                        sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    }
                    else
                    {
                        // Zero or negative, such as the -1 from the public factories, removes the
                        // placeholder so every matching row comes back.
                        sql = sql.Replace("~MAXRECS~", "");
                    }

                    SQL = DBUtil.DB.GetSqlStringCommandWrapper(sql);

                }


                SQL.AddInParameter("@aTrue", DbType.Boolean, true);
                // In CSLA, SafeDataReader returns empty strings and zero values for NULL columns,
                // so a missing physical or postal address reads as blank fields.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(SQL));

                while (dr.Read())
                {
                    // Declared without new, so every field must be assigned below before the add
                    // compiles; a new field needs its own line here.
                    VendorListDetailedInfo item;

                    // ID and name go into one cell used by the indexer, Contains and the grid.
                    item.mVendor = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.Vendor);

                    item.mContact = dr.GetString("ACONTACT");
                    item.mEmail = dr.GetString("AEMAIL");
                    item.mPhone1 = dr.GetString("APHONE1");
                    item.mPhone2 = dr.GetString("APHONE2");
                    item.mPhone3 = dr.GetString("APHONE3");
                    item.mPhone4 = dr.GetString("APHONE4");
                    item.mPhone5 = dr.GetString("APHONE5");
                    item.mContactNotes = dr.GetString("ACONTACTNOTES");
                    item.mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                    // Unaliased address column names resolve to the aPHYSICAL values.
                    item.mDeliveryAddress = dr.GetString("aDeliveryAddress");
                    item.mCity = dr.GetString("aCity");
                    item.mStateProv = dr.GetString("aStateProv");
                    item.mCountry = dr.GetString("aCountry");
                    item.mPostal = dr.GetString("aPostal");
                    item.mActive = dr.GetBoolean("AACTIVE");
                    item.mVendorType = (VendorTypes)dr.GetInt16("aVendorType");
                    item.mWebAddress = dr.GetString("aWebAddress");
                    item.mLatitude = Address.LatitudeToString(dr.GetDecimal("aLatitude"));
                    item.mLongitude = Address.LongitudeToString(dr.GetDecimal("aLongitude"));
                    item.mCountryCode = dr.GetString("aCountryCode");

                    // Read by their aP aliases; reading aDeliveryAddress or aCity here would
                    // return the physical address instead of the postal one.
                    item.mPDeliveryAddress = dr.GetString("aPDeliveryAddress");
                    item.mPCity = dr.GetString("aPCity");
                    item.mPStateProv = dr.GetString("aPStateProv");
                    item.mPCountry = dr.GetString("aPCountry");
                    item.mPPostal = dr.GetString("aPPostal");

                    // Column names are matched here in mixed case, such as aCustom1 for ACUSTOM1
                    // in the query.
                    item.mCustom1 = dr.GetString("aCustom1");
                    item.mCustom2 = dr.GetString("aCustom2");
                    item.mCustom3 = dr.GetString("aCustom3");
                    item.mCustom4 = dr.GetString("aCustom4");
                    item.mCustom5 = dr.GetString("aCustom5");
                    item.mCustom6 = dr.GetString("aCustom6");
                    item.mCustom7 = dr.GetString("aCustom7");
                    item.mCustom8 = dr.GetString("aCustom8");
                    item.mCustom9 = dr.GetString("aCustom9");
                    item.mCustom0 = dr.GetString("aCustom0");
                    item.mNotes = dr.GetString("ANOTES");

                    // Added to the base class's InnerList, boxing the struct; the indexers read it
                    // back through List.
                    this.InnerList.Add(item);

                }
            }
            finally
            {
                // dr stays null if ExecuteReader threw, so the check keeps finally from raising a
                // second exception over the first.
                if (dr != null)
                    dr.Close();
            }

        }

        #endregion
    }
}
