using System;
using System.ComponentModel;
using CSLA;
using GARRATO.GarroNex.DAL;
using System.Data.SqlClient;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
        /// Fetches the timezone offset for a user useful when saving where we can't get the user from the object state
        /// </summary>
[Serializable()]
[EditorBrowsable(EditorBrowsableState.Never)]//this will keep it from showing up in intellisense
internal class UserTimeZoneOffsetFetcher: ReadOnlyBase
    {
    private UserTimeZoneOffsetFetcher()
    {
    }
    #region Factory Method
    internal static decimal UserTimeZoneOffset(Guid UserID)
    {
        return ((UserTimeZoneOffsetFetcher)(DataPortal.Fetch(new Criteria(UserID)))).mTimeZoneOffset;

    }
    #endregion
    #region Business Methods

    private decimal mTimeZoneOffset;

    #endregion

    #region Data Access
    [Serializable()]
    private class Criteria
    {
        public Guid UserID;

        public Criteria(Guid _UserID)
        {
            this.UserID = _UserID;
        }
    }
    protected override void DataPortal_Fetch(object Criteria)
    {
        Criteria crit = (Criteria)Criteria;
        
        mTimeZoneOffset = DBUtil.ScalarToDecimal(DBUtil.GetScalarFromSQLString("SELECT aTimeZoneOffset FROM aUser WHERE (aID = @ID)", crit.UserID));

    }

    #endregion

}
}
