using System;
using System.ComponentModel;
using CSLA;

#if (!SILVERLIGHT)
using System.Data.SqlClient;
#endif


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Fetch the most recent meter reading of a unit
	/// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class UnitLastMeterReadingFetcher : ReadOnlyBase
    {
        

        private long _Meter;

        private UnitLastMeterReadingFetcher()
        { /* require use of factory methods */ }

        internal static long LastMeterReading(Guid ID)
        {
            return ((UnitLastMeterReadingFetcher)DataPortal.Fetch(new Criteria(ID)))._Meter;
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
            switch (DBUtil.DB.DBType)
            {
                case Data.DataBaseType.FireBird:
                    _Meter = DBUtil.ScalarToLong(DBUtil.GetScalarFromSQLString("SELECT FIRST 1 aMeter FROM aUnitMeterReading WHERE (aUnitMeterReading.aUnitID = @ID) ORDER BY aCreated DESC ", crit.ID));
                    break;
                case Data.DataBaseType.MSSQL:
                    _Meter = DBUtil.ScalarToLong(DBUtil.GetScalarFromSQLString("SELECT TOP 1 aMeter FROM aUnitMeterReading WHERE (aUnitMeterReading.aUnitID = @ID) ORDER BY aCreated DESC ", crit.ID));
                    break;
                default:
                    throw new ApplicationException("UNKNOWN DB TYPE IN Unit.MeterHelper");
            }
            
        }

 #endregion
    }
}
