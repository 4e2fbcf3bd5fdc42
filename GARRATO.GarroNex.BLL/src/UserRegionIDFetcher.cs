/*
 * Reads the region ID stored on one user row with a scalar query through the data portal, and
 * hands back only that Guid.
 */
using System;
using System.ComponentModel;
using CSLA;
using CSLA.Data;
using GARRATO.GarroNex.DAL;

namespace GARRATO.GarroNex.BLL
{
	[Serializable()]
	[EditorBrowsable(EditorBrowsableState.Never)]
	internal class UserRegionIDFetcher : ReadOnlyBase
	{
		#region Business Properties and Methods
		private Guid mRegionID;

		private UserRegionIDFetcher() { }


		#endregion

		#region Factory Methods

		/// <summary>
		/// Callers never receive the fetcher object itself; the factory runs the fetch and returns
		/// its mRegionID.
		/// </summary>
		internal static Guid UserRegion(Guid UserID)
		{
            return ((UserRegionIDFetcher)DataPortal.Fetch(new Criteria(UserID))).mRegionID;
		}

		#endregion

        #region Criteria
        [Serializable()]
        private class Criteria
        {
            public Guid UserID;
            public Criteria(Guid _UserID)
            {
                UserID = _UserID;

            }
        }
        #endregion

        #region Data Access

        protected override void DataPortal_Fetch(Object Criteria)
        {

            Criteria crit = (Criteria)Criteria;

            // The query is by primary key, so at most one row answers.
            mRegionID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT aRegionID FROM aUser WHERE (aID = @ID)", crit.UserID));
        }

        #endregion

    }
}
