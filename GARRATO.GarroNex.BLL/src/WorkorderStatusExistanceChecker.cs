/*
 * Answers whether a work order status with a given ID is stored. The static method sends a
 * Criteria carrying the ID through DataPortal.Fetch, whose DataPortal_Fetch runs a single-column
 * lookup and sets mExists; the caller receives only that flag.
 */
using System;
using System.ComponentModel;
using CSLA;

namespace GARRATO.GarroNex.BLL
{
    [Serializable]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class WorkorderStatusExistanceChecker : ReadOnlyBase
    {
        #region Business methods

        private bool mExists;

        #endregion


        #region Factory Methods
        private WorkorderStatusExistanceChecker()
        {
            /* require use of factory methods */
        }

        internal static bool WorkorderStatusExists(Guid ID)
        {
            WorkorderStatusExistanceChecker instance = (WorkorderStatusExistanceChecker)DataPortal.Fetch(new Criteria(ID));
            return instance.mExists;
        }
        #endregion

        #region Data Access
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
            Guid id;

            // The scalar result is converted to a Guid, and an empty Guid from that conversion is
            // taken to mean no matching row.
            id = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aID FROM aWorkorderStatus WHERE (aID = @ID)", crit.ID));

            if (id == Guid.Empty)
            {
                mExists = false;
                return;
            }
            mExists = true;
        }
        #endregion

    }//eoc
}
