/*
 * Reads the four stock figures stored for one part in one warehouse and exposes them as read-only
 * values. GetItem builds a Criteria holding the part, the warehouse and an optional transaction,
 * and the data portal hands it to DataPortal_Fetch, which runs one parameterised SELECT. When a
 * transaction is given, the read runs on it, so a caller that has just written the row inside that
 * transaction sees its own uncommitted values.
 */
using System;
using System.Data;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// PartByWarehouseInventoryValuesFetcher
    /// 
    /// Fetches the inventory values of one part in one warehouse,
    /// inside the caller's transaction where one is given.
	/// </summary>
	[Serializable()]
	public class PartByWarehouseInventoryValuesFetcher : ReadOnlyBase
	{

        #region Business Methods

        /// <summary>
        /// All four values stay 0 when no row matches the part and warehouse, because the fetch
        /// assigns them only after a successful Read.
        /// </summary>
        private decimal mQuantityOnHand;
        private decimal mQuantityOnOrder;
        private decimal mQtyOnOrderCommitted;
        private decimal mMinStockLevel;

        private PartByWarehouseInventoryValuesFetcher()
        { }

        public decimal QuantityOnHand
        {
            get { return mQuantityOnHand; }
        }

        public decimal QuantityOnOrder
        {
            get { return mQuantityOnOrder; }
        }

        public decimal QtyOnOrderCommitted
        {
            get { return mQtyOnOrderCommitted; }
        }

        public decimal MinStockLevel
        {
            get { return mMinStockLevel; }
        }

        #endregion

        #region Factory Methods

        /// <summary>
        /// tr may be null; the Criteria carries it only for the in-process fetch.
        /// </summary>
        public static PartByWarehouseInventoryValuesFetcher GetItem(Guid PartID, Guid PartWarehouseID, IDbTransaction tr)
        {
            return (PartByWarehouseInventoryValuesFetcher)DataPortal.Fetch(new Criteria(PartID, PartWarehouseID, tr));
        }

        /// <summary>The part's stock values in a warehouse, read outside any transaction.</summary>
        public static PartByWarehouseInventoryValuesFetcher GetItem(Guid PartID, Guid PartWarehouseID)
        {
            return GetItem(PartID, PartWarehouseID, null);
        }

        #endregion

        #region Data Access

        [Serializable()]
        private class Criteria
        {
            public Guid PartID;
            public Guid PartWarehouseID;
            /// <summary>
            /// Marked NonSerialized because a live transaction cannot be serialized; if the
            /// criteria is serialized, tr arrives as null and the read runs outside any
            /// transaction.
            /// </summary>
            [NonSerialized()]
            public IDbTransaction tr;
            public Criteria(Guid _PartID, Guid _PartWarehouseID, IDbTransaction _tr)
            {
                PartID = _PartID;
                PartWarehouseID = _PartWarehouseID;
                tr = _tr;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            GARRATO.Data.DBCommandWrapper command = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aQuantityOnHand, aQuantityOnOrder,aMinStockLevel, aQtyOnOrderCommitted FROM aPartByWarehouseInventory WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
            command.AddInParameter("@PartID", System.Data.DbType.Guid, crit.PartID);
            command.AddInParameter("@PartWarehouseID", System.Data.DbType.Guid, crit.PartWarehouseID);
            SafeDataReader dr = null;
            // Choosing the ExecuteReader overload by tr keeps the read on the caller's connection
            // and transaction when one exists.
            if (crit.tr != null)
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(command, crit.tr));
            else
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(command));
            try
            {
                // Only the first matching row is read; any further rows are ignored.
                if (dr.Read())
                {
                    mQuantityOnHand = dr.GetDecimal("aQuantityOnHand");
                    mQuantityOnOrder = dr.GetDecimal("aQuantityOnOrder");
                    mQtyOnOrderCommitted = dr.GetDecimal("aQtyOnOrderCommitted");
                    mMinStockLevel = dr.GetDecimal("aMinStockLevel");
                }
            }
            finally
            {
                // Closing in finally releases the reader even if a column read throws.
                dr.Close();
            }
        }

        #endregion

    }
}
