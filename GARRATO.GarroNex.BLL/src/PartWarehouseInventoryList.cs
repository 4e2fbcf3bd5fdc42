/*
 * Loads part stock rows, one per part and warehouse, into a read-only collection for a grid,
 * either by a list of inventory IDs or by grid sort and filter criteria. Each factory method packs
 * the filter XML, an optional ID list and a row limit into a Criteria and hands it to
 * DataPortal.Fetch, which runs DataPortal_Fetch. That method turns the grid sort and filter text
 * into SQL, picks the ID path or the filtered path, and reads each row into a
 * PartWarehouseInventoryListInfo, including that row's serial pick list. The ITypedList members
 * expose the row columns, and the nested serial columns, to data binding.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using GARRATO.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Inventory List
	/// </summary>
	[Serializable()]
	public class PartWarehouseInventoryList: ReadOnlyCollectionBase, System.ComponentModel.ITypedList
	{
		#region ITypedList explicit implementation

		/// <summary>
		/// Returns columns to data binding without needing an item instance. With no accessors it
		/// returns the row struct's properties. When the single accessor is the serial-list
		/// property, it returns the serial pick-list item properties, so a grid can show serials as
		/// a child level. Any other accessor path returns null.
		/// </summary>
		System.ComponentModel.PropertyDescriptorCollection System.ComponentModel.ITypedList.GetItemProperties(System.ComponentModel.PropertyDescriptor[] listAccessors)
		{
			if (listAccessors == null)
			{
				return System.ComponentModel.TypeDescriptor.GetProperties(typeof (PartWarehouseInventoryListInfo));
			}
			else if (listAccessors.Length == 1 && listAccessors[0].Name == "LT_PartSerial_Label_List")
			{
				return System.ComponentModel.TypeDescriptor.GetProperties(typeof (PartSerialPickList.PartSerialPickListInfo));
			}

			return null;
		}

		string System.ComponentModel.ITypedList.GetListName(System.ComponentModel.PropertyDescriptor[] listAccessors)
		{
			return "";
		}
		#endregion

		#region Events handler
		#endregion
		#region Constructors/Save/Clone etc.

		/// <summary>
		/// Constructor
		/// </summary>
		protected PartWarehouseInventoryList(){}

		#endregion

		#region Business Methods

		/// <summary>
		/// Return a specific list item. This is the DEFAULT COLLECTION!!
		/// </summary>
		public PartWarehouseInventoryListInfo this[int Item]
		{
			// Items are in fetch order, which follows the sort columns taken from the criteria
			// XML.
			get { return (PartWarehouseInventoryListInfo) List[Item]; }
		}

        /// <summary>
        /// Gets an item with ID==ItemID.
        /// </summary>
        public string this[Guid ItemID]
        {
            // Scans the list by inventory ID and returns the part's display text, not the row. An
            // unknown ID gives "Missing: " followed by the GUID instead of throwing.
            get
            {
                foreach (PartWarehouseInventoryListInfo Item in List)
                    if (Item.mID == ItemID)
                        return Item.mPartID.Display;
                return "Missing: " + ItemID.ToString();
            }
        }

		/// <summary>
		/// Returns true if the item exists in the list
		/// </summary>
		/// <param name="obj">Item to compare</param>
		public bool Contains(PartWarehouseInventoryListInfo obj) 
		{
			// Uses the struct's Equals overload, which compares only the inventory ID, so two rows
			// with the same ID but different quantities count as equal.
			foreach (PartWarehouseInventoryListInfo mInfo in List)
			{
				if (mInfo.Equals(obj)) 
					return true;					
			}
			return false;
		}



		#endregion

		#region Shared methods

		/// <summary>
		/// Return the ReportKey associated to this collection of items
		/// </summary>
		public static string ReportKey
		{
			get { return "PartWarehouseInventoryList"; }
		}
		/// <summary>
		/// Return the ReportKey associated to this collection of items
		/// </summary>
		public static string DetailedReportKey
		{
			get { return "" ; }
		}
		/// <summary>
		/// Return the top level object type associated to this collection of items
		/// </summary>
		public static RootObjectTypes BaseObjectType
		{
			get { return RootObjectTypes.PartByWarehouseInventory; }
		}

        /// <summary>
        /// LocaleKey
        /// </summary>
        public string LocaleKey
        {
            get { return "PartByWarehouseInventory.Label.List"; }
        }
	    
		/// <summary>
		/// Return the Type of the ListItem -so views can do dataset=VIEWCollection.GetList()
		/// </summary>
		public static Type ListRecordType
		{
			get { return typeof (PartWarehouseInventoryListInfo); }
		}

		/// <summary>
		/// Return the database field name of the unique id field...
		/// Column name is for data interop! -Could have used broker, but this is more efficient
		/// </summary>
		public static string IDField
		{
			get
			{
                return "ID";
			}
		}

		/// <summary>
		/// Return the DetailedIDField
		/// </summary>
		public static string IDFieldDetailed
		{
			get
			{
				// The detailed ID field is the same column name as IDField.
				return IDField;

			}
		}
		#endregion


		#region Factory Methods

		/// <summary>
		/// Technically not a factory method since it isn't invoked by the client 
		/// but within workflow and used by importer and exporter - makes
		/// life easier and more efficient to do it this way here
		/// </summary>
        internal static PartWarehouseInventoryList Get(string Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList) 
		{
			// Passes all three inputs through unchanged. A non-null IDList makes the fetch ignore
			// the filter and MaxRecords, and a MaxRecords above zero caps only the filtered path.
			return (PartWarehouseInventoryList) DataPortal.Fetch(new Criteria(Filter,IDList,MaxRecords));
		}

		/// <summary>
		/// Factory method. Returns a part warehouse inventory list.
		/// </summary>
		public static PartWarehouseInventoryList GetList(string xmlCriteria)
		{
			// A null ID list and -1 send the fetch down the filtered path with no row cap, driven
			// only by the criteria XML.
			return (PartWarehouseInventoryList) DataPortal.Fetch(new Criteria(xmlCriteria,null,-1));
		}

        /// <summary>
        /// Factory method. Returns a part warehouse inventory list.
        /// </summary>
        public static PartWarehouseInventoryList GetListForSingleItem(Guid PartByWarehouseInventoryID)
        {
            System.Collections.Generic.List<Guid> IDList = new System.Collections.Generic.List<Guid>();
            IDList.Add(PartByWarehouseInventoryID);
            // The filter is empty because the ID path skips column filters anyway.
            return (PartWarehouseInventoryList)DataPortal.Fetch(new Criteria("", IDList,-1));
        }

        /// <summary>
        /// Factory method. Returns a part warehouse inventory list.
        /// </summary>
        public static PartWarehouseInventoryList GetListFromIDList(System.Collections.Generic.List<Guid> IDList)
        {
            // An empty ID list returns an empty collection without a fetch, so the ID path never
            // builds an IN list from zero IDs.
            if (IDList.Count == 0)
                return new PartWarehouseInventoryList();
            return (PartWarehouseInventoryList)DataPortal.Fetch(new Criteria("", IDList,-1));
        }

		public static PartWarehouseInventoryList GetEmptyList()
		{
			return new PartWarehouseInventoryList();
		}

		#endregion
		#region Data Access

		/// <summary>
		/// Load a GarroNex List
		/// </summary>
		/// <param name="Criteria">The selection criteria</param>
		protected override void DataPortal_Fetch(Object Criteria)
		{
            Criteria crit = (Criteria)Criteria;
            // The reorder column is a SELECT alias, so in the sort text it is swapped for the
            // expression it stands for: min stock minus (on hand plus on order).
            string orderByCols = AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
            //Convert column logical names to server SQL column names
            orderByCols = orderByCols.Replace("AREORDERQUANTITY", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder))");
            //COLUMN FILTER VALUES
            string colfilter = AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true);
            // A WHERE clause cannot use a SELECT alias, so the reorder term in the column filter
            // is rewritten into the raw expression. Filters "=0" and "<0" both become "<1" because
            // the stored reorder value is clamped at zero. For example, min 5, on hand 8 and on
            // order 0 gives -3, which shows as 0 and is matched. Only the first matching branch
            // runs. The else branch keeps whatever operator followed.
            if (colfilter.IndexOf("AREORDERQUANTITY =0") != -1)
                colfilter = colfilter.Replace("AREORDERQUANTITY =0", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder)) <1");
            else if (colfilter.IndexOf("AREORDERQUANTITY <0") != -1)
                colfilter = colfilter.Replace("AREORDERQUANTITY <0", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder)) <1");
            else
                colfilter = colfilter.Replace("AREORDERQUANTITY", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder)) ");
            /////////////////////////////        
			SafeDataReader dr = null;
			// The finally block closes the reader even if building a row throws. The SELECT keeps
			// a ~MAXRECS~ token that is later replaced, and its LEFT OUTER JOINs keep inventory
			// rows whose part, vendors, warehouse, region, category or assembly are missing.
			try
			{
                //Note: You must include the columns needed for the display formatter even if they aren't otherwise displayed!
                string sql = "SELECT ~MAXRECS~ aPart.aPartNumber AS aPARTNUMBER, aPart.aName, aPart.aActive, aPart.aCost, aPart.aRetail, "
                              + " aPartByWarehouseInventory.aPartWarehouseID, "
                              + " aPartWarehouse.aName AS aPartWarehouseName, "
                              + " aPartWarehouse.aRegionID, aRegion.aName AS aRegionName, "
                              + " aPartByWarehouseInventory.aQuantityOnHand, "
                              + " aPartByWarehouseInventory.aQtyOnOrderCommitted, "
                              + " aPartByWarehouseInventory.aQuantityOnOrder, "
                              + " aPartByWarehouseInventory.aMinStockLevel, aPartByWarehouseInventory.aID, aPartByWarehouseInventory.aMinStockLevel - (aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder) AS AREORDERQUANTITY, aPartByWarehouseInventory.aPartID, aPart.aUPC, "
                              + " AVENDMAN.aName AS aMANUFACTURERNAME, aPartCategory.aName AS aPARTCATEGORYNAME, aPartCategory.aID AS aPartCategoryID, " +
                                "aPartAssembly.aName AS aPARTASSEMBLYNAME, aPartAssembly.aID AS aPartAssemblyID, " +
                                "AVENDWHOLE.ANAME AS AVENDWHOLENAME, AVENDWHOLE.AID AS AVENDWHOLEID, " +
                                "AVENDALTWHOLE.ANAME AS AVENDALTWHOLENAME, AVENDALTWHOLE.AID AS AVENDALTWHOLEID " +
                            "FROM " +
                              " APARTBYWAREHOUSEINVENTORY " +
                              " LEFT OUTER JOIN APART ON " +
                            "(APARTBYWAREHOUSEINVENTORY.APARTID=APART.AID) " +
                              " LEFT OUTER JOIN AVENDOR AVENDMAN ON " +
                            "(APART.AMANUFACTURERID=AVENDMAN.AID) " +
                            " LEFT OUTER JOIN AVENDOR AVENDWHOLE ON  (APART.AWHOLESALERID=AVENDWHOLE.AID)  " +
                            " LEFT OUTER JOIN AVENDOR AVENDALTWHOLE ON  (APART.AALTERNATIVEWHOLESALERID=AVENDALTWHOLE.AID)  " +
                            "LEFT OUTER JOIN APARTWAREHOUSE ON " +
                            "(APARTBYWAREHOUSEINVENTORY.APARTWAREHOUSEID=APARTWAREHOUSE.AID) "
                             + " LEFT OUTER JOIN aRegion ON APARTWAREHOUSE.aRegionID = aRegion.aID " +
                             "LEFT OUTER JOIN APARTCATEGORY ON " +
                            "(APART.APARTCATEGORYID=APARTCATEGORY.AID) "
                             + " LEFT OUTER JOIN APARTASSEMBLY ON " +
                            "(APART.APARTASSEMBLYID=APARTASSEMBLY.AID) ";

                // A non-null ID list takes priority. Rows are picked by ID, so the column filter,
                // the stock filter, the row cap and the region filter are all skipped, and only
                // the sort order still applies.
                if (crit.IDList != null)
                {
                    System.Text.StringBuilder SB = new System.Text.StringBuilder();
                    SB.Append(" WHERE (aPartByWarehouseInventory.aID in (");
                    // Each GUID is written in upper case inside braces and single quotes, followed
                    // by a comma. Two IDs therefore give IN ('{...}','{...}'), and the last comma
                    // is cut off below.
                    foreach (Guid g in crit.IDList)
                    {
                        SB.Append("'");
                        SB.Append("{");
                        SB.Append(g.ToString().ToUpperInvariant());
                        SB.Append("}");
                        SB.Append("',");
                    }
                    //Remove trailing comma
                    SB.Length = SB.Length - 1;
                    // Closes both the IN list and the WHERE group opened above.
                    SB.Append(")) ");

                    //No column selection criteria as we've chosen a specific ID so we can ignore that
                    //also no maxrecord limit as that would totally conflict with the idea of a specific id too
                    sql = sql.Replace("~MAXRECS~", "");
                    // ORDER BY text must follow the WHERE clause, so the sort columns go last.
                    sql = sql + SB.ToString() + orderByCols;
                }
                else
                {
                    //FILTER OUT EVERYTHING THATS NOT IN STOCK AT ALL! NOT NEEDED FOR PURCHASING!
                    if (String.IsNullOrEmpty(colfilter))
                        colfilter = " WHERE (AQUANTITYONHAND <> 0 OR AQUANTITYONORDER <> 0 OR AMINSTOCKLEVEL <> 0)  ";
                    else
                        colfilter += " AND (AQUANTITYONHAND <> 0 OR AQUANTITYONORDER <> 0 OR AMINSTOCKLEVEL <> 0)  ";

                    // The filter goes before ORDER BY. When the column filter is not empty, the
                    // code relies on it already opening the WHERE clause, since the stock
                    // condition is joined with AND. The ~MAXRECS~ token becomes "TOP n" for a
                    // positive MaxRecords (50 gives SELECT TOP 50) and is removed for 0 or -1.
                    sql += colfilter + orderByCols;
                    //Add fetch limit
                    if (crit.MaxRecords > 0)
                        sql = sql.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                    else
                        sql = sql.Replace("~MAXRECS~", "");

                    // DBUtil.AddRegionFilter, keyed on the aPartWarehouse table, is applied only
                    // on the filtered path, after the rest of the SQL is complete.
                    sql = DBUtil.AddRegionFilter(sql, "aPartWarehouse", "");
                }
				dr = DBUtil.GetReaderFromSQLString(sql);
               
                
                while (dr.Read())
                {
                    PartWarehouseInventoryListInfo Info = new PartWarehouseInventoryListInfo();
 
                    // Warehouse and region cells each pair an ID with its display name and object
                    // type.
                    Info.mPartWarehouseID=new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"), dr.GetString("aPartWarehouseName"), RootObjectTypes.PartWarehouse);
                    Info.mRegion =new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);

                    // The part cell's text is built by Part.PartDisplayFormatter from name,
                    // number, UPC, manufacturer, category and assembly, using the global default
                    // part display format.
                    GridNameValueCellItem PartInfo = new GridNameValueCellItem(dr.GetGuid("aPartID"), Part.PartDisplayFormatter(
                        dr.GetString("aName"),
                        dr.GetString("aPARTNUMBER"),
                        dr.GetString("aUPC"),
                        dr.GetString("aMANUFACTURERNAME"),
                        dr.GetString("aPARTCATEGORYNAME"),
                        dr.GetString("aPARTASSEMBLYNAME"),
                        AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat), RootObjectTypes.Part);
                    Info.mPartID = PartInfo;
                    Info.mPartCategory = new GridNameValueCellItem(dr.GetGuid("aPartCategoryID"), dr.GetString("aPartCategoryName"), RootObjectTypes.PartCategory);
                    Info.mPartAssembly = new GridNameValueCellItem(dr.GetGuid("aPartAssemblyID"), dr.GetString("aPartAssemblyName"), RootObjectTypes.PartAssembly);

                    
                    Info.mQuantityOnHand = dr.GetDecimal("aQuantityOnHand");
                  
                    Info.mQuantityOnOrder = dr.GetDecimal("aQuantityOnOrder");
                    Info.mMinStockLevel = dr.GetDecimal("aMinStockLevel");
                    // The reorder quantity is recomputed here and clamped at zero. Min 10, on hand
                    // 3 and on order 2 gives 5, while on hand 12 gives -4, which is stored as 0.
                    // The SQL AREORDERQUANTITY used for sorting is not clamped, so sorting still
                    // orders the rows that all show 0.
                    Info.mReorderQuantity = Info.mMinStockLevel - (Info.mQuantityOnHand + Info.mQuantityOnOrder);
                    if (Info.mReorderQuantity < 0)
                        Info.mReorderQuantity = 0;

                    Info.mID = dr.GetGuid("aID");
                    // Called once per inventory row, keyed by part and warehouse. It depends on
                    // mPartID and mPartWarehouseID having been set above. The result is the nested
                    // list that the serial-list accessor in GetItemProperties exposes.
                    Info.mSerials=PartSerialPickList.GetList(Info.mPartID.Value,Info.mPartWarehouseID.Value);

                    Info.mPartActive = dr.GetBoolean("AACTIVE");
                    Info.mCost = dr.GetDecimal("aCost");
                    Info.mRetail = dr.GetDecimal("aRetail");

                     Info.mWholeSalerID=new GridNameValueCellItem(dr.GetGuid("AVENDWHOLEID"), dr.GetString("AVENDWHOLENAME"), RootObjectTypes.Vendor);
                     Info.mAlternativeWholeSalerID=new GridNameValueCellItem(dr.GetGuid("AVENDALTWHOLEID"), dr.GetString("AVENDALTWHOLENAME"), RootObjectTypes.Vendor);
                    this.InnerList.Add(Info);
                }
                return;

			}
            finally
            {
               if (dr != null)
                    dr.Close();
            }            
		}
		#endregion

		#region inner sub class to define a single record

		/// <summary>
		/// Holds one grid row. Its internal fields are filled only by DataPortal_Fetch, and its
		/// public properties are read-only. The attributes tie each property to SQL column names (a
		/// name and an ID column for button cells) and to a display type.
		/// </summary>
		[Serializable()]
		public struct PartWarehouseInventoryListInfo
		{
			internal Guid mID;
            internal GridNameValueCellItem mPartWarehouseID;
			internal GridNameValueCellItem mPartID;
			internal decimal mQuantityOnHand;
			internal decimal mQuantityOnOrder;
			/// <summary>
			/// Never negative once set by the fetch, unlike the SQL alias of the same meaning.
			/// </summary>
			internal decimal mReorderQuantity;
            internal decimal mMinStockLevel;
            internal GridNameValueCellItem mPartCategory;
            internal GridNameValueCellItem mPartAssembly;
            internal bool mPartActive;
            internal decimal mCost;
            internal decimal mRetail;
			internal PartSerialPickList mSerials;
            internal GridNameValueCellItem mRegion;
            internal GridNameValueCellItem mWholeSalerID;
            internal GridNameValueCellItem mAlternativeWholeSalerID;

            [SqlColumnName("aPartAssembly.aName", "aPartAssembly.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartAssembly)]
            public GridNameValueCellItem LT_O_PartAssembly
            {
                get { return mPartAssembly; }
            }
            [SqlColumnName("aPartCategory.aName", "aPartCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartCategory)]
            public GridNameValueCellItem LT_O_PartCategory
            {
                get { return mPartCategory; }
            }
            /// <summary>
            /// "grid" marks the nested serial list rather than naming a real column.
            /// </summary>
            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public PartSerialPickList LT_PartSerial_Label_List
            {
                get { return mSerials; }
            }
            [Display(DisplayType.Hidden)]
            public Guid ID
            {
                get { return mID; }
            }
            [SqlColumnName("aPartWarehouse.aName", "aPartByWarehouseInventory.aPartWarehouseID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartWarehouse)]
            public GridNameValueCellItem LT_O_PartWarehouse
            {
                get { return mPartWarehouseID; }
            }
            [SqlColumnName("aPart.aPartNumber", "aPartByWarehouseInventory.aPartID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_O_Part
            {
                get { return mPartID; }
            }
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_QuantityOnHand
            {
                get { return mQuantityOnHand; }
            }
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_QuantityOnOrder
            {
                get { return mQuantityOnOrder; }
            }
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_MinStockLevel
            {
                get { return mMinStockLevel; }
            }
            /// <summary>
            /// Maps to the SQL alias that DataPortal_Fetch rewrites into the raw expression in sort
            /// and filter text.
            /// </summary>
            [SqlColumnName("AREORDERQUANTITY")]
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_ReorderQuantity
            {
                get { return mReorderQuantity; }
            }
            [Display(DisplayType.TrueFalse)]
            public bool LT_Part_Label_Active
            {
                get { return mPartActive; }
            }
            [Display(DisplayType.Currency)]
            public decimal LT_Part_Label_Cost
            {
                get { return mCost; }
            }
            [Display(DisplayType.Currency)]
            public decimal LT_Part_Label_Retail
            {
                get { return mRetail; }
            }
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region
            {
                get { return mRegion; }
            }
            [SqlColumnName("AVENDWHOLE.ANAME", "AVENDWHOLE.AID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_WholesalerID
            {
                get { return mWholeSalerID; }
            }
            [SqlColumnName("AVENDALTWHOLE.ANAME", "AVENDALTWHOLE.AID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_AlternativeWholesalerID
            {
                get { return mAlternativeWholeSalerID; }
            }

			/// <summary>
			/// This overload compares only the inventory ID, and Contains relies on it.
			/// </summary>
			public bool Equals(PartWarehouseInventoryListInfo obj)
			{
				return mID.Equals(obj.mID);
			}

		}
        #endregion

        #region Criteria

        /// <summary>
        /// Inner class to handle criteria 
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// A null IDList selects the filtered path, and a non-null one selects the ID path.
            /// </summary>
            public System.Collections.Generic.List<Guid> IDList;
            public string CriteriaXML;
            /// <summary>
            /// A value of 0 or below means no TOP limit.
            /// </summary>
            public int MaxRecords;
            public Criteria(string _CriteriaXML, System.Collections.Generic.List<Guid> _IDList, int _MaxRecords)
            {
                this.CriteriaXML = _CriteriaXML;
                this.MaxRecords = _MaxRecords;
                this.IDList = _IDList;
            }
        }

        #endregion
	}
}
