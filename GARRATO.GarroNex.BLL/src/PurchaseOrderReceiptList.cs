using System;
using CSLA;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{    
    /// <summary>
    /// PurchaseOrderReceiptList (Read Only collection)
    /// </summary>
    [Serializable()]
	public class PurchaseOrderReceiptList : ReadOnlyCollectionBase
    {
        [Serializable()]
        private class Criteria
        {
            public System.Collections.Generic.List<Guid> IDList;
            public String CriteriaXML;
            public int MaxRecords;

            public Criteria(String _CriteriaXML, System.Collections.Generic.List<Guid> _IDList, int _MaxRecords)
            {
                CriteriaXML = _CriteriaXML;
                IDList = _IDList;
                MaxRecords = _MaxRecords;
            }
        }

        [Serializable()]
        public struct PurchaseOrderReceiptListInfo
        {
            //Identifier rule - if it appears in data dictionary it's got a dbname
            //And UI transport dictionary name must match everywhere in UI or can't be globally translated
            //So if in ANY result lists it should be named here and globally the same everywhere
            //this means embedded object id's for instance will be named LT_ or O_ by consistency not by reality in List
            //anything local to this BLL is fair game

            internal GridNameValueCellItem mVendor;
            internal SmartDate mReceivedDate;
            internal Guid mID;

            internal GridNameValueCellItem mReceipt;

            [Display(DisplayType.Hidden)]
            public Guid ID { get { return mID; } }

            [SqlColumnName("aVendor.aName", "aVendor.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_O_Vendor { get { return mVendor; } }

            [Display(DisplayType.DateTime)]
            public Object LT_PurchaseOrderReceipt_Label_ReceivedDate { get { return mReceivedDate.DBValue; } }


            [SqlColumnName("grid", "aPurchaseOrderReceipt.aID")]
            [Display(DisplayType.Button, RootObjectType = RootObjectTypes.Vendor)]
            public GridNameValueCellItem LT_O_PurchaseOrderReceipt { get { return mReceipt; } }

            public bool Equals(PurchaseOrderReceiptListInfo obj)
            {
                return this.mID.Equals(obj.mID);
            }
        }

        #region Business Methods

        protected PurchaseOrderReceiptList() { }// prevent direct creation

        public PurchaseOrderReceiptListInfo this[int Item]
        {
            get
            {
                return (PurchaseOrderReceiptListInfo)List[Item];
            }
        }

        public string this[System.Guid ItemID]
        {
            get
            {
                foreach (PurchaseOrderReceiptListInfo li in List)
                {
                    if (li.mID == ItemID)
                        return li.ToString();
                }
                return "Missing: " + ItemID.ToString();
            }
        }

        public bool Contains(PurchaseOrderReceiptListInfo obj)
        {
            foreach (PurchaseOrderReceiptListInfo test in List)
                if (test.Equals(obj))
                    return true;

            return false;
        }
        #endregion

        #region UI HELPER PROPERTIES AND METHODS

        //UI REPORTING SERVICES CRITERIA
        public static string ReportKey { get { return "PurchaseOrderReceiptList"; } }
        //2.0 DETAILED CUSTOM REPORT
        public static string DetailedReportKey { get { return ""; } }
        
        
        
        
        //RMS GRID BUSINESS HELPER PROPERTIES
        //Base this object maps to in results ie RootObjectType enums
        public static RootObjectTypes BaseObjectType { get { return RootObjectTypes.PurchaseOrderReceiptItem; } }
        // GRID NAME LOCALE key
        public string LocaleKey { get { return "UI.Go.Inventory.PurchaseOrderReceipts"; } }

        //Record type for getting collections
        public static Type ListRecordType { get { return typeof(PurchaseOrderReceiptListInfo); } }

        //Identifier rule - if it appears in data dictionary it's got a dbname
        //And UI transport dictionary name must match everywhere in UI or can't be globally translated
        //So if in ANY result lists it should be named here and globally the same everywhere
        //this means embedded object id's for instance will be named LT_ or O_ by consistency not by reality in List
        //anything local to this BLL is fair game

        //which is the id field for this type?
        public static string IDField { get { return "LT_O_PurchaseOrderReceipt"; } }
        //which is the id field for the detailed class type?
        public static string IDFieldDetailed { get {return IDField;} }

        #region UI HELPER METHODS

        internal static PurchaseOrderReceiptList Get(String Filter, int MaxRecords, System.Collections.Generic.List<Guid> IDList)
        {
            return (PurchaseOrderReceiptList)DataPortal.Fetch(new Criteria(Filter, IDList, MaxRecords));
        }

        /// <summary>
        /// Gets a standard filtered list
        /// </summary>
        public static PurchaseOrderReceiptList GetList(String xmlCriteria)
        {
            return (PurchaseOrderReceiptList)DataPortal.Fetch(new Criteria(xmlCriteria, null, -1));
        }

        //Fetch for a single item - used by window handler to update single from a list or detail item
        public static PurchaseOrderReceiptList GetListForSingleItem(Guid PurchaseOrderReceiptID)
        {
            return GetListFromIDList(new System.Collections.Generic.List<Guid>(new Guid[] { PurchaseOrderReceiptID }));
        }

        //Fetch for a list of items by id
        public static PurchaseOrderReceiptList GetListFromIDList(System.Collections.Generic.List<Guid> IDList)
        {
            if (IDList.Count == 0)
                return new PurchaseOrderReceiptList();
            else
                return (PurchaseOrderReceiptList)DataPortal.Fetch(new Criteria("", IDList, -1));
        }

        //fetch that returns an empty list for preloading
        public static PurchaseOrderReceiptList GetEmptyList()
        {
            return new PurchaseOrderReceiptList();
        }

        #endregion UI HELPER METHODS

        #endregion //UI HELPER PROPERTIES AND METHODS

        //Private stuff
        #region DATA ACCESS

        /// <summary>
        /// Criteria driven generic fetch grid list
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            String Open = LocalizedTextTable.GetLocalizedTextDirect("UI.Command.Open");

            Criteria crit = (Criteria)Criteria;

            string q = "SELECT ~MAXRECS~ aPurchaseOrderReceipt.aID"+
                ", aPurchaseOrderReceipt.aReceivedDate"+
                ", aVendor.aID AS aVendorID, aVendor.aName AS aVendorName" +
                " FROM aPurchaseOrderReceipt" +
                " LEFT OUTER JOIN aVendor ON aPurchaseOrderReceipt.aVendorID = aVendor.aID ";

            if (crit.MaxRecords > 0)
                q = q.Replace("~MAXRECS~", "TOP " + crit.MaxRecords.ToString());
            else
                q = q.Replace("~MAXRECS~", "");

            DBCommandWrapper cm = null;
            if (crit.IDList != null)
            {
                System.Text.StringBuilder sbIN = new System.Text.StringBuilder();
                sbIN.Append(" WHERE (aPurchaseOrderReceipt.aID in (");
                foreach (Guid gItem in crit.IDList)
                {
                    sbIN.Append("'");
                    sbIN.Append("{");
                    sbIN.Append(gItem.ToString().ToUpperInvariant());
                    sbIN.Append("}");
                    sbIN.Append("',");
                }
                sbIN.Length = sbIN.Length - 1;
                sbIN.Append(")) ");
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + sbIN.ToString() + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
            }
            else
            {
                cm = DBUtil.DB.GetSqlStringCommandWrapper(q + AyaBizUtils.GetGridColumnCriteria(crit.CriteriaXML, true) + " " + AyaBizUtils.GetGridSortOrderColumns(crit.CriteriaXML));
            }

            using (CSLA.Data.SafeDataReader dr = new CSLA.Data.SafeDataReader(DBUtil.DB.ExecuteReader(cm)))
            {
                while (dr.Read())
                {
                    PurchaseOrderReceiptListInfo li;
                    li = new PurchaseOrderReceiptListInfo();
                    li.mID = dr.GetGuid("aID");
                    li.mReceivedDate = DBUtil.ToLocal(dr.GetSmartDate("aReceivedDate"));
                    li.mVendor = new GridNameValueCellItem(dr.GetGuid("aVendorID"), dr.GetString("aVendorName"), RootObjectTypes.Vendor);
                    li.mReceipt = new GridNameValueCellItem(dr.GetGuid("aID"), Open, RootObjectTypes.PurchaseOrderReceiptItem);
                    this.InnerList.Add(li);
                }
            }
        }

        #endregion

    }
}
