using System;
using System.Data;
using CSLA;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <Summary>
    /// PartByWarehouseInventoryManager does not represent anything
    /// in the database, it merely manages entry into the database
    /// with dependant values
    /// </Summary>
	[Serializable]
    internal class PartByWarehouseInventoryManager : ReadOnlyBase
    {
		#region Constructors

        private PartByWarehouseInventoryManager() {/* Require use of factory methods */}

        #endregion
        #region Factory Methods

        public static void EnsureItem(Guid PartID, Guid PartWarehouseID)
        {
            if (PartID == System.Guid.Empty || PartWarehouseID == System.Guid.Empty)
                return;	

            DataPortal.Fetch(new Criteria(PartID, PartWarehouseID,null));
        }

        internal static void EnsureItem(Guid PartID, Guid PartWarehouseID, IDbTransaction tr)
        {
            if (PartID == System.Guid.Empty || PartWarehouseID == System.Guid.Empty)
                return;

            DataPortal.Fetch(new Criteria(PartID, PartWarehouseID, tr));
        }


		
        #endregion
		#region Criteria
		/// <summary>
        /// This Criteria class can contain an open transaction or be null
        /// the DP_Fetch needs to account for either
		/// </summary>
        [Serializable()]
        private class Criteria
        {
            public Guid PartID;
            public Guid PartWarehouseID;
            public IDbTransaction tr;


            public Criteria(Guid _PartID, Guid _PartWarehouseID, IDbTransaction _tr)
            {
                PartID = _PartID;
                PartWarehouseID = _PartWarehouseID;
                tr = _tr;
                
            }
        }

        #endregion

        #region Data Access

        #region From SQL



        /// <summary>
        /// This is called from the saves that move stock (purchase order,
        /// receipt, work order part, inventory adjustment) before they read and update it and
        /// doesn't return anything, merely ensures the corresponding part/warehouse
        /// inventory record exists)
        /// </summary>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            DBCommandWrapper cm = DBUtil.DB.GetSqlStringCommandWrapper(
               @"SELECT AID FROM aPartByWarehouseInventory WHERE (aPartID = @PartID) AND (aPartWarehouseID = @PartWarehouseID)");
            cm.AddInParameter("@PartID", System.Data.DbType.Guid, crit.PartID);
            cm.AddInParameter("@PartWarehouseID", System.Data.DbType.Guid, crit.PartWarehouseID);

            SafeDataReader dr = null;

            if (crit.tr == null)
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm));
            else
                dr = new SafeDataReader(DBUtil.DB.ExecuteReader(cm, crit.tr));

            if (!dr.Read())
            {//then we need to make and close the reader then insert a new record
                dr.Close();
                DBCommandWrapper cm2 = DBUtil.GetCommandFromSQL(
                @"INSERT INTO aPartByWarehouseInventory (
                    aID, 
                    aPartID, 
                    aPartWarehouseID, 
                    aQuantityOnHand, 
                    aQuantityOnOrder, 
                    aQtyOnOrderCommitted, 
                    aMinStockLevel, 
                    aCreated,
                    aModified,
                    aCreator,
                    aModifier
                    ) 
                    VALUES 
                    (
                    @ID,
                    @PartID,
                    @PartWarehouseID, 
                    0,
                    0,
                    0,
                    0,
                    @Created,
                    @Modified,
                    @CurrentUserID,
                    @CurrentUserID
                    )");
                cm2.Command.Parameters.Clear();
                cm2.AddInParameter("@ID", System.Data.DbType.Guid, Guid.NewGuid());
                cm2.AddInParameter("@PartID", System.Data.DbType.Guid, crit.PartID);
                cm2.AddInParameter("@PartWarehouseID", System.Data.DbType.Guid, crit.PartWarehouseID);
                cm2.AddInParameter("@CurrentUserID", System.Data.DbType.Guid, User.CurrentThreadUserID);
                cm2.AddInParameter("@Created", System.Data.DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
                cm2.AddInParameter("@Modified", System.Data.DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));

                if (crit.tr != null)
                    DBUtil.DB.ExecuteNonQuery(cm2, crit.tr);
                else
                    DBUtil.DB.ExecuteNonQuery(cm2);
            }
            else
            {
                dr.Close();
                return;
            }
        }
        #endregion

		#endregion


    }
}
