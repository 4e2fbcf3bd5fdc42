using System;
using System.ComponentModel;
using CSLA;

#if (!SILVERLIGHT)
using System.Data.SqlClient;
#endif


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Report if a unit is metered
	/// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class UnitIsMeteredChecker : ReadOnlyBase
    {
        

        private bool _Metered;

        private UnitIsMeteredChecker()
        { /* require use of factory methods */ }

        internal static bool UnitIsMetered(Guid ID)
        {
            return ((UnitIsMeteredChecker)DataPortal.Fetch(new Criteria(ID)))._Metered;
        }

        #region Server-Side Code

        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            
            public Criteria(Guid _ID)
            {
                ID = _ID;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            _Metered = DBUtil.ScalarToBool (DBUtil.GetScalarFromSQLString("SELECT aMetered FROM aUnit WHERE (aUnit.aID = @ID) ", crit.ID));            
        }

        #endregion
    }
}
