/*
 * Reads one user's type from aUser and returns it as a UserTypes value. UserType sends the id
 * through the DataPortal, and DataPortal_Fetch converts the scalar with DBUtil.ScalarToInt before
 * casting it. The result is whatever that conversion yields for the query.
 */
using System;
using System.ComponentModel;
using CSLA;
using GARRATO.GarroNex.DAL;
using System.Data.SqlClient;

namespace GARRATO.GarroNex.BLL
{
/// <summary>
        /// Fetches the user type if it exists
        /// </summary>
[Serializable()]
[EditorBrowsable(EditorBrowsableState.Never)]//this will keep it from showing up in intellisense
internal class UserTypeFetcher: ReadOnlyBase
    {
    private UserTypeFetcher()
    {
    }
    #region Factory Method
    internal static UserTypes UserType(Guid UserID)
    {
        return ((UserTypeFetcher)(DataPortal.Fetch(new Criteria(UserID)))).mType;
    }
    #endregion
    #region Business Methods

    private UserTypes mType;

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
        // The cast does not check that the integer is a defined UserTypes member.
        mType=(UserTypes)DBUtil.ScalarToInt(DBUtil.GetScalarFromSQLString("SELECT AUSERTYPE FROM aUser WHERE (aID = @ID)", crit.UserID));

    }

    #endregion

}
}
