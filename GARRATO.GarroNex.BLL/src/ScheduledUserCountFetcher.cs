using System;
using System.ComponentModel;
using CSLA;
using CSLA.Data;
namespace GARRATO.GarroNex.BLL
{
    ///<summary>
    /// ScheduledUserCountFetcher Read Only business object (generated)
    ///</summary> 
    ///<remarks>
    ///</remarks>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class ScheduledUserCountFetcher : ReadOnlyBase
    {        
        
        private ScheduledUserCountFetcher() { /* require use of factory method */ }
        //--------------------------------------------------------------------------
        //	ScheduledCount
        //--------------------------------------------------------------------------
        private long _ScheduledCount = 0;

        //--------------------------------------------------------------------------
        //	OBJECT FACTORY METHODS
        //--------------------------------------------------------------------------
        ///<summary>
        ///	Get Scheduled count (long)
        ///</summary> 
        ///<param name="ID">User ID</param>
        ///<param name="OpenWorkordersOnly">Count only items in open workorders</param>
        internal static long ScheduledCount(Guid ID, bool OpenWorkordersOnly)
        {
            return (((ScheduledUserCountFetcher)DataPortal.Fetch(new Criteria(ID, OpenWorkordersOnly)))._ScheduledCount);
        }

        //--------------------------------------------------------------------------
        //	DATA ACCESS
        //--------------------------------------------------------------------------
        //	Fetch
        //--------------------------------------------------------------------------
        protected override void DataPortal_Fetch(object Criteria)     
        {
			Criteria crit=(Criteria)Criteria;
			if (crit.OpenWorkordersOnly) //fetch only scheduled items in open orders
			{
				GARRATO.Data.DBCommandWrapper cmd =DBUtil.DB.GetSqlStringCommandWrapper("SELECT COUNT(*) AS aquant FROM   AWORKORDERITEMSCHEDULEDUSER   INNER JOIN AWORKORDERITEM ON (AWORKORDERITEMSCHEDULEDUSER.AWORKORDERITEMID = AWORKORDERITEM.AID)   INNER JOIN AWORKORDER ON (AWORKORDERITEM.AWORKORDERID = AWORKORDER.AID) WHERE   (AWORKORDER.ACLOSED = @aFalse) AND   (AWORKORDERITEMSCHEDULEDUSER.AUSERID = @ID) ");   
				cmd.AddInParameter("@ID", System.Data.DbType.Guid, crit.ID);
				cmd.AddInParameter("@aFalse", System.Data.DbType.Boolean, false);
				this._ScheduledCount =  DBUtil.ScalarToLong(DBUtil.DB.ExecuteScalar(cmd));
			}
			else   //fetch all scheduled work to do items count
			{
				this._ScheduledCount =  DBUtil.ScalarToLong(DBUtil.GetScalarFromSQLString("SELECT COUNT(*) AS aquant FROM aWorkorderItemScheduledUser where aUserID=@ID ", crit.ID));
			}        
        }

        #region criteria
        ///<summary>
        /// ScheduledUserCountFetcher DataPortal Criteria object
        ///</summary> 
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public bool OpenWorkordersOnly;

            public Criteria(Guid _ID, bool _OpenWorkordersOnly)
            {
                ID = _ID;
                OpenWorkordersOnly = _OpenWorkordersOnly;
            }
        }//end criteria class
        #endregion
        
    //class end
    }

//namespace end
}
