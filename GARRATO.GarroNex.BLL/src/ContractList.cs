/*
 * Provides a read-only, grid-ready list of contracts with their region, flags, parts discount,
 * notes and ten custom text fields. The static factories wrap their arguments in a private
 * Criteria and call DataPortal.Fetch, which runs DataPortal_Fetch to build one SELECT from either
 * an explicit ID list or grid criteria XML, then adds one ContractListInfo struct per row. Callers
 * read rows by position or a contract's name by ID, while the static keys and ListRecordType
 * describe the list to reporting and grid code.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;
using DevExpress.XtraPrinting;
using System.Data.SqlClient;
using System.Reflection;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// ContractList  (Read Only list).
    /// </summary>
    [Serializable()]
    public class ContractList : ReadOnlyCollectionBase
    {

        #region   Properties

        #endregion

        #region Factory Methods
        /// <summary>
        /// Protected so instances come from the factory methods or DataPortal; GetEmptyList and
        /// GetListFromIDList call it directly to return a list with no rows and no database call.
        /// </summary>
        protected ContractList()
        {
        }

        public ContractListInfo this[Int32 Item]
        {
            get { return ((ContractListInfo)(List[Item])); }
        }

        /// <summary>
        /// Scans the rows one by one, matching on the contract ID held in mName, and returns that
        /// contract's display name. When no row matches it returns "Missing: " followed by the
        /// GUID, so callers get text rather than null or an exception.
        /// </summary>
        public string this[Guid ItemID]
        {
            get
            {
                foreach (ContractListInfo ContractItem in List)
                {
                    if (ContractItem.mName.Value == ItemID)
                    {
                        return ContractItem.mName.Display;
                    }
                }
                return "Missing: " + ItemID.ToString();
            }
        }
        /// <summary>
        /// Uses ContractListInfo.Equals, which compares only contract IDs, so a row with the same
        /// ID counts as present even if its other fields differ.
        /// </summary>
        public bool Contains(ContractListInfo obj)
        {
            foreach (ContractListInfo ContractItem in this)
            {
                if (ContractItem.Equals(obj))
                {
                    return true;
                }
            }
            return false;
        }

        public static System.String ReportKey
        {
            get { return "ContractList"; }
        }

        public static System.String DetailedReportKey
        {
            get { return ""; }
        }

        public static RootObjectTypes BaseObjectType
        {
            get { return RootObjectTypes.Contract; }
        }

        public System.String LocaleKey
        {
            get { return "Contract.Label.List"; }
        }
        public static System.Type ListRecordType
        {
            get { return typeof(ContractListInfo); }
        }

        public static System.String IDField
        {
            get { return "LT_O_Contract"; }
        }

        public static System.String IDFieldDetailed
        {
            get { return IDField; }
        }

        /// <summary>
        /// Unlike GetList, passes MaxRecords through, so a positive value adds a TOP limit, but
        /// only when IDList is null.
        /// </summary>
        internal static ContractList Get(String Filter, int MaxRecords, List<Guid> IDList)
        {
            return (ContractList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        public static ContractList GetList(String xmlCriteria)
        {
            return (ContractList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        /// <summary>
        /// An empty ID list returns an empty list without a fetch. IDList must not be null, since
        /// its Count is read first.
        /// </summary>
        public static ContractList GetListFromIDList(List<Guid> IDList)
        {
            if (IDList.Count == 0)
            {
                return new ContractList();
            }
            return (ContractList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        public static ContractList GetEmptyList()
        {
            return new ContractList();
        }
        #endregion

        #region Data Access
        /// <summary>
        /// DataPortal.Fetch creates and fills an object of this class's enclosing type, so Criteria
        /// must stay nested in ContractList. It is serializable so it can travel to a remote data
        /// portal.
        /// </summary>
        [Serializable()]
        private class Criteria
        {
            public List<Guid> IDList;
            public string CriteriaXML;
            public int MaxRecords;

            public Criteria(String _CriteriaXML, List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        // called to load data from the database
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            SafeDataReader dr = null;
            try
            {
                StringBuilder SB = new StringBuilder();
                // ~MAXRECS~ sits right after SELECT and is replaced below with a TOP clause or
                // nothing. The LEFT OUTER JOIN keeps contracts that have no region.
                SB.Append("SELECT ~MAXRECS~ aContract.aID AS aContractID, aContract.aName AS aContractName, aContract.AACTIVE,  aContract.aRegionID, aRegion.aName AS aRegionName,  aContract.aCustom1,  aContract.aCustom2, aContract.aCustom3,  aContract.aCustom4,  aContract.aCustom5, aContract.aCustom6,  aContract.aCustom7, aContract.aCustom8,  aContract.aCustom9,  aContract.aCustom0, aDiscountParts, aContractRatesOnly,aNotes FROM aContract LEFT OUTER JOIN aRegion ON aContract.aRegionID = aRegion.aID ");

                if (crit.IDList != null)
                {
                    //fetch only the requested contracts
                    SB.Append(" WHERE aContract.aID in (");
                    // Each ID is written upper-case inside braces and quotes, followed by a comma.
                    foreach (Guid ContractID in crit.IDList)
                    {
                        SB.Append("'{");
                        SB.Append(ContractID.ToString().ToUpperInvariant());
                        SB.Append("}',");
                    }
                    // Drops the comma after the last ID, so '{A}','{B}', becomes '{A}','{B}'
                    // before the closing parenthesis.
                    SB.Length = SB.Length - 1;
                    SB.Append(") ");
                }
                else
                {
                    SB.Append(AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true));
                }


                // The sort clause is appended in both branches, so ID-list fetches also follow the
                // criteria's column sort.
                SB.Append(" " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));

                // Example: GetList passes -1, so the placeholder is simply removed; Get with
                // MaxRecords 100 and no ID list gives SELECT TOP 100; with an ID list any limit is
                // dropped, so every requested contract can come back.
                if (crit.IDList == null && crit.MaxRecords > 0)
                {
                    SB.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
                }
                else
                {
                    SB.Replace("~MAXRECS~", "");
                }

                string sqlCommand = SB.ToString();

                // The finished statement goes through DBUtil.AddRegionFilter for the aContract
                // table before a reader is opened on it.
                dr = DBUtil.GetReaderFromSQLString(DBUtil.AddRegionFilter(sqlCommand, "aContract", ""));
                while (dr.Read())
                {
                    // Every field of the struct is assigned before Add, because C# requires a
                    // struct local to be fully assigned before use; a new field added to
                    // ContractListInfo must also be set here.
                    ContractListInfo temp;
                    temp.mName = new GridNameValueCellItem(dr.GetGuid("aContractID"), dr.GetString("aContractName"), RootObjectTypes.Contract);
                    temp.mRegion = new GridNameValueCellItem(dr.GetGuid("aRegionID"), dr.GetString("aRegionName"), RootObjectTypes.Region);
                    temp.mActive = dr.GetBoolean("AACTIVE");
                    temp.mCustom0 = dr.GetString("aCustom0");
                    temp.mCustom1 = dr.GetString("aCustom1");
                    temp.mCustom2 = dr.GetString("aCustom2");
                    temp.mCustom3 = dr.GetString("aCustom3");
                    temp.mCustom4 = dr.GetString("aCustom4");
                    temp.mCustom5 = dr.GetString("aCustom5");
                    temp.mCustom6 = dr.GetString("aCustom6");
                    temp.mCustom7 = dr.GetString("aCustom7");
                    temp.mCustom8 = dr.GetString("aCustom8");
                    temp.mCustom9 = dr.GetString("aCustom9");
                    temp.mDiscountParts = dr.GetDecimal("aDiscountParts");
                    temp.mContractRatesOnly = dr.GetBoolean("aContractRatesOnly");
                    temp.mNotes = dr.GetString("aNotes");
                    this.InnerList.Add(temp);
                }

            }
            finally
            {
                if (dr != null)
                    dr.Close();
            }
        }
        #endregion

        #region list item structure
        /// <summary>
        /// Each public property is a grid column: SqlColumnName links it to the SQL columns behind
        /// it and Display picks how the cell renders. The internal m-fields behind them are filled
        /// by DataPortal_Fetch.
        /// </summary>
        [Serializable()]
        public struct ContractListInfo
        {
            [SqlColumnName("aContract.aName", "aContract.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Contract)]
            public GridNameValueCellItem LT_O_Contract { get { return mName; } }
            /// <summary>
            /// Holds the contract ID as Value and the name as Display; the ID is what Equals and
            /// the GUID indexer match on.
            /// </summary>
            internal GridNameValueCellItem mName;

            //If custom is modified here add a case to "unused" generic list sort in NavigationGridList

            [Display(DisplayType.TrueFalse)]
            public Boolean LT_Contract_Label_Active { get { return mActive; } }
            internal Boolean mActive;

            [Display(DisplayType.Percentage)]
            public Decimal LT_Contract_Label_DiscountParts { get { return mDiscountParts; } }
            internal Decimal mDiscountParts;

            [Display(DisplayType.TrueFalse)]
            public Boolean LT_Contract_Label_ContractRatesOnly { get { return mContractRatesOnly; } }
            internal Boolean mContractRatesOnly;


            [SqlColumnName("grid")]
            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Notes { get { return mNotes; } }
            internal String mNotes;

            [SqlColumnName("aRegion.aName", "aRegion.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Region)]
            public GridNameValueCellItem LT_O_Region { get { return mRegion; } }
            internal GridNameValueCellItem mRegion;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom1 { get { return mCustom1; } }
            internal string mCustom1;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom2 { get { return mCustom2; } }
            internal string mCustom2;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom3 { get { return mCustom3; } }
            internal string mCustom3;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom4 { get { return mCustom4; } }
            internal string mCustom4;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom5 { get { return mCustom5; } }
            internal string mCustom5;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom6 { get { return mCustom6; } }
            internal string mCustom6;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom7 { get { return mCustom7; } }
            internal string mCustom7;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom8 { get { return mCustom8; } }
            internal string mCustom8;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom9 { get { return mCustom9; } }
            internal string mCustom9;

            [Display(DisplayType.Text)]
            public String LT_Contract_Label_Custom0 { get { return mCustom0; } }
            internal string mCustom0;

            /// <summary>
            /// This is an overload, not an override of object.Equals. It compares only contract IDs
            /// and is chosen when the argument is typed ContractListInfo, as in Contains.
            /// </summary>
            public Boolean Equals(ContractListInfo obj)
            {
                return mName.Value.Equals(obj.mName.Value);
            }


        }
        #endregion


    }
}
