using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;
using System.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// ReadOnly list of PartPickList
	/// </summary>
	[Serializable()]
    public class PartPickList : ReadOnlyCollectionBase
    {

		#region Business Methods

		/// <summary>
		/// Single PartPickList info
		/// </summary>
		[Serializable()]
		public struct PartPickListInfo
		{
			///<summary>Part ID</summary>
			internal Guid mID;
			///<summary>Part name</summary>
			internal string mName;
			///<summary>Part number</summary>
			internal string mPartNumber;
			///<summary>Part assembly ID</summary>
			internal Guid mPartAssemblyID;
			///<summary>Active flag</summary>
			internal bool mActive;
			///<summary>Part category ID</summary>
			internal Guid mPartCategoryID;
			///<summary>UPC</summary>
			internal string mUPC;
			///<summary>Alert text</summary>
			internal string mAlert;
			///<summary>Track serial number flag</summary>
			internal bool mTrackSerialNumber;
			///<summary>Retail price</summary>
			internal decimal mRetail;
			///<summary>Part assembly name</summary>
			internal string mPartAssembly;
			///<summary>Part category name</summary>
			internal string mPartCategory;
			///<summary>Manufacturer name</summary>
			internal string mPartManufacturer;
			///<summary>Cost</summary>
			internal decimal mCost;
			///<summary>Manufacturer number</summary>
			internal string mPartManufacturerNumber;
			///<summary>Wholesaler number</summary>
			internal string mPartWholesalerNumber;
			///<summary>Alternative wholesaler number</summary>
			internal string mPartAlternativeWholesalerNumber;
			///<summary>Wholesaler ID</summary>
			internal Guid mWholeSalerID;
			///<summary>Alternative wholesaler ID</summary>
			internal Guid mAlternativeWholeSalerID;

			///<summary>Part ID</summary>
			public Guid ID { get { return mID; } }
			///<summary>Part name</summary>
			public string Name { get { return mName; } }
			///<summary>Part number</summary>
			public string PartNumber { get { return mPartNumber; } }
			///<summary>UPC</summary>
			public string UPC { get { return mUPC; } }
			///<summary>Alert text</summary>
			public string Alert { get { return mAlert; } }
			///<summary>Part assembly ID</summary>
			public Guid PartAssemblyID { get { return mPartAssemblyID; } }
			///<summary>Part category ID</summary>
			public Guid PartCategoryID { get { return mPartCategoryID; } }
			///<summary>Active flag</summary>
			public bool Active { get { return mActive; } }
			///<summary>Track serial number flag</summary>
			public bool TrackSerialNumber { get { return mTrackSerialNumber; } }
			///<summary>Retail price</summary>
			public decimal Retail { get { return mRetail; } }
			///<summary>Part assembly name</summary>
			public string PartAssembly { get { return mPartAssembly; } }
			///<summary>Part category name</summary>
			public string PartCategory { get { return mPartCategory; } }
			///<summary>Manufacturer name</summary>
			public string PartManufacturer { get { return mPartManufacturer; } }
			///<summary>Cost</summary>
			public decimal Cost { get { return mCost; } }
			///<summary>Manufacturer number</summary>
			public string PartManufacturerNumber { get { return mPartManufacturerNumber; } }
			///<summary>Wholesaler number</summary>
			public string PartWholesalerNumber { get { return mPartWholesalerNumber; } }
			///<summary>Alternative wholesaler number</summary>
			public string PartAlternativeWholesalerNumber { get { return mPartAlternativeWholesalerNumber; } }
			///<summary>Wholesaler ID</summary>
			public Guid WholeSalerID { get { return mWholeSalerID; } }
			///<summary>Alternative wholesaler ID</summary>
			public Guid AlternativeWholeSalerID { get { return mAlternativeWholeSalerID; } }

            /// <summary>FORMATTED DISPLAY NAME OF PART</summary>
            public string DisplayName(PartDisplayFormats Format)
            {
                return Part.PartDisplayFormatter(mName, mPartNumber, mUPC, mPartManufacturer, mPartCategory, mPartAssembly, Format);
            }
			/// <summary>
			/// Return true if the item equals this item
			/// </summary>
			/// <param name="obj">PartPickListInfo to compare</param>
			/// <returns>True if equals this</returns>
			public bool Equals(PartPickListInfo obj)
			{
				return mID.Equals(obj.mID);
			}

		}

		/// <summary>
		/// Get PartPickListInfo for item at the given index
		/// </summary>
		/// <param name="Item">Index of item</param>
		/// <returns>PartPickListInfo for item</returns>
		public PartPickListInfo this[int Item]
		{
			get { return ((PartPickListInfo)List[Item]); }
		}

		/// <summary>
		/// Get PartPickListInfo for item with the given ID
		/// </summary>
		/// <param name="ItemID">ID of item</param>
		/// <returns>PartPickListInfo for item</returns>
		public PartPickListInfo this[Guid ItemID]
		{
			get
			{
                foreach (PartPickListInfo item in List)
                    if (item.mID == ItemID) return item;
				throw new ArgumentException("PartPickList: ID not found:\r\n" + ItemID.ToString());
			}
		}

		#region Methods

        /// <summary>
		/// Test for existance of an item in the collection
		/// </summary>
		/// <param name="obj">The item to check</param>
		/// <returns>True if it exists</returns>
		public bool Contains(PartPickListInfo obj)
		{
            foreach (PartPickListInfo item in List)
            {
                if (item.Equals(obj))
                    return true;
            }
            return false;
		}

		/// <summary>
		/// Test for existance of an item in the collection
		/// </summary>
		/// <param name="ID">The item ID to test</param>
		/// <returns>True if it exists</returns>
		public bool Contains(Guid ID)
		{
			foreach (PartPickListInfo item in List)
			{
                if (item.ID.Equals(ID)) return true;
                
			}
			return false;
		}

        public static PartPickList GetAllParts()
        {
            Criteria criteria = new Criteria(Guid.Empty, Guid.Empty, null, ""); return (PartPickList)DataPortal.Fetch(criteria);
        }
        public static PartPickList GetOnePart(System.Guid PartID)
        {
            Criteria criteria = new Criteria(PartID, Guid.Empty, null, ""); return (PartPickList)DataPortal.Fetch(criteria);
        }

        public static PartPickList GetAllPartsForVendor(Guid VendorID)
        {
            Criteria criteria = new Criteria(Guid.Empty, VendorID, null, ""); return (PartPickList)DataPortal.Fetch(criteria);
        }
        public static PartPickList GetListFromIDList(List<System.Guid> IDList)
        {
            if (IDList.Count == 0)
                return new PartPickList();//empty return already
            Criteria criteria = new Criteria(Guid.Empty, Guid.Empty, IDList, ""); return (PartPickList)DataPortal.Fetch(criteria);
        }

        public static PartPickList GetAllParts(String searchTerm)
        {
            Criteria criteria = new Criteria(Guid.Empty, Guid.Empty, null, searchTerm); return (PartPickList)DataPortal.Fetch(criteria);
        }
        public static List<String> DuplicatePartNumberCheck()
        {
            PartPickList list = PartPickList.GetAllParts();
            return list.DuplicatePartNumbers;
        }
        public List<string> DuplicatePartNumbers
        {
            get
            {
                List<String> DupList = new List<string>();
                List<String> DupCheckList = new List<string>();
                foreach (PartPickListInfo item in List)
                {
                    if (DupCheckList.Contains(item.PartNumber))
                        DupList.Add(item.PartNumber);
                    else
                        DupCheckList.Add(item.PartNumber);
                }
                return DupList;
            }
        }



		#endregion

		#endregion

		#region Factory Methods

		#region Constructor

		///<summary>Private constructor.</summary>
		protected PartPickList() { }

		#endregion

		#region Criteria

		[Serializable()]
		private class Criteria
		{
            public Guid VendorID;
            public Guid PartID;
            public List<System.Guid> IDList;
            //for just getting the whole list, search term should be empty string
            public string SearchTerm;

            /// <summary>
            /// Create a new Criteria
            /// </summary>
            /// <param name="_PartID">Pass empty guid to skip</param>
            /// <param name="_VendorID">Pass empty guid to skip</param>
            /// <param name="_IDList">Mutually exclusive, choose one</param>
            /// <param name="_searchTerm">Pass empty string to skip</param>
            public Criteria(Guid _PartID, Guid _VendorID, List<System.Guid> _IDList, string _searchTerm)
            {
                VendorID = _VendorID;
                PartID = _PartID;
                IDList = _IDList;
                SearchTerm = _searchTerm;
            }

		}
		#endregion

		#region Data Access Portal

        private const string PartListSQL =
            "SELECT aPart.aID, aPart.aName, aPart.aPartNumber,  aPart.aPartAssemblyID, aPart.aPartCategoryID,  " +
            "aPart.aUPC, aPart.AALERT, aPart.aTrackSerialNumber,  aPart.AACTIVE, aPart.aRetail,  " +
            "aPart.aCost, aPart.aManufacturerNumber,  aPart.aWholesalerNumber, aPart.AALTERNATIVEWHOLESALERNUMBER, " +
            "aPart.aWholesalerID, aPart.AALTERNATIVEWHOLESALERID,  aVendor.aName AS aMANUFACTURERNAME,  " +
            "aPartCategory.aName AS aPARTCATEGORYNAME,  aPartAssembly.aName AS aPARTASSEMBLYNAME " +
            "FROM aPart LEFT OUTER JOIN aPartAssembly ON aPart.aPartAssemblyID = aPartAssembly.aID " +
            "LEFT OUTER JOIN aPartCategory ON aPart.aPartCategoryID = aPartCategory.aID " +
            "LEFT OUTER JOIN aVendor ON aPart.aManufacturerID = aVendor.aID";

		/// <summary>
		/// Called when retrieving from the database
		/// </summary>
		/// <param name="Criteria"></param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                if (null != crit.IDList)//override
                {
                    //id list - not part or vendor, just cycle the whole set
                    StringBuilder sb = new StringBuilder();
                    sb.Append(" WHERE (APART.aID in (");
                    foreach (System.Guid item in crit.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(item.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    sb.Length = sb.Length - 1;//trim off that ending comma
                    sb.Append(")) ");
                    dr = DBUtil.GetReaderFromSQLString(PartListSQL + " " + sb);
                }
                else if (crit.VendorID != Guid.Empty)
                {
                    dr = DBUtil.GetReaderFromSQLString(PartListSQL + " WHERE aPart.aWholesalerID=@ID OR aPart.AALTERNATIVEWHOLESALERID = @ID", crit.VendorID);
                }
                else if (crit.PartID != Guid.Empty)
                {
                    dr = DBUtil.GetReaderFromSQLString(PartListSQL + " WHERE aPart.aID=@ID", crit.PartID);
                }
                else//all parts
                {
                    String SQL = string.Empty;
                    //search term
                    if (!String.IsNullOrEmpty(crit.SearchTerm))
                    {
                        string term = crit.SearchTerm.Replace("'", "''").ToLowerInvariant();
                        //the order here is important as controls how sort is displayed
                        SQL = " WHERE (LOWER(aPart.aName) LIKE '%" + term + "%')" +
                                " OR (LOWER(aPart.aPartNumber) LIKE '%" + term + "%')" +
                                " OR (LOWER(aVendor.aName) LIKE '%" + term + "%')" +
                                " OR (LOWER(aPartCategory.aName) LIKE '%" + term + "%')" +
                                " OR (LOWER(aPart.aUPC) LIKE '%" + term + "%')";
                    }
                    dr = DBUtil.GetReaderFromSQLString(PartListSQL + SQL);
                }


                while (dr.Read())
                {
                    PartPickListInfo a = new PartPickListInfo();

                    a.mID = dr.GetGuid("aID");
                    a.mName = dr.GetString("aName");
                    a.mPartNumber = dr.GetString("aPartNumber");
                    a.mActive = dr.GetBoolean("AACTIVE");
                    a.mAlert = dr.GetString("AALERT");
                    a.mPartAssemblyID = dr.GetGuid("aPartAssemblyID");
                    a.mPartCategoryID = dr.GetGuid("aPartCategoryID");
                    a.mRetail = dr.GetDecimal("aRetail");
                    a.mTrackSerialNumber = dr.GetBoolean("aTrackSerialNumber");
                    a.mUPC = dr.GetString("aUPC");
                    a.mPartAssembly = dr.GetString("aPARTASSEMBLYNAME");
                    a.mPartCategory = dr.GetString("aPARTCATEGORYNAME");
                    a.mPartManufacturer = dr.GetString("aMANUFACTURERNAME");
                    a.mCost = dr.GetDecimal("aCost");
                    a.mPartManufacturerNumber = dr.GetString("aManufacturerNumber");
                    a.mPartWholesalerNumber = dr.GetString("aWholesalerNumber");
                    a.mPartAlternativeWholesalerNumber = dr.GetString("AALTERNATIVEWHOLESALERNUMBER");
                    a.mWholeSalerID = dr.GetGuid("aWholesalerID");
                    a.mAlternativeWholeSalerID = dr.GetGuid("AALTERNATIVEWHOLESALERID");
                    InnerList.Add(a);

                }
            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }

		#endregion

		#endregion

	}
}
