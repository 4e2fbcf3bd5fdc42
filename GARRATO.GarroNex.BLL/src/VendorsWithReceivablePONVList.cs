/*
 * Loads the vendors that have at least one purchase order in either of the two open-for-receiving
 * statuses and exposes them as key/value pairs for binding. GetList runs one query, fills a new
 * instance once and returns it; nothing refreshes the list afterwards.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Vendors (id, name) that have purchase orders open for receiving (ordered or partly received);
    /// written from its caller, the receipt's vendor selector. BindableList holds DictionaryEntry items.
    /// </summary>
    [Serializable()]
    public class VendorsWithReceivablePONVList
    {
        /// <summary>
        /// Each entry keys on the vendor ID as a string and holds the vendor name as the value, in
        /// vendor-name order.
        /// </summary>
        private List<DictionaryEntry> mList = new List<DictionaryEntry>();

        protected VendorsWithReceivablePONVList() { }

        public List<DictionaryEntry> BindableList
        {
            get { return mList; }
        }

        public static VendorsWithReceivablePONVList GetList()
        {
            VendorsWithReceivablePONVList l = new VendorsWithReceivablePONVList();
            // DISTINCT collapses a vendor with several qualifying orders into one row, and the OR
            // admits both open statuses.
            DBCommandWrapper cm = DBUtil.GetCommandFromSQL(
                "SELECT DISTINCT aVendor.aID, aVendor.aName FROM aVendor INNER JOIN aPurchaseOrder " +
                "ON aPurchaseOrder.aVendorID = aVendor.aID " +
                "WHERE aPurchaseOrder.aStatus = @ORDERED OR aPurchaseOrder.aStatus = @PARTIAL ORDER BY aVendor.aName");
            // Both enum values are cast to short and passed as Int16 parameters.
            cm.AddInParameter("@ORDERED", DbType.Int16, (short)PurchaseOrderStatus.OpenOrdered);
            cm.AddInParameter("@PARTIAL", DbType.Int16, (short)PurchaseOrderStatus.OpenPartialReceived);
            SafeDataReader dr = null;
            try
            {
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));
                while (dr.Read())
                    l.mList.Add(new DictionaryEntry(dr.GetGuid(0).ToString(), dr.GetString(1)));
            }
            finally
            {
                // The reader is closed even if a read throws; an empty result gives an empty list.
                if (dr != null)
                    dr.Close();
            }
            return l;
        }
    }
}
