/*
 * Loads a read-only collection of vendor summary rows, one VendorListInfo struct per vendor, for
 * grids and reports. Callers use the static factories: GetListByCriteria passes grid criteria XML,
 * GetListFromIDList and GetListForSingleItem pass explicit IDs, and GetEmptyList builds an empty
 * list without touching the database. Each factory that queries hands a private Criteria object to
 * CSLA's DataPortal.Fetch, which creates the list and calls DataPortal_Fetch. That method builds
 * one SQL statement, reads every row through a SafeDataReader and appends the structs to
 * InnerList. The static key and field properties describe the list's columns and point to
 * VendorListDetailed for the detailed report.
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
	/// Read-only list of basic information about all objects.
	/// This is a read-only list.
	/// </summary>
	[Serializable()]
    public class VendorList : ReadOnlyCollectionBase
	{
		#region  Business Properties and Methods 

		//declare members
		/// <summary>
		/// Support strongly typed collection
		/// </summary>
		/// <param name="Item">Index of item as an int</param>
        public VendorListInfo this[int Item]
		{
			// Items are stored boxed in the base collection, so this cast unboxes a copy of the
			// struct; changing the returned value never changes the row held in the list.
			get
			{
                return (VendorListInfo)List[Item];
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
                // Linear scan comparing each row's vendor ID with ItemID; the first match returns
                // the cell's display text, which DataPortal_Fetch fills from the aName column.
                foreach (VendorListInfo lItem in List)
				{
					if (lItem.mVendor.Value == ItemID)
						return lItem.mVendor.Display;
				}

				// No match, including on an empty list, returns a marker string such as Missing:
				// followed by the ID instead of null or an exception, so a non-null result does
				// not prove the vendor is in the list.
				return "Missing: " + ItemID.ToString();
			}
		}


        #endregion
        #region IEnumerable Support and indexer member
        /// <summary>
        /// True when any row has the same vendor ID as obj, through the typed Equals in the struct,
        /// so rows that differ only in name, address or other fields still count as contained.
        /// </summary>
        public bool Contains(VendorListInfo obj)
		{
			foreach (VendorListInfo lItem in List)
			{
				if (lItem.Equals(obj))//now a struct because of Serialization Deserialization issue
					return true;
			}

			return false;
		}
		#endregion
        #region Report Support
        /// <summary>
        /// Key for the summary report; DetailedReportKey below returns VendorListDetailed's key so
        /// callers can reach the detailed report from this class.
        /// </summary>
        public static string ReportKey
        {
            get
            {
                return "VendorList";
            }
        }

        public static string DetailedReportKey
        {
            get
            {

                return VendorListDetailed.ReportKey;
            }
        }

        #endregion
        #region Context Menu Support

        /// <summary>
        /// Tells menu code that every row refers to a Vendor root object.
        /// </summary>
        public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.Vendor;
            }
        }

        /// <summary>
        /// Instance property, unlike the other keys here, but it returns the same fixed locale key
        /// for every list.
        /// </summary>
        public string LocaleKey
        {
            get
            {
                return "Vendor.Label.List";
            }
        }

        #endregion
        #region List Column Support

        /// <summary>
        /// Return the record type for this list
        /// </summary>
        public static Type ListRecordType
        {
            get
            {
                // The row type whose public LT_ properties are the list's columns; IDField below
                // names one of them.
                return typeof(VendorListInfo);
            }
        }


        /// <summary>
        /// Name of the basic ID column in the List type record
        /// </summary>
        public static string IDField
        {
            get
            {
                // Matches the LT_Vendor_Label_ID property of VendorListInfo;
                // VendorListDetailed.IDField returns this same string, so changing it changes both
                // lists.
                return "LT_Vendor_Label_ID";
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
                return VendorList.IDField;
            }

        }

        /// <summary>
        /// One vendor row held as a serializable struct. DataPortal_Fetch writes every internal
        /// field and each public LT_ property returns one of them unchanged, so code outside the
        /// assembly can only read a row.
        /// </summary>
        [Serializable()]
        public struct VendorListInfo
        {

            /// <summary>
            /// Holds both the vendor ID and its name; equality, Contains and the Guid indexer all
            /// key off this cell's Value, and the indexer returns its Display.
            /// </summary>
            internal GridNameValueCellItem mVendor;					// LT_Vendor_Label_ID

            /// <summary>
            /// Filled by casting the 16-bit aVendorType column to VendorTypes.
            /// </summary>
            internal VendorTypes mVendorType;// LT_Vendor_Label_VendorType


            internal string mContact;		// LT_Vendor_Label_Contact


            internal string mEmail;			// LT_Vendor_Label_Email

            internal string mPhone1;		// LT_Vendor_Label_Phone1


            internal string mPhone2;		// LT_Vendor_Label_Phone2


            internal string mPhone3;		// LT_Vendor_Label_Phone3


            internal string mPhone4;		// LT_Vendor_Label_Phone4


            internal string mPhone5;		// LT_Vendor_Label_Phone5



            internal string mDeliveryAddress;			// LT_Address_Label_DeliveryAddress


            internal string mCity;			// LT_Address_Label_City


            internal string mStateProv;		// LT_Address_Label_StateProv


            internal string mCountry;		// LT_Address_Label_Country


            internal string mPostal;		// LT_Address_Label_Postal


            internal bool mActive;			// LT_Vendor_Label_Active


            internal string mAccountNumber;		// LT_Vendor_Label_AccountNumber

            internal string mWebAddress;	// LT_Vendor_Label_WebAddress


            /// <summary>
            /// Latitude and longitude are kept as text already formatted by Address helpers, not as
            /// the decimal read from the database.
            /// </summary>
            internal string mLatitude;		// LT_Address_Label_Latitude

            internal string mLongitude;		// LT_Address_Label_Longitude

            internal string mCountryCode;		// LT_Address_Label_CountryCode



            /// <summary>
            /// LT_Vendor_Label_ID and LT_O_Vendor return the same cell with the same SqlColumnName
            /// pair; the first is displayed as a button, the second is hidden.
            /// </summary>
            [SqlColumnName("aVendor.aName", "AVendor.AID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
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


            [Display(DisplayType.ListVendorTypes)]
            public VendorTypes LT_Vendor_Label_VendorType
            {
                get { return mVendorType; }
            }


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


            [Display(DisplayType.Text)]
            public string LT_Vendor_Label_AccountNumber
            {
                get { return mAccountNumber; }
            }


            [Display(DisplayType.Text)]
            public string LT_Address_Label_DeliveryAddress
            {
                get { return mDeliveryAddress; }
            }

            [Display(DisplayType.Text)]
            public string LT_Address_Label_City
            {
                get { return mCity; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_StateProv
            {
                get { return mStateProv; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_Country
            {
                get { return mCountry; }
            }
            [Display(DisplayType.Text)]
            public string LT_Address_Label_Postal
            {
                get { return mPostal; }
            }

            [Display(DisplayType.TrueFalse)]
            public bool LT_Vendor_Label_Active
            {
                get { return mActive; }
            }

            [Display(DisplayType.URL_Web)]
            public string LT_Vendor_Label_WebAddress
            {
                get { return mWebAddress; }
            }

            [Display(DisplayType.GeoCoordinate)]
            public string LT_Address_Label_Latitude
            {
                get { return mLatitude; }
            }

            [Display(DisplayType.GeoCoordinate)]
            public string LT_Address_Label_Longitude
            {
                get { return mLongitude; }
            }

            [Display(DisplayType.Text)]
            public string LT_Address_Label_CountryCode
            {
                get { return mCountryCode; }
            }


            #region IEquatable<VendorListInfo> Members

            /// <summary>
            /// Compares vendor IDs only. The struct does not declare IEquatable, so this overload
            /// is picked only where the argument is statically a VendorListInfo, as in Contains.
            /// </summary>
            public bool Equals(VendorListInfo obj)
            {
                return mVendor.Value.Equals(obj.mVendor.Value);
            }

            #endregion
        }

        #endregion

        #region GetList
        /// <summary>
        /// Non-public so lists come only from the factories below; the CSLA data portal also needs
        /// this parameterless constructor to create the object before DataPortal_Fetch fills it.
        /// </summary>
        protected VendorList()
        {
        }

        /// <summary>
        /// A non-null IDList sends DataPortal_Fetch down the ID path, where Filter is used only for
        /// sort order and MaxRecords is ignored.
        /// </summary>
        [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
        internal static VendorList Get(string Filter, int MaxRecords, List<Guid> IDList)
		{
            return (VendorList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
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
        public static VendorList GetListByCriteria(string xmlCriteria)
        {
            // A null ID list with -1 takes the criteria path with no TOP limit, so every matching
            // vendor is returned.
            return (VendorList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }



        public static VendorList GetListForSingleItem(Guid VendorID)
		{

            // Wraps the single ID in a one-item list, so the query gets one IN value.
            return GetListFromIDList(new List<Guid> { VendorID });

		}
        public static VendorList GetListFromIDList(List<Guid> IDList)
		{
			// An empty ID list returns a new empty list with no database call; otherwise the
			// criteria XML is an empty string and the IN clause alone selects the rows.
			if(IDList.Count == 0)
                return new VendorList();
			else
                return (VendorList)DataPortal.Fetch(new Criteria("", IDList, -1));
		}

        public static VendorList GetEmptyList()
		{
            // Built directly, without going through the data portal or the database.
            return new VendorList();
		}


        #endregion





        #region Data Access
        /// <summary>
        /// Serializable because DataPortal.Fetch may carry it to wherever data access runs. IDList
        /// picks the query shape, CriteriaXML supplies grid filter and sort, MaxRecords caps rows
        /// only when positive.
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

            // The parameter is named like the nested class; the cast targets this class's private
            // Criteria, which the data portal hands over as object.
            Criteria crit = (Criteria)Criteria;

            // Declared outside try so finally can close the reader even when ExecuteReader or a
            // row read throws.
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper SQL = null;
                // A non-null IDList means fetch exactly those vendors; null means build the filter
                // from CriteriaXML.
                if (crit.IDList != null)
                {
                    System.Text.StringBuilder sb = new System.Text.StringBuilder();

                    // Builds an IN clause of quoted, braced, upper-cased GUID strings; for two IDs
                    // a and b it gives AND (aVendor.aID in ('{A}','{B}')) with each ID in its
                    // 36-character hyphenated form.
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
                    // Removes the comma left after the last ID; this relies on at least one ID
                    // having been appended.
                    sb.Length -= 1;//knock off trailing comma
                    sb.Append(")) ");


                    // The left join keeps vendors with no address row, where AADDRESSTYPE is null,
                    // and otherwise only their type 2 address row. This path has no TOP
                    // placeholder and no column criteria; rows are limited by that condition and
                    // the IN clause, then ordered by the sort columns from CriteriaXML.
                    SQL = DBUtil.DB.GetSqlStringCommandWrapper("SELECT  aVendor.aID, " +
                        "aVendor.aName, " +
                        "aVendor.AACTIVE, " +
                        "aVendor.aWebAddress, " +
                        "aVendor.aVendorType,  " +
                        "aVendor.AACCOUNTNUMBER,  " +
                        "AVENDOR.ACONTACT, " +
                        "AVENDOR.AEMAIL, " +
                        "AVENDOR.APHONE1, " +
                        "AVENDOR.APHONE2, " +
                        "AVENDOR.APHONE3, " +
                        "AVENDOR.APHONE4, " +
                        "AVENDOR.APHONE5, " +
                        "AADDRESS.aDeliveryAddress, " +
                        "AADDRESS.aCity, " +
                        "AADDRESS.aStateProv, " +
                        "AADDRESS.aCountry, " +
                        "AADDRESS.aPostal, " +
                        "AADDRESS.AADDRESSTYPE, " +
                        "AADDRESS.aLongitude, " +
                        "AADDRESS.aLatitude, " +
                        "AADDRESS.aCountryCode " +
                        "FROM  " +
                        "AVENDOR  " +
                        "LEFT OUTER JOIN AADDRESS ON (AVENDOR.AID=AADDRESS.AROOTOBJECTID) " +
                        "WHERE  (AADDRESS.AADDRESSTYPE = 2 OR " +
                        "AADDRESS.AADDRESSTYPE IS NULL) " + sb.ToString() +
                        AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));

                }
                else
                {

                    // ~MAXRECS~ sits right after SELECT and is replaced below; column criteria and
                    // sort text each go on their own line after the address condition.
                    string sql = "SELECT ~MAXRECS~  aVendor.aID, " +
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
                        "AADDRESS.aDeliveryAddress, " +
                        "AADDRESS.aCity, " +
                        "AADDRESS.aStateProv, " +
                        "AADDRESS.aCountry, " +
                        "AADDRESS.aPostal, " +
                        "AADDRESS.AADDRESSTYPE, " +
                        "AADDRESS.aLongitude, " +
                        "AADDRESS.aLatitude, " +
                        "AADDRESS.aCountryCode " +
                        "FROM  " +
                        "AVENDOR  " +
                        "LEFT OUTER JOIN AADDRESS ON (AVENDOR.AID=AADDRESS.AROOTOBJECTID) " +
                        "WHERE  (AADDRESS.AADDRESSTYPE = 2 OR " +
                        "AADDRESS.AADDRESSTYPE IS NULL) \r\n" +
                        AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, false) + "\r\n" +
                        AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);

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
                // so vendors without an address row get blank address fields rather than errors.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(SQL));

                while (dr.Read())
                {
                    // Declared without new, so the compiler requires every field to be assigned
                    // below before the struct can be added; any new field needs its own line here.
                    VendorListInfo item;

                    // ID and name go into one cell so the indexer, Contains and the grid all work
                    // from it.
                    item.mVendor = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.Vendor);

                    item.mContact = dr.GetString("ACONTACT");
                    item.mEmail = dr.GetString("AEMAIL");
                    item.mPhone1 = dr.GetString("APHONE1");
                    item.mPhone2 = dr.GetString("APHONE2");
                    item.mPhone3 = dr.GetString("APHONE3");
                    item.mPhone4 = dr.GetString("APHONE4");
                    item.mPhone5 = dr.GetString("APHONE5");
                    item.mAccountNumber = dr.GetString("AACCOUNTNUMBER");
                    item.mDeliveryAddress = dr.GetString("aDeliveryAddress");
                    item.mCity = dr.GetString("aCity");
                    item.mStateProv = dr.GetString("aStateProv");
                    item.mCountry = dr.GetString("aCountry");
                    item.mPostal = dr.GetString("aPostal");
                    item.mActive = dr.GetBoolean("AACTIVE");
                    // The stored number is cast straight to VendorTypes with no range check, so a
                    // value with no matching member is kept as is.
                    item.mVendorType = (VendorTypes)dr.GetInt16("aVendorType");
                    item.mWebAddress = dr.GetString("aWebAddress");
                    // Read as decimals and turned into text by Address helpers before storing.
                    item.mLatitude = Address.LatitudeToString(dr.GetDecimal("aLatitude"));
                    item.mLongitude = Address.LongitudeToString(dr.GetDecimal("aLongitude"));
                    item.mCountryCode = dr.GetString("aCountryCode");

                    // InnerList is the base class's backing list; adding boxes the struct, and the
                    // indexers read it back through List.
                    this.InnerList.Add(item);

                }
            }
            finally
            {
                // dr stays null if ExecuteReader threw, so the check stops a second exception from
                // hiding the first.
                if (dr != null)
                    dr.Close();
            }

        }

        #endregion
    }
}
