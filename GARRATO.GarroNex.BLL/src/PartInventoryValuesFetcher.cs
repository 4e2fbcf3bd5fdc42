using System;
using CSLA;
using CSLA.Data;

namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// PartInventoryValuesFetcher
    /// 
    /// Used to fetch just the quantity on hand and quantity on order for 
    /// a single item.	Used typically by item manager and service engine and travel engine and 
    /// convenient single point to get this information quickly.
	/// </summary>
	[Serializable()]
	public class PartInventoryValuesFetcher : ReadOnlyBase
	{

        #region Business Methods

        private decimal mQuantityOnHand;
        private decimal mQuantityOnOrder;
        private decimal mQtyOnOrderCommitted;
        private decimal mMinStockLevel;
        

        private PartInventoryValuesFetcher()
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

        public static PartInventoryValuesFetcher GetItem(Guid PartID)
        {
            return (PartInventoryValuesFetcher)DataPortal.Fetch(new Criteria(PartID));
        }

        #endregion

        #region Data Access

        [Serializable()]
        private class Criteria
        {
            public Guid PartID;            
            public Criteria(Guid _PartID)
            {
                PartID = _PartID;                
            }
        }

       

        /// <summary>
        /// This method is called to load a data object
        /// when Fetch is called by the factory method.
        /// </summary>
        /// <param name="Criteria">the Criteria object containing the criteria</param>
        //Note: doesn't load lookup items
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            GARRATO.Data.DBCommandWrapper command = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aQuantityOnHand, aQuantityOnOrder,aMinStockLevel, aQtyOnOrderCommitted FROM aPartByWarehouseInventory WHERE (aPartID = @PartID)");
            command.AddInParameter("@PartID", System.Data.DbType.Guid, crit.PartID);
            SafeDataReader dr = null;
            dr = new SafeDataReader(DBUtil.DB.ExecuteReader(command));
            while (dr.Read())
            {
                mQuantityOnHand += dr.GetDecimal("aQuantityOnHand");
                mQuantityOnOrder += dr.GetDecimal("aQuantityOnOrder");
                mQtyOnOrderCommitted += dr.GetDecimal("aQtyOnOrderCommitted");
                mMinStockLevel += dr.GetDecimal("aMinStockLevel");                
            }
            dr.Close();
    
        }

        #endregion

    }
    

}
