/*
 * Loads a read-only, data-bound list of per-warehouse part inventory rows. Each row carries its
 * warehouse, region, part, category and assembly as name/ID cells, its quantities, a derived
 * reorder quantity and its own serial pick list. Factory methods pack a grid criteria XML, an
 * optional list of part IDs and a row limit into a Criteria object and pass it to
 * DataPortal.Fetch. DataPortal_Fetch then builds one SQL string from that Criteria, reads it and
 * fills InnerList. The ITypedList members tell bound controls which columns the rows and their
 * nested serial lists expose, and the static properties return fixed keys, the record type and the
 * ID property name.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.ComponentModel;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// PartInventoryList 
    /// Overriden from base to include PartSerialPickList
    /// </summary>
    [Serializable()]
    public class PartInventoryList : ReadOnlyCollectionBase, ITypedList
    {

        #region ITyped List Members

        /// <summary>
        /// With no accessors a bound control gets the columns of PartInventoryListInfo. With
        /// exactly one accessor named LT_PartSerial_Label_List, which is the path to a row's serial
        /// list, it gets the columns of PartSerialPickListInfo, so serials can be shown as child
        /// rows. Any other path returns null.
        /// </summary>
        PropertyDescriptorCollection ITypedList.GetItemProperties(PropertyDescriptor[] listAccessors)
        {
            if (listAccessors == null)
            {
                return TypeDescriptor.GetProperties(typeof(PartInventoryListInfo));
            }
            else if ((listAccessors.Length == 1))
            {
                PropertyDescriptor pArent = listAccessors[0];
                if (pArent.Name == "LT_PartSerial_Label_List")
                {
                    return TypeDescriptor.GetProperties(typeof(PartSerialPickList.PartSerialPickListInfo));
                }
            }
            return null;
        }
        /// <summary>
        /// Returns an empty name for every accessor path.
        /// </summary>
        string ITypedList.GetListName(PropertyDescriptor[] listAccessors)
        {   //Provides a name for the ListViewBase derived class
            return "";
        }

        #endregion

        #region Constructor

        /// <summary>
        /// Protected and empty. The factories also call it directly to hand back empty lists
        /// without any database access.
        /// </summary>
        protected PartInventoryList()
        {
        }

        #endregion

        #region Business Methods

        //Overriden to include getting serials
        //the Info struct then holds a reference to the serial list
        //The default is to bind the list itself which isn't convenient.

        [System.Serializable()]
        public struct PartInventoryListInfo
        {

            /// <summary>
            /// Row key taken from aPartByWarehouseInventory.aID. Equals, Contains and the Guid
            /// indexer compare on this field alone.
            /// </summary>
            internal Guid mID;
            internal GridNameValueCellItem mPartWarehouseID;
            internal GridNameValueCellItem mPartID;
            internal decimal mQuantityOnHand;
            internal decimal mQuantityOnOrder;
            internal decimal mReorderQuantity;
            internal decimal mMinStockLevel;
            internal GridNameValueCellItem mPartCategory;
            internal GridNameValueCellItem mPartAssembly;
            internal bool mPartActive;
            internal decimal mQtyOnOrderCommitted;
            /// <summary>
            /// Filled for each row by PartSerialPickList.GetList for that row's part and warehouse,
            /// and exposed as LT_PartSerial_Label_List for nested binding.
            /// </summary>
            internal PartSerialPickList mSerials;
            internal GridNameValueCellItem mRegion;
            /// <summary>
            /// Set only on the first row read, to the count computed in the ID-list branch. It
            /// stays zero on every other row and throughout the default branch.
            /// </summary>
            internal decimal mTotal;

            /// <summary>
            /// Each SqlColumnName pairs the column that supplies the displayed name with the column
            /// that supplies the ID of the same cell.
            /// </summary>
            [SqlColumnName("aPartAssembly.aName", "aPartAssembly.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartAssembly)]
            public GridNameValueCellItem LT_O_PartAssembly
            {
                get
                {
                    return mPartAssembly;
                }

            }
            [SqlColumnName("aPartCategory.aName", "aPartCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartCategory)]
            public GridNameValueCellItem LT_O_PartCategory
            {
                get
                {
                    return mPartCategory;
                }

            }



            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public PartSerialPickList LT_PartSerial_Label_List
            {
                get
                {
                    return mSerials;
                }
            }

            [Display(DisplayType.Hidden)]
            public Guid ID
            {
                get
                {
                    return mID;
                }

            }
            [SqlColumnName("aPartWarehouse.aName", "aPartByWarehouseInventory.aPartWarehouseID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartWarehouse)]
            public GridNameValueCellItem LT_O_PartWarehouse
            {
                get
                {
                    return mPartWarehouseID;
                }

            }
            [SqlColumnName("aPart.aPartNumber", "aPartByWarehouseInventory.aPartID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_O_Part
            {
                get
                {
                    return mPartID;
                }

            }
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_QuantityOnHand
            {
                get
                {
                    return mQuantityOnHand;
                }

            }
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_QuantityOnOrder
            {
                get
                {
                    return mQuantityOnOrder;
                }

            }
            [Display(DisplayType.DecimalNumber)]

            public decimal LT_PartByWarehouseInventory_Label_MinStockLevel
            {
                get
                {
                    return mMinStockLevel;
                }

            }
            /// <summary>
            /// AREORDERQUANTITY is the SELECT alias. DataPortal_Fetch swaps that token for the full
            /// formula in sort and filter text, while the value shown here is the clamped figure
            /// stored in mReorderQuantity.
            /// </summary>
            [SqlColumnName("AREORDERQUANTITY")]
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_ReorderQuantity
            {
                get
                {
                    return mReorderQuantity;
                }

            }
            [Display(DisplayType.TrueFalse)]
            public bool LT_Part_Label_Active
            {
                get
                {
                    return mPartActive;
                }

            }
            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region
            {
                get
                {
                    return mRegion;
                }
            }
            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartByWarehouseInventory_Label_QtyOnOrderCommitted
            {
                get
                {
                    return mQtyOnOrderCommitted;
                }
            }

            public decimal Total
            {
                get
                {
                    return mTotal;
                }
            }

            /// <summary>
            /// Compares only the row ID, so two copies with different quantities still count as
            /// equal. It takes the struct type, so it overloads object.Equals rather than
            /// overriding it.
            /// </summary>
            public bool Equals(PartInventoryListInfo obj)
            {
                return (mID.Equals(obj.mID));
            }


        }


        /// <summary>
        /// Linear scan using the ID-only Equals; returns true on the first match.
        /// </summary>
        public bool Contains(PartInventoryListInfo obj)
        {
            foreach (PartInventoryListInfo info in this.List)
            {
                if (info.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }
        /// <summary>
        /// Unboxes the stored struct, so the caller gets a copy, and changes to that copy don't
        /// reach the list.
        /// </summary>
        public PartInventoryListInfo this[int Item]
        {
            get
            {
                return (PartInventoryListInfo)this.List[Item];

            }
        }
        /// <summary>
        /// Matches on the inventory row ID, not the part ID, and returns the part cell's display
        /// text. When no row matches it returns "Missing: " followed by the GUID rather than null.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (PartInventoryListInfo info in this.List)
                {
                    if (info.mID == ItemID)
                    {
                        return info.mPartID.Display;

                    }
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        #region WarehouseDelegates
        public static string ReportKey
        {
            get
            {
                return "PartInventoryList";
            }
        }

        /// <summary>
        /// Empty, so no detailed report key is supplied.
        /// </summary>
        public static string DetailedReportKey
        {
            get
            {
                return "";
            }
        }

        public static RootObjectTypes BaseObjectType
        {
            get
            {
                return RootObjectTypes.Nothing;
            }
        }

        public string LocaleKey
        {
            get
            {
                return "PartByWarehouseInventory.Label.List";
            }
        }

        /// <summary>
        /// Returns the PartInventoryListInfo type
        /// </summary>
        public static Type ListRecordType
        {
            get
            {
                return typeof(PartInventoryListInfo);
            }
        }

        /// <summary>
        /// Names the ID property of PartInventoryListInfo; IDFieldDetailed returns the same name.
        /// </summary>
        public static string IDField
        {
            get
            {
                return "ID";
            }
        }

        public static string IDFieldDetailed
        {
            get
            {
                return IDField;
            }
        }

        #endregion


        #endregion

        #region Factory Methods

        /// <summary>
        /// GetList by xml
        /// </summary>
        internal static PartInventoryList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // Arguments go into Criteria in the order filter, ID list, max records, which differs
            // from this method's parameter order.
            return (PartInventoryList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }
        public static PartInventoryList GetList(string xmlCriteria)
        {
            // A null ID list sends the fetch down the default branch, and -1 means no row limit.
            return (PartInventoryList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        public static PartInventoryList GetListForSingleItem(Guid PartID)
        {
            List<Guid> list = new List<Guid>();
            list.Add(PartID);
            return PartInventoryList.GetListFromIDList(list);
        }

        public static PartInventoryList GetListFromIDList(List<Guid> IDList)
        {
            // IDList must not be null. An empty list returns an empty PartInventoryList without a
            // fetch.
            if (IDList.Count == 0)
            {
                return new PartInventoryList();
            }
            return (PartInventoryList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }



        /// <summary>
        /// Gets an empty object when empty criteria is known and don't want to waste db lookup.
        /// </summary>
        public static PartInventoryList GetEmptyList()
        {
            return new PartInventoryList();
        }

        /// <summary>
        /// Same as the one-argument overload but with a row limit, e.g. MaxRecords 5 puts TOP 5
        /// into the query. The empty-list check is not needed because the list always holds one ID.
        /// </summary>
        public static PartInventoryList GetListForSingleItem(System.Guid PartID, int MaxRecords)
        {
            List<Guid> list = new List<Guid>();
            list.Add(PartID);
            return (PartInventoryList)DataPortal.Fetch(new Criteria("", list, MaxRecords));
        }

        #endregion

        #region Data Access

        /// <summary>
        /// Serializable so the data portal can carry it. A null IDList selects the default branch,
        /// and MaxRecords of zero or less means no limit.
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


        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            decimal total = decimal.Zero;


            //NOTE:  some shenanigans here for reorder quantity
            //It can't be used as a filter since it uses 
            //an entirely different calculation so
            //but keeping the column field to have minimal variation
            //from the original replaced string version and since the
            //actual formula would be the same anyway
            //we replace that portion with the actual reorder formula
            string SortOrder = AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
            // Sort text may name the AREORDERQUANTITY column. It is replaced by the raw formula
            // MinStockLevel - (QuantityOnHand + QuantityOnOrder), so ordering uses the unclamped
            // value.
            SortOrder = SortOrder.Replace("AREORDERQUANTITY", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder))");
            string WhereCriteria = AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true);
            // Grid filters for a reorder quantity of zero or below zero both become "formula < 1",
            // which matches rows whose clamped display is 0. For example, min 5, on hand 8, on
            // order 0 gives -3, shown as 0 and caught by < 1. Any other use of the token is
            // replaced by the formula unchanged.
            if (WhereCriteria.IndexOf("AREORDERQUANTITY =0") != -1)
            {
                WhereCriteria = WhereCriteria.Replace("AREORDERQUANTITY =0", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder)) <1");
            }
            else if (WhereCriteria.IndexOf("AREORDERQUANTITY <0") != -1)
            {
                WhereCriteria = WhereCriteria.Replace("AREORDERQUANTITY <0", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder)) <1");
            }
            else
            {
                WhereCriteria = WhereCriteria.Replace("AREORDERQUANTITY", "(aPartByWarehouseInventory.aMinStockLevel-(aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder)) ");
            }
            // ~MAXRECS~ is a placeholder that each branch replaces with TOP n or removes before
            // the query runs. All joins are left outer, so an inventory row is kept even when its
            // part, vendor, warehouse, region, category or assembly row is absent.
            string SQL = "" +


"SELECT   ~MAXRECS~  aPart.aPartNumber AS aPARTNUMBER,      " +
"aPart.aName,   aPart.aActive, " +
"    aPartByWarehouseInventory.aPartWarehouseID,  aPartWarehouse.aName AS aPartWarehouseName,  aPartWarehouse.aRegionID, aRegion.aName AS aRegionName,  " +
"      aPartByWarehouseInventory.aQuantityOnHand,  aPartByWarehouseInventory.aQtyOnOrderCommitted,   " +
"      aPartByWarehouseInventory.aQuantityOnOrder,  aPartByWarehouseInventory.aMinStockLevel,  aPartByWarehouseInventory.aID,    " +
"aPartByWarehouseInventory.aMinStockLevel - (aPartByWarehouseInventory.aQuantityOnHand + aPartByWarehouseInventory.aQuantityOnOrder) AS AREORDERQUANTITY,   aPartByWarehouseInventory.aPartID, " +
"aPart.aUPC,  " +
"aVendor.aName AS aMANUFACTURERNAME,  " +
"aPartCategory.aName AS aPARTCATEGORYNAME, aPartCategory.aID AS aPartCategoryID,  " +
"aPartAssembly.aName AS aPARTASSEMBLYNAME, aPartAssembly.aID AS aPartAssemblyID   " +

"FROM  APARTBYWAREHOUSEINVENTORY  " +
"LEFT OUTER JOIN APART ON (APARTBYWAREHOUSEINVENTORY.APARTID=APART.AID)  " +
"LEFT OUTER JOIN AVENDOR ON (APART.AWHOLESALERID=AVENDOR.AID)  " +
"LEFT OUTER JOIN APARTWAREHOUSE ON (APARTBYWAREHOUSEINVENTORY.APARTWAREHOUSEID=APARTWAREHOUSE.AID) " +
"LEFT OUTER JOIN aRegion ON APARTWAREHOUSE.aRegionID = aRegion.aID " +
"LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID)  " +
"LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID) ";
            //Filter by id
            if ((crit.IDList != null))
            {
                // Counts every inventory row of the first ID in IDList, without the MaxRecords
                // limit. The result ends up in the first row's Total.
                total = DBUtil.ScalarToDecimal(DBUtil.GetScalarFromSQLString("SELECT COUNT(AID) FROM APARTBYWAREHOUSEINVENTORY WHERE APARTBYWAREHOUSEINVENTORY.APARTID=@ID", crit.IDList[0]));
                //Filter by id list
                StringBuilder sb = new StringBuilder();
                // Each ID is written as a quoted, brace-wrapped, upper-case GUID string followed
                // by a comma, e.g. IN ('{...}','{...}', before the trim below.
                sb.Append(" WHERE (aPartByWarehouseInventory.aPartID in (");
                foreach (Guid id in crit.IDList)
                {
                    sb.Append("'");
                    sb.Append("{");
                    sb.Append(id.ToString().ToUpperInvariant());
                    sb.Append("}");
                    sb.Append("',");
                }
                // Drops the trailing comma, so with two IDs the text ends '{...}','{...}' before
                // the closing parentheses are added.
                sb.Length +=-1;
                sb.Append(")) ");

                // MaxRecords 5 turns "SELECT ~MAXRECS~" into "SELECT TOP 5"; -1 or 0 simply
                // removes the token.
                if (crit.MaxRecords > 0)
                {
                    SQL = SQL.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    SQL = SQL.Replace("~MAXRECS~", "");
                }
                //put default sort first since only id'd items indicates sub pge for item return
                //where just default is the default one parts grid
                if (string.IsNullOrEmpty(SortOrder))
                {
                    // Used only when the grid gave no sort, so a part's rows come back ordered by
                    // warehouse name.
                    SortOrder = " ORDER BY APARTWAREHOUSE.ANAME";
                }
                SQL += sb.ToString() + SortOrder;
            }
            else
            {
                //default 
                if (string.IsNullOrEmpty(WhereCriteria))
                {
                    // With no grid filter, only rows with some on-hand, on-order or minimum-stock
                    // quantity are listed, so all-zero rows are hidden.
                    WhereCriteria = " WHERE (AQUANTITYONHAND <> 0 OR AQUANTITYONORDER <> 0 OR AMINSTOCKLEVEL <> 0)  ";
                }
                else
                {
                    // With a grid filter, the same nonzero condition is ANDed onto it.
                    WhereCriteria += " AND (AQUANTITYONHAND <> 0 OR AQUANTITYONORDER <> 0 OR AMINSTOCKLEVEL <> 0)  ";
                }
                SQL += WhereCriteria + SortOrder;
                if (crit.MaxRecords > 0)
                {
                    SQL = SQL.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    SQL = SQL.Replace("~MAXRECS~", "");
                }

                //since this is an "all listing" always append  region filter
                SQL = DBUtil.AddRegionFilter(SQL, "aPartWarehouse", "");
            }
            try
            {
                dr = DBUtil.GetReaderFromSQLString(SQL);


                // Marks the row that receives total; Total on every later row keeps its default of
                // zero.
                bool first = true;
                while (dr.Read())
                {
                    // A new struct per row. Its fields are set directly, and the finished copy is
                    // boxed into InnerList at the end of the loop.
                    PartInventoryListInfo info = new PartInventoryListInfo();
                    info.mPartWarehouseID = new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"), dr.GetString("aPartWarehouseName"), RootObjectTypes.PartWarehouse);
                    info.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"),dr.GetString("aRegionName"), RootObjectTypes.Region);
                    // The part cell's display text comes from Part.PartDisplayFormatter, using
                    // name, number, UPC, manufacturer, category and assembly with the global
                    // default format. The Guid indexer returns this same text.
                    info.mPartID = new GridNameValueCellItem(dr.GetGuid("aPartID"), Part.PartDisplayFormatter(dr.GetString("aName"), dr.GetString("aPARTNUMBER"), dr.GetString("aUPC"), dr.GetString("aMANUFACTURERNAME"), dr.GetString("aPARTCATEGORYNAME"), dr.GetString("aPARTASSEMBLYNAME"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat), RootObjectTypes.Part);
                    info.mPartCategory = new GridNameValueCellItem(dr.GetGuid("aPartCategoryID"), dr.GetString("aPartCategoryName"), RootObjectTypes.PartCategory);
                    info.mPartAssembly = new GridNameValueCellItem(dr.GetGuid("aPartAssemblyID"), dr.GetString("aPartAssemblyName"), RootObjectTypes.PartAssembly);
                    info.mQuantityOnHand = dr.GetDecimal("aQuantityOnHand");
                    info.mQuantityOnOrder = dr.GetDecimal("aQuantityOnOrder");
                    info.mMinStockLevel = dr.GetDecimal("aMinStockLevel");
                    info.mQtyOnOrderCommitted = dr.GetDecimal("aQtyOnOrderCommitted");
                    // Reorder quantity = min stock - (on hand + on order), floored at zero. For
                    // example, min 10, on hand 4, on order 3 gives 3, while min 5, on hand 8, on
                    // order 0 gives -3, stored as 0.
                    info.mReorderQuantity = info.mMinStockLevel - (info.mQuantityOnHand + info.mQuantityOnOrder);
                    if (info.mReorderQuantity < decimal.Zero)
                    {
                        info.mReorderQuantity = 0;
                    }
                    info.mID = dr.GetGuid("aID");
                    // One PartSerialPickList.GetList call per row, keyed by the part and warehouse
                    // IDs, made while this reader is still open.
                    info.mSerials = PartSerialPickList.GetList(info.mPartID.Value, info.mPartWarehouseID.Value);
                    info.mPartActive = dr.GetBoolean("AACTIVE");
                    if (first)
                    {
                        info.mTotal = total;
                        first = false;
                    }
                    this.InnerList.Add(info);

                }


            }
            finally
            {
                // Runs even when a read or a serial-list fetch throws, so the reader is always
                // closed.
                if (dr != null)
                    dr.Close();
            }
        }

        #endregion
    }
}
