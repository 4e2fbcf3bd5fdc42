/*
 * Returns the ID of the security group a user belongs to, read from aUser.AMEMBEROFGROUP through
 * the CSLA data portal. UserSecurityGroup is the only entry point and hands back just the Guid.
 */
using System;
using CSLA;
using CSLA.Data;
using System.ComponentModel;

namespace GARRATO.GarroNex.BLL
{
    [Serializable()]
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal class UserSecurityGroupIDFetcher : ReadOnlyBase<UserSecurityGroupIDFetcher>
    {
        private UserSecurityGroupIDFetcher() { }
        // prevent direct creation

        internal static Guid UserSecurityGroup(Guid UserID)
        {
            return DataPortal.Fetch<UserSecurityGroupIDFetcher>(new Criteria(UserID)).mSecurityGroupID;
        }

        

        protected override void DataPortal_Fetch(object Criteria)
        {
            Criteria crit = (Criteria)Criteria;
            // The user ID is bound as @ID in the scalar query, and DBUtil.ToGuid converts the
            // single returned value into a Guid.
            mSecurityGroupID = DBUtil.ToGuid(DBUtil.GetScalarFromSQLString("SELECT AMEMBEROFGROUP FROM aUser WHERE (aID = @ID)", crit.UserID));
        }

        /// <summary>
        /// Set only by DataPortal_Fetch; it travels back with the fetched object, and
        /// UserSecurityGroup reads it from there.
        /// </summary>
        private Guid mSecurityGroupID;

        [Serializable()]
        private class Criteria
        {
            public Guid UserID;

            public Criteria(Guid _UserID)
            {
                UserID = _UserID;
            }
        }


    }
}
