/*
 * Builds a read-only list of the serial numbers of one part that are marked available in one
 * warehouse, each held as an ID and text pair. GetList passes the part and warehouse to the data
 * portal, and DataPortal_Fetch fills the list with one query ordered by serial number.
 */
using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Pick list of the serial numbers of a part that are available in one warehouse
    /// </summary>
    [Serializable()]
    public class PartSerialPickList : ReadOnlyCollectionBase
    {

        [Serializable()]
        public struct PartSerialPickListInfo
        {
            internal Guid mID;
            internal string mSerialNumber;

            public Guid ID { get { return mID; } }
            public string SerialNumber { get { return mSerialNumber; } }

            /// <summary>
            /// Compares by ID only; two entries with the same ID but different text count as equal.
            /// </summary>
            public bool Equals(PartSerialPickListInfo obj)
            {
                return this.ID.Equals(obj.ID);
            }
        }

        [Serializable()]
        private class Criteria
        {
            public Guid PartID;
            public Guid PartWarehouseID;
            public Criteria(Guid _PartID, Guid _PartWarehouseID)
            {
                PartID = _PartID;
                PartWarehouseID = _PartWarehouseID;
            }
        }

        protected PartSerialPickList()
        {
        }

        public PartSerialPickListInfo this[int Item] { get { return (PartSerialPickListInfo)List[Item]; } }

        /// <summary>
        /// Linear scan that uses the ID-only Equals above.
        /// </summary>
        public bool Contains(PartSerialPickListInfo obj)
        {
            foreach (PartSerialPickListInfo i in this.List)
            {
                if (i.Equals(obj)) return true;
            }
            return false;
        }

        public static PartSerialPickList GetList(Guid PartID, Guid PartWarehouseID)
        {
            return (PartSerialPickList)DataPortal.Fetch(new Criteria(PartID, PartWarehouseID));
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            GARRATO.Data.DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(
                "SELECT aID, aSerialNumber FROM aPartSerial WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID) AND (AAVAILABLE = @True) ORDER BY aSerialNumber");
            cmd.AddInParameter("@PartID", System.Data.DbType.Guid, crit.PartID);
            cmd.AddInParameter("@PartWarehouseID", System.Data.DbType.Guid, crit.PartWarehouseID);
            // Availability is passed as a Boolean parameter rather than written as a literal in
            // the SQL.
            cmd.AddInParameter("@True", System.Data.DbType.Boolean, true);
            // The using block disposes the reader even when a row read throws.
            using (SafeDataReader dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cmd)))
            {
                while (dr.Read())
                {
                    PartSerialPickListInfo i = new PartSerialPickListInfo();
                    i.mID = dr.GetGuid("aID");
                    i.mSerialNumber = dr.GetString("aSerialNumber");
                    // Entries keep the order of the query, which is ascending serial number text.
                    InnerList.Add(i);
                }
            }
        }
    }
}
