/*
 * Builds a read-only, grid-ready list of part inventory adjustment rows. Each row is one
 * adjustment item joined to its adjustment, creator, warehouse, part and serial number. Every
 * public or internal factory puts a limit, an ID list or an XML filter into a Criteria object and
 * passes it to DataPortal.Fetch. DataPortal_Fetch then builds one SQL statement, reads each result
 * row into a PartInventoryAdjustmentListDetailedInfo struct and adds it to InnerList. The static
 * members in the Reports region describe the list to outside code: report key, base object type,
 * record type and ID column.
 */
using System;
using System.Text;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;
using System.Collections.Generic;
namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    public class PartInventoryAdjustmentListDetailed : ReadOnlyCollectionBase
    {
        protected PartInventoryAdjustmentListDetailed() { }

        #region Properties

        /// <summary>
        /// Positional access; the cast is needed because the base List holds plain objects.
        /// </summary>
        public PartInventoryAdjustmentListDetailedInfo this[int Item]
        {
            get { return (PartInventoryAdjustmentListDetailedInfo)this.List[Item]; }
        }

        /// <summary>
        /// Scans the rows in order and returns the display text of the first row whose adjustment
        /// ID matches. Several rows can share one adjustment, one per item or serial. If no row
        /// matches, it returns the text "Missing: " plus the Guid instead of throwing.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (PartInventoryAdjustmentListDetailedInfo obj in this.List)
                {
                    if (obj.mAdjustmentNumber.Value == ItemID)
                    {
                        return obj.mAdjustmentNumber.Display;
                    }
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        /// <summary>
        /// Relies on the struct's Equals, which compares only the adjustment ID. Any row from the
        /// same adjustment therefore counts as a match, even if its part or quantity differ.
        /// </summary>
        public bool Contains(PartInventoryAdjustmentListDetailedInfo obj)
        {
            foreach (PartInventoryAdjustmentListDetailedInfo o in this.List)
            {
                if (o.Equals(obj)) { return true; }
            }
            return false;
        }
        #endregion

        /// <summary>
        /// One result row. The fields are internal and are filled only by DataPortal_Fetch; the
        /// public properties are read-only and their names double as grid column keys.
        /// </summary>
        [Serializable()]
        public struct PartInventoryAdjustmentListDetailedInfo
        {
            /// <summary>
            /// Holds both the adjustment's ID (Value) and its number as text (Display); the Guid
            /// indexer and Equals read Value.
            /// </summary>
            internal GridNameValueCellItem mAdjustmentNumber;
            internal string mReasonForAdjustment;
            internal SmartDate mDateAdjusted;
            internal GridNameValueCellItem mCreator;
            internal GridNameValueCellItem mPartWarehouseID;
            internal GridNameValueCellItem mPartName;
            internal decimal mQuantityAdjustment;
            internal string mPartSerial;

            /// required props for grid *************************
            [SqlColumnName("aPartInventoryAdjustment.AADJUSTMENTNUMBER", "aPartInventoryAdjustment.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartInventoryAdjustment)]
            public GridNameValueCellItem LT_PartInventoryAdjustment_Label_AdjustmentNumber { get { return mAdjustmentNumber; } }
            [Display(DisplayType.Text)]
            public string LT_PartInventoryAdjustment_Label_ReasonForAdjustment { get { return mReasonForAdjustment; } }
            [Display(DisplayType.DateTime)]
            public object LT_PartInventoryAdjustment_Label_DateAdjusted { get { return mDateAdjusted.DBValue; } }
            [SqlColumnName("aUser.aLastName", "aPartInventoryAdjustment.aCreator")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.User)]
            public GridNameValueCellItem LT_Common_Label_Creator { get { return mCreator; } }
            [SqlColumnName("aPartWarehouse.aName", "APARTINVENTORYADJUSTMENTITEM.APARTWAREHOUSEID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartWarehouse)]
            public GridNameValueCellItem LT_O_PartWarehouse { get { return mPartWarehouseID; } }
            [SqlColumnName("aPart.aName", "aPart.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_O_Part { get { return mPartName; } }

            [Display(DisplayType.DecimalNumber)]
            public decimal LT_PartInventoryAdjustmentItem_Label_QuantityAdjustment { get { return mQuantityAdjustment; } }

            /// <summary>
            /// Only one column is given here, as the serial number has no linked object to open.
            /// </summary>
            [SqlColumnName("aPartSerial.aSerialNumber")]
            [Display(DisplayType.Text)]
            public string LT_Common_Label_SerialNumber { get { return mPartSerial; } }



            /// <summary>
            /// Equality covers only the adjustment ID, so rows for different items of the same
            /// adjustment compare equal.
            /// </summary>
            public bool Equals(PartInventoryAdjustmentListDetailedInfo obj)
            {
                return (mAdjustmentNumber.Value.Equals(obj.mAdjustmentNumber.Value));
            }




        }

        #region Fetch

        /// <summary>
        /// IDList null means filter mode; a non-null list means fetch those adjustments. MaxRecords
        /// of zero or less means no row limit.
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

        #endregion

        #region Reports

        public static string ReportKey { get { return "PartInventoryAdjustmentListDetailed"; } }
        /// <summary>
        /// Empty because this list has no separate detailed report.
        /// </summary>
        public static string DetailedReportKey { get { return ""; } }//Name of associated detailed report (null if none)
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.PartInventoryAdjustment; } }
        public string LocaleKey { get { return "UI.Go.Inventory.PartInventoryAdjustmentsDetailed"; } }
        public static Type ListRecordType
        {
            get
            {
                return typeof(PartInventoryAdjustmentListDetailedInfo);
            }
        }
        public static string IDField { get { return "LT_PartInventoryAdjustment_Label_AdjustmentNumber"; } }
       	/// <summary>
       	/// The detailed view uses the same ID column as the normal one.
       	/// </summary>
       	public static string IDFieldDetailed { get { return IDField; } }
       	

        #endregion


        /// <summary>
        /// For internal use by the object conversion system only
        /// </summary>
        /// <param name="Filter"></param>
        /// <param name="MaxRecords"></param>
        /// <param name="IDList"></param>
        /// <returns></returns>
        internal static PartInventoryAdjustmentListDetailed Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // Passes all three values through unchanged, so a caller can combine a row limit with
            // either an ID list or a filter.
            var Parms = new Criteria(Filter, IDList, MaxRecords);
            return (PartInventoryAdjustmentListDetailed)DataPortal.Fetch(Parms);
        }

        /// <summary>
        /// Returns a populated list of BLL.PartInventoryAdjustmentListDetailed.PartInventoryAdjustmentListDetailedInfo objects
        /// </summary>
        /// <param name="xmlCriteria"></param>
        /// <returns></returns>
        public static PartInventoryAdjustmentListDetailed GetList(string xmlCriteria)
        {
            // The null ID list selects filter mode, and -1 turns off the TOP limit.
            var Parms = new Criteria(xmlCriteria, null, -1);
            return (PartInventoryAdjustmentListDetailed)DataPortal.Fetch(Parms);
        }

        public static PartInventoryAdjustmentListDetailed GetListForSingleItem(Guid PartInventoryAdjustmentID)
        {
            // Wraps the single ID in a one-item list so it follows the ID-list path.
            return GetListFromIDList(new List<Guid>() { PartInventoryAdjustmentID });
        }



        public static PartInventoryAdjustmentListDetailed GetListFromIDList(List<Guid> IDList)
        {
            //return empty list if list empty (user must know this or a select all will come back)
            if (IDList.Count == 0) { return new PartInventoryAdjustmentListDetailed(); }
            // An empty CriteriaXML is passed, so only sort-order handling sees it in the ID-list
            // branch.
            var Parms = new Criteria(string.Empty, IDList, -1);
            return (PartInventoryAdjustmentListDetailed)DataPortal.Fetch(Parms);
        }

        /// <summary>
        /// Return an empty list
        /// </summary>
        /// <returns></returns>
        public static PartInventoryAdjustmentListDetailed GetEmptyList()
        {
            // Built directly, so no database round trip occurs.
            return new PartInventoryAdjustmentListDetailed();
        }

        #region DataPortal


        protected override void DataPortal_Fetch(object Criteria)
        {
            var crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                DBCommandWrapper cmd = null;

                // The RIGHT OUTER JOIN keeps adjustments that have no items; their item, part and
                // warehouse columns come back null. The serial join can yield one row per serial
                // of an item. AID and ACREATOR are aliased to APIAID and APIACREATOR because the
                // joined tables have their own AID columns, and the reader looks columns up by
                // these names.
                string strSQL = @"SELECT  ~MAXRECS~ APARTINVENTORYADJUSTMENT.AID AS APIAID, APARTINVENTORYADJUSTMENT.ACREATOR AS APIACREATOR,   APARTINVENTORYADJUSTMENT.ADATEADJUSTED,   APARTINVENTORYADJUSTMENT.AADJUSTMENTNUMBER,   APARTINVENTORYADJUSTMENT.AREASONFORADJUSTMENT,   APARTWAREHOUSE.ANAME AS APARTWAREHOUSENAME, APARTWAREHOUSE.AID AS APARTWAREHOUSEID,   AVENDOR.ANAME AS AMANUFACTURERNAME, APART.ANAME AS APARTNAME, APART.AID AS APARTID,    APART.APARTNUMBER, APART.AUPC,  APARTCATEGORY.ANAME AS APARTCATEGORYNAME,    APARTASSEMBLY.ANAME  AS APARTASSEMBLYNAME,   APARTINVENTORYADJUSTMENTITEM.AQUANTITYADJUSTMENT, ASERIALNUMBER,   AUSER.AFIRSTNAME, AUSER.ALASTNAME,   AUSER.AINITIALS, AUSER.AEMPLOYEENUMBER, AREGION.ANAME AS AREGIONNAME  FROM APARTINVENTORYADJUSTMENTITEM    APARTINVENTORYADJUSTMENTITEM   RIGHT OUTER JOIN APARTINVENTORYADJUSTMENT ON (APARTINVENTORYADJUSTMENTITEM.APARTINVENTORYADJUSTMENTID = APARTINVENTORYADJUSTMENT.AID)   LEFT OUTER JOIN AUSER ON (APARTINVENTORYADJUSTMENT.ACREATOR = AUSER.AID)   LEFT OUTER JOIN AREGION ON (AUSER.AREGIONID=AREGION.AID)   LEFT OUTER JOIN APARTSERIAL ON (APARTINVENTORYADJUSTMENTITEM.AID = APARTSERIAL.AADJUSTMENTID)   LEFT JOIN APART ON APARTINVENTORYADJUSTMENTITEM.APARTID = APART.AID     LEFT JOIN APARTWAREHOUSE ON APARTINVENTORYADJUSTMENTITEM.APARTWAREHOUSEID = APARTWAREHOUSE.AID     LEFT OUTER JOIN APARTASSEMBLY ON APART.APARTASSEMBLYID  = APARTASSEMBLY.AID   LEFT OUTER JOIN AVENDOR ON APART.AMANUFACTURERID = AVENDOR.AID    LEFT OUTER JOIN APARTCATEGORY ON APART.APARTCATEGORYID = APARTCATEGORY.AID ";



                //Are we fetching using a filter or list of ID's?
                if (crit.MaxRecords > 0)
                {
                    // For example, MaxRecords 50 turns "SELECT  ~MAXRECS~ ..." into "SELECT  TOP
                    // 50 ...".
                    strSQL = strSQL.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    // The placeholder must be removed even when there is no limit, or it would
                    // stay in the SQL text.
                    strSQL = strSQL.Replace("~MAXRECS~", "");
                }

                if (crit.IDList != null)
                {
                    //By ID list
                    StringBuilder sb = new StringBuilder();
                    sb.Append(" WHERE (aPartInventoryAdjustment.aID in (");
                    // Each ID is written as '{UPPERCASE-GUID}', followed by a comma.
                    foreach (Guid i in crit.IDList)
                    {
                        sb.Append("'");
                        sb.Append("{");
                        sb.Append(i.ToString().ToUpperInvariant());
                        sb.Append("}");
                        sb.Append("',");
                    }
                    // Drops the final character, which is the trailing comma after the last ID.
                    // For two IDs the clause reads WHERE (aPartInventoryAdjustment.aID in
                    // ('{A}','{B}')).
                    sb.Length = sb.Length - 1;
                    sb.Append(")) ");
                    // Sort columns still come from CriteriaXML, so ID-list fetches are unsorted
                    // unless Get supplied a filter.
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(strSQL + sb.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                }
                else
                {
                    //By Filter/Criteria
                    cmd = DBUtil.DB.GetSqlStringCommandWrapper(strSQL + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
                }


                // Reads through SafeDataReader with column names that match the aliases in the
                // SELECT.
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd));

                while (dr.Read())
                {

                    PartInventoryAdjustmentListDetailedInfo AListItem = new PartInventoryAdjustmentListDetailedInfo();


                    // The adjustment number is read as an integer and shown as text, paired with
                    // the adjustment ID for the button column.
                    AListItem.mAdjustmentNumber = new GridNameValueCellItem(dr.GetGuid("APIAID"), dr.GetInt32("AADJUSTMENTNUMBER").ToString(), RootObjectTypes.PartInventoryAdjustment);
                    AListItem.mReasonForAdjustment = dr.GetString("aReasonForAdjustment");
                    // The stored date is converted with DBUtil.ToLocal before it is kept.
                    AListItem.mDateAdjusted = DBUtil.ToLocal(dr.GetSmartDate("aDateAdjusted"));
                    // The creator's name parts, including the region name, are joined into one
                    // label. The global scheduleable-user display format decides how they are
                    // combined.
                    AListItem.mCreator = new GridNameValueCellItem(dr.GetGuid("APIACREATOR"), BLL.User.NameFormatter(dr.GetString("aFirstName"), dr.GetString("aLastName"), dr.GetString("aInitials"), dr.GetString("aEmployeeNumber"), dr.GetString("AREGIONNAME"), AyaBizUtils.GlobalSettings.DefaultScheduleableUserNameDisplayFormat), RootObjectTypes.User);
                    AListItem.mPartWarehouseID = new GridNameValueCellItem(dr.GetGuid("aPartWarehouseID"), dr.GetString("aPartWarehouseName"), RootObjectTypes.PartWarehouse);
                    // The part label is built from name, number, UPC, manufacturer, category and
                    // assembly, following the global part display format.
                    AListItem.mPartName = new GridNameValueCellItem(dr.GetGuid("APARTID"), Part.PartDisplayFormatter(dr.GetString("APARTNAME"), dr.GetString("aPARTNUMBER"), dr.GetString("aUPC"), dr.GetString("aMANUFACTURERNAME"), dr.GetString("aPARTCATEGORYNAME"), dr.GetString("aPARTASSEMBLYNAME"), AyaBizUtils.GlobalSettings.DefaultPartDisplayFormat), RootObjectTypes.Part);
                    AListItem.mQuantityAdjustment = dr.GetDecimal("aQuantityAdjustment");
                    AListItem.mPartSerial = dr.GetString("aSerialNumber");




                    this.InnerList.Add(AListItem);
                }
            }
            finally
            {
                // Closes the reader even when a read or formatting step throws; dr stays null if
                // the command itself failed.
                if (dr != null) { dr.Close(); }
            }

        }


        #endregion



    }

}
