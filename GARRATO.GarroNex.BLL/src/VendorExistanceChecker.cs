using System;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// Checks whether a vendor exists in the database, by name or by ID
    /// </summary>
    [System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)]
    [Serializable]
    internal class VendorExistanceChecker : CSLA.ReadOnlyBase
    {
        #region  Business Properties and Methods
        //we only need to know if the object exists, nothing else so no properties present

        private bool mExists;
        #endregion
        #region Factory Methods
        private VendorExistanceChecker()
        {
            /* require use of factory methods */
        }
        [Serializable()]
        private class Criteria
        {
            public Guid ID;
            public string Name;

            public Criteria(Guid _ID, string _Name)
            {
                ID = _ID;
                Name = _Name;

            }
        }

        /// <summary>
        /// Get whether or not the "object" exists
        /// </summary>
        /// <param name="ID">Object ID</param>
        /// <param name="Name">Vendor name, used instead of the ID when it has a value</param>
        /// <returns>True if exists, false if not</returns>
        internal static bool VendorExists(Guid ID, string Name)
        {

            return ((VendorExistanceChecker)CSLA.DataPortal.Fetch(new Criteria(ID, Name))).mExists;
        }

        #endregion
        #region Data Access





        /// <summary>
        /// Get the database version of this object and return whether or not it exists
        /// </summary>
        /// <param name="Criteria">Lookup criteria</param>
        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            //look up by name if name has value.
            if (!string.IsNullOrEmpty(crit.Name))
            {
                DBCommandWrapper lSQL = DBUtil.DB.GetSqlStringCommandWrapper("SELECT aID FROM aVendor WHERE (aName = @ANAME)");

                lSQL.AddInParameter("@ANAME", System.Data.DbType.String, crit.Name);
                if (DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(lSQL)) == Guid.Empty)
                    mExists = false;
                else
                    mExists = true;
                return;
            }

            if (DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aID FROM aVendor WHERE (aID = @ID)", crit.ID)) == Guid.Empty)
                mExists = false;
            else
                mExists = true;


        }
        #endregion
    }
}
