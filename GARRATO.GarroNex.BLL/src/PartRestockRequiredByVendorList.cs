/*
 * Builds a read-only list of a single wholesaler's parts whose warehouse stock is below its
 * minimum level. GetList wraps the wholesaler ID in a Criteria and sends it through
 * DataPortal.Fetch, which reaches DataPortal_Fetch. That method runs one SQL query and adds one
 * info struct per returned row to InnerList. The shortfall is computed in SQL as minimum minus (on
 * hand plus on order), and only rows with a positive minimum and a positive shortfall are
 * returned. GetEmptyList makes a list without any database call.
 */
using System;
using System.Collections.Generic;
using System.Text;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
    /// ReadOnly list of PartRestockRequiredByVendor
	/// </summary>
	[Serializable()]
	public class PartRestockRequiredByVendorList : ReadOnlyCollectionBase
	{

		#region Business Methods

		/// <summary>
		/// Single PartRestockRequiredByVendor info
		/// </summary>
		[Serializable()]
		public struct PartRestockRequiredByVendorListInfo
		{
			///<summary>Part ID</summary>
			internal Guid mPartID;
			///<summary>Formatted part name</summary>
			internal string mPartName;
			///<summary>Warehouse ID</summary>
			internal Guid mPartWarehouseID;
			///<summary>Warehouse name</summary>
			internal string mPartWarehouseName;
			///<summary>Minimum stock level</summary>
			internal decimal mMinStockLevel;
			///<summary>Quantity on hand</summary>
			internal decimal mQuantityOnHand;
			///<summary>Quantity on order</summary>
			internal decimal mQuantityOnOrder;
			///<summary>Calculated required quantity</summary>
			internal decimal mQuantityRequired;
			///<summary>COST OF PART</summary>
            internal decimal mPartCost;

			///<summary>Part ID</summary>
			public Guid PartID { get { return mPartID; } }
			///<summary>Formatted part name</summary>
			[SqlColumnName("aPart.aName")]
			public string LT_O_Part { get { return mPartName; } }
			///<summary>Warehouse ID</summary>
			public Guid PartWarehouseID { get { return mPartWarehouseID; } }
			///<summary>Warehouse name</summary>
			public string LT_O_PartWarehouse { get { return mPartWarehouseName; } }
			///<summary>Minimum stock level</summary>
			public decimal LT_PartByWarehouseInventory_Label_MinStockLevel { get { return mMinStockLevel; } }
			///<summary>Quantity on hand</summary>
			public decimal LT_PartByWarehouseInventory_Label_QuantityOnHand { get { return mQuantityOnHand; } }
			///<summary>Quantity on order</summary>
			public decimal LT_PartByWarehouseInventory_Label_QuantityOnOrder { get { return mQuantityOnOrder; } }
            ///<summary>Required quantity</summary>
            public decimal REQUIRED { get { return mQuantityRequired; } }
            ///<summary>Cost of part</summary>
            public decimal PartCost { get { return mPartCost; } }
		}

		/// <summary>
		/// Get PartRestockRequiredByVendorListInfo for item at the given index
		/// </summary>
		/// <param name="Item">Index of item</param>
		/// <returns>PartRestockRequiredByVendorListInfo for item</returns>
		public PartRestockRequiredByVendorListInfo this[int Item]
		{
			// Unboxes the stored struct, so the caller gets its own copy; an index outside the
			// list throws from the underlying list.
			get { return ((PartRestockRequiredByVendorListInfo)List[Item]); }
		}

		#region Methods

		
		#endregion

		#endregion

		#region Factory Methods

        public static PartRestockRequiredByVendorList GetList(Guid WholesalerID)
        {
            // The returned list may hold zero items when nothing for this wholesaler is below its
            // minimum.
            Criteria criteria = new Criteria(WholesalerID); return (PartRestockRequiredByVendorList)DataPortal.Fetch(criteria);
        }

		//empty SL ready to be added to
        public static PartRestockRequiredByVendorList GetEmptyList()
        {
            // Skips the data portal, so the new list starts with zero items.
            return new PartRestockRequiredByVendorList();
        }

		#region Constructor

		///<summary>Private constructor.</summary>
        protected PartRestockRequiredByVendorList() { }

		#endregion

		#region Criteria

		/// <summary>
		/// Criteria is the object handed to DataPortal.Fetch and cast back in DataPortal_Fetch, so
		/// the two must stay the same private type.
		/// </summary>
		[Serializable()]
		private class Criteria
		{
            public Guid WholesalerID;
            public Criteria(Guid _WholesalerID)
            {
                WholesalerID = _WholesalerID;
            }
		}
		#endregion

		#region Data Access Portal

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
                // Only the primary wholesaler column is matched, not an alternative one. Example:
                // minimum 10, on hand 4, on order 3 gives required 3 and the row is kept; on hand
                // 6, on order 5 gives -1 and it is dropped. The name lookups use LEFT OUTER JOIN,
                // so a missing category, assembly, manufacturer or warehouse does not drop the
                // row.
                dr = DBUtil.GetReaderFromSQLString(
"SELECT aPartByWarehouseInventory.aMinStockLevel,  aPart.aName AS aPARTNAME, aPart.aPartNumber,aPart.aID AS aPARTID, aPart.aUPC, aPart.aCost,  " +
"aPartManufacturers.aName AS aPartManufacturerName,  aPartCategory.aName AS aPartCategoryName,  aPartAssembly.aName AS aPartAssemblyName, " +
"aVendor.aName AS aWHOLESALERNAME, aPartWarehouse.aID AS aWAREHOUSEID, aPartWarehouse.aName AS aWAREHOUSENAME, " +
"aPartByWarehouseInventory.aQuantityOnHand,  aPartByWarehouseInventory.aQuantityOnOrder,  " +
"aPartByWarehouseInventory.aMinStockLevel - (aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder) AS aREQUIRED, " +
"aPart.aWholesalerID FROM  APARTBYWAREHOUSEINVENTORY  " +
"LEFT OUTER JOIN APART ON (APARTBYWAREHOUSEINVENTORY.APARTID=APART.AID)  " +
"LEFT OUTER JOIN AVENDOR ON (APART.AWHOLESALERID=AVENDOR.AID)  " +
"LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID)  " +
"LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID)  " +
"LEFT OUTER JOIN AVENDOR aPartManufacturers ON (APART.AMANUFACTURERID=aPartManufacturers.AID)  " +
"LEFT OUTER JOIN APARTWAREHOUSE ON (APARTBYWAREHOUSEINVENTORY.APARTWAREHOUSEID=APARTWAREHOUSE.AID) " +
"WHERE (aPart.aWholesalerID = @ID) AND (aPartByWarehouseInventory.aMinStockLevel > 0) " +
"AND (aPartByWarehouseInventory.aMinStockLevel - (aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder) > 0) "
, crit.WholesalerID
);

                // Rows come from per-warehouse inventory records, so one part can appear once for
                // each warehouse where it is short.
                while (dr.Read())
                {
                    PartRestockRequiredByVendorListInfo a = new PartRestockRequiredByVendorListInfo();
                    a.mMinStockLevel = dr.GetDecimal("aMinStockLevel");
                    a.mPartID = dr.GetGuid("aPARTID");

                    // The display name is fixed at fetch time using the global default format, so
                    // a later change to that setting does not alter an existing list.
                    a.mPartName = Part.PartDisplayFormatter(dr.GetString("aPARTNAME"), dr.GetString("aPartNumber"), dr.GetString("aUPC"), dr.GetString("aPartManufacturerName"), dr.GetString("aPartCategoryName"), dr.GetString("aPartAssemblyName"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat);

                    a.mPartWarehouseID = dr.GetGuid("aWAREHOUSEID");
                    a.mPartWarehouseName = dr.GetString("aWAREHOUSENAME");
                    a.mQuantityOnHand = dr.GetDecimal("aQuantityOnHand");
                    a.mQuantityOnOrder = dr.GetDecimal("aQuantityOnOrder");
                    // Read from the SQL-computed column rather than recalculated here, so it
                    // always matches the value the WHERE clause filtered on.
                    a.mQuantityRequired = dr.GetDecimal("aREQUIRED");
                    // This is the part's cost column as stored; it is not multiplied by the
                    // required quantity.
                    a.mPartCost = dr.GetDecimal("aCost");
                    InnerList.Add(a);
                }
			}
			finally
			{
				// Closing in finally frees the reader even if a column read throws partway through
				// the loop; dr is still null if the query call itself failed.
				if (dr != null)
					dr.Close();
			}
		}

		#endregion

		#endregion

	}
}
