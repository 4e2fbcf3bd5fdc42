using System;
using System.ComponentModel;
using CSLA;

#if (!SILVERLIGHT)
using System.Data.SqlClient;
#endif


namespace GARRATO.GarroNex.BLL
{
	/// <summary>
	/// Report if a serial already exists
	/// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class UnitExistanceChecker : ReadOnlyBase
    {
        

        private bool mExists;

        private UnitExistanceChecker()
        { /* require use of factory methods */ }

        internal static bool UnitExists(Guid ID, string SerialNumber)
        {
            return ((UnitExistanceChecker)DataPortal.Fetch(new Criteria(ID, SerialNumber))).mExists;
        }

        #region Server-Side Code

        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public string SerialNumber;

            public Criteria(Guid _ID, string _SerialNumber)
            {
                ID = _ID;
                SerialNumber = _SerialNumber;
            }
        }

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            if (!string.IsNullOrEmpty(crit.SerialNumber))
            {
                string SQL = string.Empty;
                if (DBUtil.DB.DBType == Data.DataBaseType.FireBird)
                    SQL = "SELECT AID FROM AUNIT WHERE (Upper(ASERIAL) = Upper(@SERIAL))";
                else
                    SQL = "SELECT AID FROM AUNIT WHERE (ASERIAL = @SERIAL)";

                Data.DBCommandWrapper dbc = DBUtil.DB.GetSqlStringCommandWrapper(SQL);
                dbc.AddInParameter("@SERIAL", System.Data.DbType.String, (object)crit.SerialNumber);
                object o = DBUtil.DB.ExecuteScalar(dbc);
                if (DBUtil.ToGuid(o) == System.Guid.Empty)
                    mExists = false;
                else
                    mExists = true;
                return;
            }

            //Just looking for the ID (ID may be this ID for edit (keep same name) or different ID for insert (Different name=
            object oID = DBUtil.GetScalarFromSQLString("SELECT aID FROM aUnit WHERE (aID = @ID)", crit.ID);
            if (DBUtil.ToGuid(oID) == System.Guid.Empty)
                mExists = false;
            else
                mExists = true;

        }

        #endregion
    }
}
