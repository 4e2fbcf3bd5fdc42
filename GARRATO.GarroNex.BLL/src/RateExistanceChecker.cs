/*
 * Reports whether a rate record already exists, searching by name when a name is given and by ID
 * otherwise. RateExists puts both values in a Criteria and passes it to DataPortal.Fetch. The data
 * portal then runs DataPortal_Fetch, which sets mExists from a single-column query, and RateExists
 * reads that flag back from the returned object.
 */
using System;
using System.ComponentModel;
using System.Data;
using CSLA;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{
    /// <summary>
    /// RateExistanceChecker object for testing if an item of this type exists in the system CSLA.NET Object example
    /// </summary>
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class RateExistanceChecker : ReadOnlyBase
    {
        #region Fields

        bool mExists;
        #endregion

        #region Business Rules
        #endregion

        #region Construction
        /// <summary>
        /// Constructor
        /// </summary>
        private RateExistanceChecker()
        {
        }
        #endregion

        #region Properties
        #endregion

        #region Methods


        internal static bool RateExists(Guid ID, string Name)
        {
            // The object the portal returns serves only to carry mExists back to the caller.
            return ((RateExistanceChecker)DataPortal.Fetch(new Criteria(ID, Name))).mExists;
        }


        #endregion

        #region Data Access


        [Serializable()]
        private class Criteria
        {
            // Add members to take param objects for fetch on a record
            public Guid ID;
            public string Name;
            public Criteria(Guid _ID, string _Name)
            {
                ID = _ID;
                Name = _Name;
            }
        }


        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // A non-empty Name takes priority and the ID is ignored, so a Criteria holding an ID
            // and the name Shop matches any rate named Shop. Only a null or empty Name falls
            // through to the ID lookup. In both branches, a result that converts to Guid.Empty
            // counts as not existing.
            if (!string.IsNullOrEmpty(crit.Name))
            {
                DBCommandWrapper cmd = DBUtil.DB.GetSqlStringCommandWrapper(@"SELECT aID FROM aRate WHERE (aName = @ANAME)");
                cmd.AddInParameter("@ANAME", DbType.String, crit.Name);
                if (DBUtil.ToGuid(DBUtil.DB.ExecuteScalar(cmd)) == Guid.Empty)
                    mExists = false;
                else
                    mExists = true;
            }
            else
            {
                if (DBUtil.ToGuid(DBUtil.GetScalarFromSQLString(@"SELECT aID FROM aRate WHERE (aID = @ID)", crit.ID)) == Guid.Empty)
                    mExists = false;
                else
                    mExists = true;
            }
        }


        #endregion
    }
}
