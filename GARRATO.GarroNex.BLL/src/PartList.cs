/*
 * Loads a read-only, serializable list of parts for grids and reports. Each row joins a part to
 * its category, manufacturer, wholesaler, alternative wholesaler, unit of measure and assembly.
 * Factories wrap their arguments in a private Criteria and call DataPortal.Fetch, which reaches
 * DataPortal_Fetch. That method picks one of two queries, opens a SafeDataReader through DBUtil
 * and copies each row into a PartListInfo added to InnerList. An explicit ID list, including IDs
 * gathered from work order item parts, takes the first query; a criteria XML filter with an
 * optional row limit takes the second, and both honour the XML's sort order.
 */
using CSLA;
using CSLA.Data;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlTypes;

namespace GARRATO.GarroNex.BLL
{
    [Serializable]
    public class PartList : ReadOnlyCollectionBase
    {

        /// <summary>
        /// One grid row. Linked columns are GridNameValueCellItem cells holding a related record's
        /// ID as value and its name or text as display. Plain columns are strings, decimals and
        /// flags copied straight from the part row.
        /// </summary>
        [Serializable]
        public struct PartListInfo
        {

            internal GridNameValueCellItem mName;
            internal GridNameValueCellItem mPartNumber;
            internal GridNameValueCellItem mPartCategory;
            internal GridNameValueCellItem mManufacturer;
            internal GridNameValueCellItem mWholesaler;
            internal GridNameValueCellItem mAlternativeWholesaler;
            internal GridNameValueCellItem mUnitOfMeasure;
            internal GridNameValueCellItem mPartAssembly;
            internal GridNameValueCellItem mUPC;
            internal string mManufacturerNumber;
            internal string mWholesalerNumber;
            internal string mAlternativeWholesalerNumber;
            internal decimal mCost;
            internal decimal mRetail;
            internal bool mTrackSerialNumber;
            internal bool mActive;
            internal string mNotes;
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

            /// <summary>
            /// Each SqlColumnName pair gives the SQL display column and the ID column behind the
            /// grid cell, here the part's name and its aID.
            /// </summary>
            [SqlColumnName("aPart.aName", "aPart.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_O_Part
            {
                get { return mName; }
            }

            [SqlColumnName("aPart.aPartNumber", "aPart.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_Part_Label_PartNumber
            {
                get { return mPartNumber; }
            }

            [SqlColumnName("aPartCategory.aName", "aPartCategory.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartCategory)]
            public GridNameValueCellItem LT_O_PartCategory
            {
                get { return mPartCategory; }
            }

            /// <summary>
            /// aManufacturers, aWholesalers and AALTERNATIVEWHOLESALERS are three aliases of the
            /// same AVENDOR table in the fetch query. These column names refer to those aliases, so
            /// the attribute strings and the query must stay in step.
            /// </summary>
            [SqlColumnName("aManufacturers.aName", "aManufacturers.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_ManufacturerID
            {
                get { return mManufacturer; }
            }

            [SqlColumnName("aWholesalers.aName", "aWholesalers.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_WholesalerID
            {
                get { return mWholesaler; }
            }

            [SqlColumnName("AALTERNATIVEWHOLESALERS.aName", "AALTERNATIVEWHOLESALERS.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_Part_Label_AlternativeWholesalerID
            {
                get { return mAlternativeWholesaler; }
            }

            [SqlColumnName("aUnitOfMeasure.aName", "aUnitOfMeasure.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.UnitOfMeasure)]
            public GridNameValueCellItem LT_O_UnitOfMeasure
            {
                get { return mUnitOfMeasure; }
            }

            [SqlColumnName("aPartAssembly.aName", "aPartAssembly.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.PartAssembly)]
            public GridNameValueCellItem LT_O_PartAssembly
            {
                get { return mPartAssembly; }
            }

            /// <summary>
            /// The UPC cell shows the UPC text but, like the name and part number, holds the part's
            /// own aID as its value.
            /// </summary>
            [SqlColumnName("aPart.aUPC", "aPart.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Part)]
            public GridNameValueCellItem LT_Part_Label_UPC
            {
                get { return mUPC; }
            }

            [Display(DisplayType.Text)]
            public string LT_Part_Label_ManufacturerNumber
            {
                get { return mManufacturerNumber; }
            }

            [Display(DisplayType.Text)]
            public string LT_Part_Label_WholesalerNumber
            {
                get { return mWholesalerNumber; }
            }

            [Display(DisplayType.Text)]
            public string LT_Part_Label_AlternativeWholesalerNumber
            {
                get { return mAlternativeWholesalerNumber; }
            }

            /// <summary>
            /// Cost and retail are read as decimals straight from aPart and only formatted as
            /// currency for display.
            /// </summary>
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

            [Display(DisplayType.TrueFalse, ShowInLite = false)]
            public bool LT_Part_Label_TrackSerialNumber
            {
                get { return mTrackSerialNumber; }
            }

            [Display(DisplayType.TrueFalse)]
            public bool LT_Part_Label_Active
            {
                get { return mActive; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom1
            {
                get { return mCustom1; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom2
            {
                get { return mCustom2; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom3
            {
                get { return mCustom3; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom4
            {
                get { return mCustom4; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom5
            {
                get { return mCustom5; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom6
            {
                get { return mCustom6; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom7
            {
                get { return mCustom7; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom8
            {
                get { return mCustom8; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom9
            {
                get { return mCustom9; }
            }

            [Display(DisplayType.Text, ShowInLite = false)]
            public string LT_Part_Label_Custom0
            {
                get { return mCustom0; }
            }

            /// <summary>
            /// Notes are loaded for every row but marked hidden for display.
            /// </summary>
            [Display(DisplayType.Hidden)]
            public string LT_Part_Label_Notes
            {
                get { return mNotes; }
            }

            /// <summary>
            /// Equality uses the part number cell's value, which is the part's aID, not the part
            /// number text. Two rows for the same part compare equal even when they come from
            /// separate fetches.
            /// </summary>
            public bool Equals(PartListInfo obj)
            {
                return mPartNumber.Value.Equals(obj.mPartNumber.Value);
            }

        }

        public PartListInfo this[int Item]
        {
            get { return (PartListInfo)this.List[Item]; }
        }

        /// <summary>
        /// Serializable so it can cross the DataPortal. A null IDList selects the filter query, and
        /// a MaxRecords of zero or less means no TOP clause.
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

        //Sets up list in a constructor, do not allow external construction by others
        protected PartList()
        {
        }

        //allow access to the string as an indexer via the item ID as a key
        public string this[Guid ItemID]
        {
            get
            {
                // Scans rows for the part ID and returns the part number text, not the name. An
                // unknown ID gives "Missing: " plus the ID.
                foreach (PartListInfo obj in List)
                {
                    if (obj.mPartNumber.Value == ItemID)
                        return obj.mPartNumber.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        public bool Contains(PartListInfo obj)
        {
            foreach (PartListInfo existingObj in List)
            {
                if (existingObj.Equals(obj))
                    return true;
            }
            return false;
        }

        //Used for reports
        public static string ReportKey { get { return "PartList"; } }

        //this is the SUMMARY report, so the detailed report for this
        //object is the other report type
        public static string DetailedReportKey { get { return ""; } }

        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.Part; } }
        public string LocaleKey { get { return "Part.Label.List"; } }

        /// <summary>
        /// Wraps the one ID in a single-element list and goes through the ID-list path, so neither
        /// a row limit nor the grid filter applies.
        /// </summary>
        public static PartList GetListForSingleItem(Guid PartID)
        {

            return GetListFromIDList(new List<Guid> { PartID });
        }

        //required for grid support

        public static Type ListRecordType { get { return typeof(PartListInfo); } }
        /// <summary>
        /// Names the LT_O_Part property, whose cell value is the part ID.
        /// </summary>
        public static string IDField { get { return "LT_O_Part"; } }
        public static string IDFieldDetailed { get { return PartList.IDField; } }

        //used internally by report
        internal static PartList Get(string Filter, int MaxRecords, List<Guid> IDList)
        {
            // When IDList is non-null, the fetch uses it and takes only the sort order from
            // Filter; MaxRecords limits only the filter path.
            return (PartList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }
        public static PartList GetList(string xmlCriteria)
        {
            return (PartList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }


        /// <summary>
        /// An empty ID list returns an empty collection without querying.
        /// </summary>
        public static PartList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
                return new PartList();

            return (PartList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static PartList GetEmptyList()
        {
            return new PartList();
        }

        /// <summary>
        /// Collects the PartID of each work order item part in order. A part used on several items
        /// is listed more than once, but the IN clause still returns it as one row. No parts means
        /// an empty list without a query.
        /// </summary>
        public static PartList GetListFromWorkorderItemParts(WorkorderItemParts wiparts)
        {
            List<Guid> workorderPartIDs = new List<Guid>();
            foreach (WorkorderItemPart woip in wiparts)
            {
                workorderPartIDs.Add(woip.PartID);
            }
            if (workorderPartIDs.Count == 0)
                return new PartList();

            return (PartList)DataPortal.Fetch(new Criteria("", workorderPartIDs, -1));
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria criteria = (Criteria)Criteria;

            SafeDataReader dr = null;

            // The ID-path query has no ~MAXRECS~ placeholder, so any row limit is dropped on this
            // path.
            if (criteria.IDList != null)
            {
                // Builds the IN list with each ID upper-cased and wrapped in braces and quotes,
                // e.g. "('{id1}','{id2}')" for two IDs.
                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                sb.Append(" WHERE (APART.aID in (");
                foreach (Guid id in criteria.IDList)
                {
                    sb.Append("'");
                    sb.Append("{");
                    sb.Append(id.ToString().ToUpperInvariant());
                    sb.Append("}");
                    sb.Append("',");
                }
                // Removes the comma left after the last ID before closing the brackets.
                sb.Length = sb.Length - 1;
                sb.Append(")) ");
                // LEFT OUTER JOINs keep parts that have no category, vendor, unit of measure or
                // assembly. AVENDOR is joined three times under different aliases so each vendor
                // role gets its own name and ID columns.
                dr = DBUtil.GetReaderFromSQLString("SELECT aPart.aID, aPart.aName, aPart.aPartNumber, aPartCategory.aName AS aPartCategoryName, aPartCategory.aID AS aPartCategoryID, aManufacturers.aName AS aManufacturerName, aManufacturers.aID AS aManufacturerID, aWholesalers.aName AS aWholesalerName, aWholesalers.aID AS aWholesalerID, aPart.aManufacturerNumber, aPart.aWholesalerNumber, AALTERNATIVEWHOLESALERS.aName AS AALTERNATIVEWHOLESALERNAME, AALTERNATIVEWHOLESALERS.aID AS AALTERNATIVEWHOLESALERID, aPart.AALTERNATIVEWHOLESALERNUMBER, aPart.aCost, aPart.aRetail, aUnitOfMeasure.aName AS aUnitOfMeasureName, aUnitOfMeasure.aID AS aUnitOfMeasureID, aPartAssembly.aName AS aPartAssemblyName, aPartAssembly.aID AS aPartAssemblyID, aPart.aUPC, aPart.aTrackSerialNumber, aPart.AACTIVE,  aPart.aCustom1,  aPart.aCustom2, aPart.aCustom3,  aPart.aCustom4,  aPart.aCustom5, aPart.aCustom6,  aPart.aCustom7, aPart.aCustom8,  aPart.aCustom9,  aPart.aCustom0, aPart.aNotes  FROM APART  LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID)  LEFT OUTER JOIN AVENDOR aManufacturers ON (APART.AMANUFACTURERID=aManufacturers.AID)  LEFT OUTER JOIN AVENDOR aWholesalers ON (APART.AWHOLESALERID=aWholesalers.AID)  LEFT OUTER JOIN AVENDOR AALTERNATIVEWHOLESALERS ON (APART.AALTERNATIVEWHOLESALERID=AALTERNATIVEWHOLESALERS.AID)  LEFT OUTER JOIN AUNITOFMEASURE ON (APART.AUNITOFMEASUREID=AUNITOFMEASURE.AID)  LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID) " + sb.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML));
            }
            else
            {
                // Same select list and joins as the ID path, followed by the grid filter and then
                // the sort order from the criteria XML.
                string sqlCommand = "SELECT ~MAXRECS~ aPart.aID, aPart.aName, aPart.aPartNumber, aPartCategory.aName AS aPartCategoryName, aPartCategory.aID AS aPartCategoryID, aManufacturers.aName AS aManufacturerName, aManufacturers.aID AS aManufacturerID, aWholesalers.aName AS aWholesalerName, aWholesalers.aID AS aWholesalerID, aPart.aManufacturerNumber, aPart.aWholesalerNumber, AALTERNATIVEWHOLESALERS.aName AS AALTERNATIVEWHOLESALERNAME, AALTERNATIVEWHOLESALERS.aID AS AALTERNATIVEWHOLESALERID, aPart.AALTERNATIVEWHOLESALERNUMBER, aPart.aCost, aPart.aRetail, aUnitOfMeasure.aName AS aUnitOfMeasureName, aUnitOfMeasure.aID AS aUnitOfMeasureID, aPartAssembly.aName AS aPartAssemblyName, aPartAssembly.aID AS aPartAssemblyID, aPart.aUPC, aPart.aTrackSerialNumber, aPart.AACTIVE,  aPart.aCustom1,  aPart.aCustom2, aPart.aCustom3,  aPart.aCustom4,  aPart.aCustom5, aPart.aCustom6,  aPart.aCustom7, aPart.aCustom8,  aPart.aCustom9,  aPart.aCustom0, aPart.aNotes  FROM APART  LEFT OUTER JOIN APARTASSEMBLY ON (APART.APARTASSEMBLYID=APARTASSEMBLY.AID)  LEFT OUTER JOIN AVENDOR aManufacturers ON (APART.AMANUFACTURERID=aManufacturers.AID)  LEFT OUTER JOIN AVENDOR aWholesalers ON (APART.AWHOLESALERID=aWholesalers.AID)  LEFT OUTER JOIN AVENDOR AALTERNATIVEWHOLESALERS ON (APART.AALTERNATIVEWHOLESALERID=AALTERNATIVEWHOLESALERS.AID)  LEFT OUTER JOIN AUNITOFMEASURE ON (APART.AUNITOFMEASUREID=AUNITOFMEASURE.AID)  LEFT OUTER JOIN APARTCATEGORY ON (APART.APARTCATEGORYID=APARTCATEGORY.AID) " + AyaBizUtils.GetGridColumnCriteria(criteria.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(criteria.CriteriaXML);

                // The placeholder is replaced after the filter and sort are appended. MaxRecords
                // 100 gives "SELECT TOP 100 aPart.aID, ...", while zero or -1 leaves no limit.
                if (criteria.MaxRecords > 0)
                    sqlCommand = sqlCommand.Replace("~MAXRECS~", "TOP " + criteria.MaxRecords.ToString());
                else
                    sqlCommand = sqlCommand.Replace("~MAXRECS~", "");

                dr = DBUtil.GetReaderFromSQLString(sqlCommand);
            }

            // Both branches open the reader before this try, so a failing query throws before the
            // finally runs and leaves no reader to close.
            try
            {
                while (dr.Read())
                {
                    PartListInfo info;

                    info = new PartListInfo();
                    // The name and part number cells both carry aID as value, so Equals and the
                    // Guid indexer work on the part ID whichever column is shown.
                    info.mName = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.Part);
                    info.mPartNumber = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aPartNumber"), RootObjectTypes.Part);
                    // Joined columns can be null for parts lacking the related record. They are
                    // read through CSLA's SafeDataReader, which returns default values for nulls
                    // instead of throwing.
                    info.mPartCategory = new GridNameValueCellItem(dr.GetGuid("aPartCategoryID"), dr.GetString("aPartCategoryName"), RootObjectTypes.PartCategory);
                    info.mManufacturer = new GridNameValueCellItem(dr.GetGuid("aManufacturerID"), dr.GetString("aManufacturerName"), RootObjectTypes.Vendor);
                    info.mWholesaler = new GridNameValueCellItem(dr.GetGuid("aWholesalerID"), dr.GetString("aWholesalerName"), RootObjectTypes.Vendor);
                    info.mAlternativeWholesaler = new GridNameValueCellItem(dr.GetGuid("AALTERNATIVEWHOLESALERID"), dr.GetString("AALTERNATIVEWHOLESALERNAME"), RootObjectTypes.Vendor);
                    info.mUnitOfMeasure = new GridNameValueCellItem(dr.GetGuid("aUnitOfMeasureID"), dr.GetString("aUnitOfMeasureName"), RootObjectTypes.UnitOfMeasure);
                    info.mPartAssembly = new GridNameValueCellItem(dr.GetGuid("aPartAssemblyID"), dr.GetString("aPartAssemblyName"), RootObjectTypes.PartAssembly);
                    info.mUPC = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aUPC"), RootObjectTypes.Part);
                    info.mManufacturerNumber = dr.GetString("aManufacturerNumber");
                    info.mWholesalerNumber = dr.GetString("aWholeSalerNumber");
                    info.mAlternativeWholesalerNumber = dr.GetString("AALTERNATIVEWHOLESALERNUMBER");
                    info.mCost = dr.GetDecimal("aCost");
                    info.mRetail = dr.GetDecimal("aRetail");
                    // Flags are read as booleans for the TrueFalse grid columns.
                    info.mTrackSerialNumber = dr.GetBoolean("aTrackSerialNumber");
                    info.mActive = dr.GetBoolean("AACTIVE");
                    info.mCustom0 = dr.GetString("aCustom0");
                    info.mCustom1 = dr.GetString("aCustom1");
                    info.mCustom2 = dr.GetString("aCustom2");
                    info.mCustom3 = dr.GetString("aCustom3");
                    info.mCustom4 = dr.GetString("aCustom4");
                    info.mCustom5 = dr.GetString("aCustom5");
                    info.mCustom6 = dr.GetString("aCustom6");
                    info.mCustom7 = dr.GetString("aCustom7");
                    info.mCustom8 = dr.GetString("aCustom8");
                    info.mCustom9 = dr.GetString("aCustom9");
                    info.mNotes = dr.GetString("aNotes");
                    // The struct is boxed as a copy when added to InnerList, so every field must
                    // be set before this call; later changes to info would not reach the list.
                    InnerList.Add(info);
                }
            }
            finally
            {
                // Closes the reader whether the loop finishes or a column read throws.
                if (dr != null)
                {
                    dr.Close();
                }
            }
        }

    }
}
