using System;
using System.Data;
using System.ComponentModel; 
using CSLA;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class PartExistanceChecker : CSLA.ReadOnlyBase
    {
        private bool mExists;

        // Force creation through factory method
        private PartExistanceChecker()
        {
        }

        internal static bool PartExists(Guid ID, string PartNumber)
        {
            return ((PartExistanceChecker)DataPortal.Fetch(new Criteria(ID, PartNumber))).mExists;
        }


        #region Factory Methods

        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public string PartNumber;

            public Criteria(Guid _ID, string _PartNumber)
            {
                ID = _ID;
                PartNumber = _PartNumber;
            }
        }

        #endregion

        #region Data Access

        //By not having attribute RunLocal this method is only called in the DAL
        //and is skipped in stub client
        //  unless none of the objects did something to disallow this (which they generally would do, when creating on the stub)
        //  or they decided to name it with the Attribute to handle both sides a la Aya 4.x style
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;

            if (!string.IsNullOrEmpty(crit.PartNumber))
            {

                

                string sql = string.Empty;
                
                if (DBUtil.DB.DBType == GARRATO.Data.DataBaseType.FireBird)
                {
                    sql = "SELECT AID FROM APART WHERE (Upper(APARTNUMBER) = Upper(@APARTNUMBER))";
                }
                else
                {
                    sql = "SELECT AID FROM APART WHERE (APARTNUMBER = @APARTNUMBER)";
                }

                GARRATO.Data.DBCommandWrapper command = DBUtil.DB.GetSqlStringCommandWrapper(sql);
                command.AddInParameter("@APARTNUMBER", System.Data.DbType.String, crit.PartNumber);

                if (DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(command)) == Guid.Empty)
                {

                    mExists = false;
                }
                else
                {
                    mExists = true;
                }

			} 
			else 
			{
                if (DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aID FROM aPart WHERE (aID = @ID)", crit.ID)) == Guid.Empty)
                {
                    mExists = false;
                }
                else
                {
                    mExists = true;
                }

            }

        }

        #endregion
    }
}
