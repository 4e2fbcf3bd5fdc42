/*
 * Loads regions as read-only grid rows, each holding the region's name and ID as one cell plus its
 * active flag. GetList passes the grid's criteria XML through the data portal to DataPortal_Fetch,
 * which turns it into WHERE and ORDER BY clauses. The indexers and Contains then search the loaded
 * rows by region ID.
 */
using System;
using System.Collections.Generic;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Read only list of regions (grid list)
    /// </summary>
    [Serializable()]
    public class RegionList : ReadOnlyCollectionBase
    {
        [Serializable()]
        public struct RegionListInfo
        {
            internal GridNameValueCellItem mName;
            internal bool mActive;

            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_Region_Label_Name { get { return mName; } }

            [Display(DisplayType.TrueFalse)]
            public bool LT_Region_Label_Active { get { return mActive; } }

            /// <summary>
            /// Two rows are equal when their region IDs match, whatever their names or active
            /// flags.
            /// </summary>
            public bool Equals(RegionListInfo obj)
            {
                return mName.Value.Equals(obj.mName.Value);
            }
        }

        [Serializable()]
        private class Criteria
        {
            /// <summary>
            /// The grid's search-form XML, which supplies both the filter and the sort order of the
            /// query.
            /// </summary>
            public string CriteriaXML;
            public Criteria(string _CriteriaXML)
            {
                CriteriaXML = _CriteriaXML;
            }
        }

        protected RegionList()
        {
        }

        public RegionListInfo this[int Item] { get { return (RegionListInfo)List[Item]; } }

        /// <summary>
        /// Name of the region with the ID given
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (RegionListInfo i in this.List)
                {
                    // Returns the display name of the first row with that ID. An unknown ID gives
                    // the text "Missing: " followed by the ID, instead of null.
                    if (i.mName.Value == ItemID) return i.mName.Display;
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        public bool Contains(RegionListInfo obj)
        {
            foreach (RegionListInfo i in this.List)
            {
                if (i.Equals(obj)) return true;
            }
            return false;
        }

        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.Region; } }
        public static Type ListRecordType { get { return typeof(RegionListInfo); } }
        /// <summary>
        /// Names the property of RegionListInfo that carries the ID cell used as the grid link.
        /// </summary>
        public static string IDField { get { return "LT_Region_Label_Name"; } }

        public static RegionList GetList(string xmlCriteria)
        {
            return (RegionList)DataPortal.Fetch(new Criteria(xmlCriteria));
        }

        /// <summary>
        /// Builds an empty list without touching the database.
        /// </summary>
        public static RegionList GetEmptyList()
        {
            return new RegionList();
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // No row limit or region filter is added. Every region matching the criteria XML is
            // returned, in its sort order.
            string strSelect = "SELECT aRegion.aID, aRegion.aName, aRegion.AACTIVE FROM aRegion "
                + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML);
            using (SafeDataReader dr = DBUtil.GetReaderFromSQLString(strSelect))
            {
                while (dr.Read())
                {
                    RegionListInfo i = new RegionListInfo();
                    i.mName = new GridNameValueCellItem(dr.GetGuid("aID"), dr.GetString("aName"), RootObjectTypes.Region);
                    i.mActive = dr.GetBoolean("AACTIVE");
                    InnerList.Add(i);
                }
            }
        }
    }
}
